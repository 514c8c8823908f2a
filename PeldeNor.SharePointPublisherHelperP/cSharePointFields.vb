Imports Microsoft.SharePoint.Client

''' <summary>
''' dicList is keyed by field Name, so each name appears once and captions may repeat.
''' </summary>
Public Class cSharePointFields
    Public dicList As Dictionary(Of String, cSharePointField)
    Public Sub New()
        dicList = New Dictionary(Of String, cSharePointField)
    End Sub

    ''' <summary>
    ''' Rows are caption, type, name, while ToStringText writes name, caption, type. Nothing
    ''' entries are skipped, so their rows are left empty at the end of the array. FromArray
    ''' skips those rows because an empty name compares equal to "".
    ''' </summary>
    Public Function ToArray() As Object
        '  PURPOSE:To return the SharePoint fields collection as an array
        '
        '  Parameters: None
        '
        '  Returns:    Two-dimensional array holding caption, field type and name of each field
        '
        Const cstrProcedureName As String = "cSPFields.ToArray"

        On Error GoTo ProcedureError

        Dim intCount As Integer
        Dim varArray
        Dim objItem As cSharePointField

        ReDim varArray(0 To dicList.Count - 1, 0 To 2)

        For Each objItem In dicList.Values
            If objItem IsNot Nothing Then
                varArray(intCount, 0) = objItem.Caption
                varArray(intCount, 1) = objItem.FieldType
                varArray(intCount, 2) = objItem.Name
                intCount = intCount + 1
            End If
        Next

        ToArray = varArray

        Exit Function
ProcedureError:
        Call subGlobalErrorHandler(Err, Erl, cstrProcedureName, "")
    End Function

    ''' <summary>
    ''' This replaces the whole collection. UBound reads the first dimension only, so each row
    ''' must hold caption, type and name in columns 0 to 2. Rows with an empty name are skipped,
    ''' and a repeated name keeps its first row.
    ''' </summary>
    Public Sub FromArray(varArray)
        '  PURPOSE:To convert an array to the SharePoint fields collection
        '
        '  Parameters: varArray (I) - array holding caption, field type and name of each field
        '
        '  Returns:    Nothing
        '
        Const cstrProcedureName As String = "cSPFields.SetArray"

        On Error GoTo ProcedureError

        Dim intCount As Integer
        Dim objSPField As cSharePointField
        Dim strName As String

        dicList = New Dictionary(Of String, cSharePointField)

        For intCount = 0 To UBound(varArray)
            strName = varArray(intCount, 2)
            If strName <> "" Then
                If Not dicList.ContainsKey(strName) Then
                    objSPField = New cSharePointField
                    With objSPField
                        .Name = strName
                        .Caption = varArray(intCount, 0)
                        .FieldType = varArray(intCount, 1)
                        If Not dicList.ContainsKey(strName) Then
                            dicList.Add(strName, objSPField)
                        End If
                    End With
                End If
            End If
        Next
        objSPField = Nothing

        Exit Sub


ProcedureError:
        Call subGlobalErrorHandler(Err, Erl, cstrProcedureName, "")
    End Sub

    ''' <summary>
    ''' The output is name;caption;type per field, joined by ':'. For example, two fields give
    ''' "Title;Heading;t1:Body;Text;t2", where t1 and t2 are the encoded types. An empty
    ''' collection gives "". FromString reads this format back.
    ''' </summary>
    Public Function ToStringText() As String
        '*******************************************************************
        'PURPOSE:   To convert list of fields to string  for storage in SharePoint
        '
        'PARAMETERS:
        '
        '*******************************************************************
        Const cstrProcedureName As String = "cSPFields.ToStringText"

        Dim objItem As cSharePointField
        Dim strText As String
        Dim strItem As String
        strText = ""

        On Error GoTo ProcedureError

        If dicList.Count > 0 Then
            For Each objItem In dicList.Values


                If objItem IsNot Nothing Then
                    With objItem
                        strItem = EncodeValue(.Name) & ";"
                        strItem = strItem & EncodeValue(.Caption) & ";"
                        strItem = strItem & EncodeValue(.FieldType)

                        If strText <> "" Then
                            strText = strText & ":" & strItem
                        Else
                            strText = strItem
                        End If
                    End With
                End If
            Next
        End If

        ToStringText = strText

        objItem = Nothing

        Exit Function

ProcedureError:
        Call subGlobalErrorHandler(Err, Erl, cstrProcedureName, "")
    End Function
    ''' <summary>
    ''' This matches on Name, not Caption. It returns True only for a Note field, and False when
    ''' no name matches or an error occurs.
    ''' </summary>
    Public Function GetDataType(strFieldCaption) As Boolean
        '***************************************************************
        '  PURPOSE:    To determine if the specified field should allow for multiple lines of text. Intended for use
        '              with Title,Description,source,user1-10.
        '
        '***************************************************************

        Const cstrProcedureName As String = "cSPFields.GetDataType"
        Dim objItem As cSharePointField

        On Error GoTo ProcedureError

        If dicList.Count > 0 Then
            For Each objItem In dicList.Values
                On Error GoTo ProcedureError
                If objItem IsNot Nothing Then
                    If objItem.Name = strFieldCaption Then
                        If objItem.FieldType = FieldType.Note Then
                            GetDataType = True
                        Else
                            GetDataType = False
                        End If
                        Exit For
                    End If

                End If
            Next
        End If
        objItem = Nothing

        Exit Function

ProcedureError:
        Call subGlobalErrorHandler(Err, Erl, cstrProcedureName, "")
    End Function


    ''' <summary>
    ''' Captions are not keys, so the first match in dictionary order wins. It returns Nothing
    ''' when no caption matches.
    ''' </summary>
    Public Function GetSharePointFieldName(strCaption As String) As String

        '*******************************************************************
        'PURPOSE: To convert user friendly name to field display name

        'PARAMETERS:  strcaption (I)  - name to convert

        'RETURNS:   The field name
        '*******************************************************************
        Const cstrProcedureName As String = "cSPFields.GetSharePointFieldName"
        Dim objItem As cSharePointField

        On Error GoTo ProcedureError

        If dicList.Count > 0 Then
            For Each objItem In dicList.Values
                On Error GoTo ProcedureError
                If objItem IsNot Nothing Then
                    If objItem.Caption = strCaption Then
                        GetSharePointFieldName = objItem.Name
                        Exit For
                    End If

                End If
            Next
        End If
        objItem = Nothing

        Exit Function

ProcedureError:
        Call subGlobalErrorHandler(Err, Erl, cstrProcedureName, "")
    End Function

    Public Function GetSharePointFieldName(strCaption As String, FieldType As FieldType) As String

        '*******************************************************************
        'PURPOSE: To convert user friendly name to field display name

        'PARAMETERS:  strcaption (I)  - name to convert
        '             FieldType (I) - The SharePoint field type for the field

        'RETURNS:   The field name
        '*******************************************************************
        Const cstrProcedureName As String = "cSPFields.GetSharePointFieldName2"
        Dim objItem As cSharePointField

        On Error GoTo ProcedureError

        If dicList.Count > 0 Then
            For Each objItem In dicList.Values
                On Error GoTo ProcedureError
                If objItem IsNot Nothing Then
                    ' Caption and type must both match. It returns Nothing when no field
                    ' matches.
                    If objItem.Caption = strCaption And objItem.FieldType = FieldType Then
                        GetSharePointFieldName = objItem.Name
                        Exit For
                    End If

                End If
            Next
        End If
        objItem = Nothing

        Exit Function

ProcedureError:
        Call subGlobalErrorHandler(Err, Erl, cstrProcedureName, "")
    End Function
    Public Function GetSPFieldDataType(strFieldCaption) As String
        '***************************************************************
        '  PURPOSE:    To return the Microsoft.SharePoint.Client.FieldType for the specified field
        '*****************************************************
        On Error GoTo ProcedureError

        Dim objItem As cSharePointField
        Dim strDataType As String = ""
        Const cstrProcedureName As String = "cSPFields.GetSPFieldDataType"

        If dicList.Count > 0 Then
            For Each objItem In dicList.Values
                On Error GoTo ProcedureError
                If objItem IsNot Nothing Then
                    ' Both sides are trimmed before comparing, unlike the other lookups.
                    If Trim(objItem.Name) = Trim(strFieldCaption) Then
                        strDataType = objItem.FieldType
                        Exit For
                    End If

                End If
            Next
        End If
        objItem = Nothing
        GetSPFieldDataType = strDataType

        Exit Function

ProcedureError:
        Call subGlobalErrorHandler(Err, Erl, cstrProcedureName, "")
        ' This returns "" both when no field matches and after an error.
        GetSPFieldDataType = strDataType
    End Function

    Public Sub ToListBox(ByRef LB As System.Windows.Forms.ListBox, strOutlookDataType As String)
        '***************************************************************************
        '  PURPOSE:    To add the contents of this collection to the specified listbox
        '
        '  Parameters: LB (IO) - The listbox to which to add fields
        '              strOutlookDataType (I) - the Outlook date type if you only want to add fields
        '                                        which are of the specified data type
        '***************************************************************************

        Const cstrProcedureName As String = "cSPFields.ToListBox"
        Dim objItem As cSharePointField
        Dim SPFieldType As FieldType
        On Error GoTo ProcedureError

        If dicList.Count > 0 Then
            ' The header and the trailing blank are added whenever the collection has entries,
            ' even if no field matches. Items are appended, and the list box is not cleared.
            LB.Items.Add("[NEW LIST FIELD]")
            For Each objItem In dicList.Values
                If objItem IsNot Nothing Then
                    SPFieldType = GetEquivalentSharePointDataType(strOutlookDataType)
                    ' Nothing compares here as the enum's zero value, so an Outlook type that
                    ' maps to zero adds no captions.
                    If SPFieldType <> Nothing And SPFieldType = objItem.FieldType Then
                        With objItem
                            LB.Items.Add(.Caption)
                        End With
                    End If
                End If
            Next

            LB.Items.Add(" ")
        End If
        objItem = Nothing


        Exit Sub

ProcedureError:
        Call subGlobalErrorHandler(Err, Erl, cstrProcedureName, "")
    End Sub
    Public Function ToDropDownList(strOutlookDataType As String) As String
        '****************************************************************************************
        '  PURPOSE:   To return the contents of this cSPFields collection as a tab separated list. If values are present,
        '             add the [new list field] option to the list
        '
        '  Parameters:strOutlookDataType (I) - the Outlook data type for fields to load into dropdown list
        '
        '  Returns:   Tab separated list of field captions
        '****************************************************************************************
        Const cstrProcedureName As String = "cSPFields.ToDropDownList"
        Dim objItem As cSharePointField
        Dim strItems As String = ""
        Dim strDataType As String = ""

        On Error GoTo ProcedureError

        If dicList.Count > 0 Then
            For Each objItem In dicList.Values
                If objItem IsNot Nothing Then

                    strDataType = GetEquivalentSharePointDataType(strOutlookDataType)
                    ' The type is compared as text, ignoring case. An Outlook "Text" type also
                    ' accepts Text and Note fields, but only when the mapping returned a
                    ' non-empty type.
                    If strDataType <> "" And (UCase(strDataType) = UCase(objItem.FieldType) Or
                            (strOutlookDataType = "Text" And (objItem.FieldType = FieldType.Text Or objItem.FieldType = FieldType.Note))) Then

                        With objItem
                            If strItems = "" Then
                                strItems = .Caption
                            Else
                                strItems = strItems & vbTab & .Caption
                            End If

                        End With
                    End If
                End If
            Next
            ' The header and trailing blank are added whenever the collection has entries,
            ' even if no caption matched. For example, captions A and B give "[NEW LIST
            ' FIELD]" tab "A" tab "B" tab " ", and no match gives "[NEW LIST FIELD]" tab tab "
            ' ". An empty collection returns "".
            strItems = "[NEW LIST FIELD]" & vbTab & strItems & vbTab & " "
        End If

        ToDropDownList = strItems

        objItem = Nothing

        Exit Function

ProcedureError:
        Call subGlobalErrorHandler(Err, Erl, cstrProcedureName, "")
    End Function
    ''' <summary>
    ''' This adds to the existing entries and does not clear dicList first, unlike FromArray.
    ''' Each ':' item needs three ';' parts in the order name;caption;type. A shorter item,
    ''' including the single empty item an empty string splits into, raises an error and leaves
    ''' the loop through the handler, so fields added before it stay.
    ''' </summary>
    Public Sub FromString(StringToParse As String)
        '*******************************************************************
        'PURPOSE: Set field values using a string of values

        'PARAMETERS:  StringToParse (I) -  string containingfield definitions
        '
        'COMMENTS: string should be created using cSharePointFields.ToStringText
        '*******************************************************************
        Const cstrProcedureName As String = "cSPFields.SetString"

        On Error GoTo ProcedureError

        Dim varItems
        Dim varItem
        Dim strItem
        Dim objSPField As cSharePointField

        varItems = Split(StringToParse, ":")
        For Each varItem In varItems
            strItem = Split(varItem, ";")
            objSPField = New cSharePointField

            With objSPField
                .Name = DecodeValue(strItem(0))
                .Caption = DecodeValue(strItem(1))
                .FieldType = DecodeValue(strItem(2))
            End With
            ' A repeated name keeps the first definition read.
            If Not dicList.ContainsKey(objSPField.Name) Then
                dicList.Add(objSPField.Name, objSPField)
            End If

        Next


        objSPField = Nothing
        Exit Sub

ProcedureError:
        Call subGlobalErrorHandler(Err, Erl, cstrProcedureName, "")
    End Sub
End Class
