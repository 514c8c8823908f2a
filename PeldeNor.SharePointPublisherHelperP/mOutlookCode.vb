' Wraps Outlook automation for the rest of the program around one shared Outlook.Application and
' MAPI namespace held in module fields. subGetOutlook or subGetRootCurrent fill these fields,
' subKillOutlookObjects clears them, and most other routines read them. Around that sit helpers
' that read and write user-defined properties on items, split long text across numbered
' properties, and convert between folder objects and backslash paths. Others fetch items by entry
' ID, find the selected item and open Outlook dialogs. The shared intOutlookVersion, set by
' OutlookVersion2, steers several routines between ribbon commands for version 14 and later and
' CommandBar controls for older versions, and decides whether explorer and inspector references go
' to ReleaseCOM. Many routines swallow COM errors with On Error Resume Next and return Nothing,
' zero or an empty value instead of raising.
Imports Microsoft.Office.Interop
Imports System.Reflection

''' <summary>
''' As a Module, its fields and the Static flag in DisableCCBCC are shared by the whole process, so
''' every caller sees the same Outlook connection and version state.
''' </summary>
Public Module mOutlookCode
    Public Const RECURRINGINST As String = "IPM.OLE.CLASS.{00061055-0000-0000-C000-000000000046}"
    ''' <summary>
    ''' Appended to the message subFixLongProperty shows when writing the text segments fails.
    ''' </summary>
    Public Const CONST_CHECK_PERMISSION As String = "Not adequate permission over the folder/items!"
    Public Const CONST_OUTLOOK2003_NEEDED As String = "Microsoft Outlook 2007 or later required to use this application!"
    Public Enum eDraftFolder
        Tickets
        KB
    End Enum

    ''' <summary>
    ''' Shared Outlook application, set by subGetOutlook and cleared by subKillOutlookObjects.
    ''' Several routines use it without testing for Nothing and rely on Resume Next, so a connection
    ''' routine must run first for them to do anything.
    ''' </summary>
    Public oua As Outlook.Application = Nothing
    ''' <summary>
    ''' Cached MAPI namespace. GetItemFromID and GetDefaultFolder fall back to oua.GetNamespace when
    ''' it is Nothing, but funcFolderFromPath, getOutlookContactFromSenderName,
    ''' MoveToDraftAndBackToOpenFolder and GetDefaultOutlookFolder use it directly.
    ''' </summary>
    Public ounCurrNameSpace As Outlook.NameSpace = Nothing
    ''' <summary>
    ''' Read as a truth value by ClickSendReceiveButtonInOutlook: at zero that routine does nothing,
    ''' and any nonzero value enables it.
    ''' </summary>
    Public intHackSendReceivedButton As Integer
    ''' <summary>
    ''' Set by OutlookVersion2: True when the major version is 14 or higher, False otherwise.
    ''' </summary>
    Public HideCommandBars As Boolean = False

    ''' <summary>
    ''' Finds or creates the user property strPropName on a late-bound item and writes varValue
    ''' converted to intDataType. Only Boolean, String, Double, Long, Integer, Date and Currency are
    ''' handled. For any other type no property is created and nothing is written. An existing
    ''' property is reused whatever Outlook type it was created with, and the value is assigned with
    ''' the conversion for the requested type.
    ''' </summary>
    Public Sub subSetUserDefinedFieldValueRDO(ByRef ouiItem As Object, ByVal strPropName As String, ByVal varValue As Object, Optional ByVal intDataType As VariantType = VariantType.String, Optional ByVal blnIgnoreErrors As Boolean = False, Optional ByVal blnAddToFolderFields As Boolean = False)

        '---------------------------------------------------------------------------------------
        ' Procedure : SetUserDefinedFieldValue
        '---------------------------------------------------------------------------------------
        '
        Dim oupUserProperty As Object = Nothing  ' Microsoft.Office.Interop.Outlook.UserProperty
        Dim oupItemProperties As Object = Nothing ' Microsoft.Office.Interop.Outlook.UserProperties

        ' This handler only guards the Nothing test. The Resume Next below replaces it for the
        ' rest of the routine, so later failures are skipped without reaching GlobalErrorHandler.
        On Error GoTo GlobalErrorHandler

        If Not ouiItem Is Nothing Then
            ' From here on, errors are skipped. If UserProperties or Find fails, oupUserProperty
            ' stays Nothing and the Add below is tried instead. If that also fails, nothing is
            ' written.
            On Error Resume Next
            oupItemProperties = ouiItem.UserProperties
            oupUserProperty = oupItemProperties.Find(strPropName)

            ' When Find raises this particular COM error number, the item is treated as being in
            ' conflict. The user is told to open it and resolve it, and the routine exits without
            ' writing and without reaching the releases at the end.
            If Err.Number = -2147352567 Then
                MsgBox("There is a conflict with this Outlook item '" & ouiItem.Subject & "'." & vbCrLf & "You would need to resolve this conflict, by opening it, and choosing a version of the item to retain!", MsgBoxStyle.Information, "PeldeNor SharePoint Publisher Helper (Personal)")
                Exit Sub
            End If

            ' Clearing here matters because the Boolean branch below tests Err.Number. A leftover
            ' error from Find would otherwise make that branch overwrite a good value with an
            ' empty string.
            Call Err.Clear()

            ' Creates the property with the Outlook type matching the requested VariantType.
            ' Double, Long and Integer all map to the number type, so the stored value keeps
            ' whatever numeric precision it was given.
            If oupUserProperty Is Nothing Then
                Select Case intDataType
                    Case VariantType.Boolean
                        oupUserProperty = oupItemProperties.Add(strPropName, Outlook.OlUserPropertyType.olYesNo)
                    Case VariantType.String
                        oupUserProperty = oupItemProperties.Add(strPropName, Outlook.OlUserPropertyType.olText)
                    Case VariantType.Double, VariantType.Long, VariantType.Integer
                        oupUserProperty = oupItemProperties.Add(strPropName, Outlook.OlUserPropertyType.olNumber)
                    Case VariantType.Date
                        oupUserProperty = oupItemProperties.Add(strPropName, Outlook.OlUserPropertyType.olDateTime)
                    Case VariantType.Currency
                        oupUserProperty = oupItemProperties.Add(strPropName, Outlook.OlUserPropertyType.olCurrency)
                End Select
            End If

            If Not oupUserProperty Is Nothing Then
                Select Case intDataType
                    Case VariantType.Boolean
                        On Error Resume Next
                        ' If CBool fails, for example on the text 'maybe', the field is set to an
                        ' empty string instead. Values such as 'True', -1 or 1 convert normally.
                        oupUserProperty.value = CBool(varValue)
                        If Err.Number Then
                            oupUserProperty.value = CStr("")
                        End If
                    Case VariantType.String
                        oupUserProperty.value = CStr(varValue)
                    Case VariantType.Double, VariantType.Long, VariantType.Integer
                        ' Numeric input is stored as given, with no conversion to the requested
                        ' width. An Integer request with 3.7 stores 3.7, and a non-numeric input
                        ' such as 'n/a' stores 0.
                        If IsNumeric(varValue) Then
                            oupUserProperty.value = varValue
                        Else
                            oupUserProperty.value = CInt(0)
                        End If
                    Case VariantType.Date
                        If IsDate(varValue) Then
                            oupUserProperty.value = CDate(varValue)
                        Else
                            ' Text that IsDate rejects is passed through GetCuluturedDate, and
                            ' whatever that returns is stored.
                            oupUserProperty.value = GetCuluturedDate(CStr(varValue))
                        End If
                    Case VariantType.Currency
                        On Error Resume Next
                        ' DBNull becomes 0. If CDbl fails, the error is skipped and the property
                        ' keeps whatever value it held before.
                        If IsDBNull(varValue) Then
                            oupUserProperty.value = 0
                        Else
                            ' If user's OS is not English (US), this is where
                            ' and error happens at.  In this case, we will
                            ' use the defaults of 0.
                            oupUserProperty.value = CDbl(varValue)
                        End If
                End Select
            End If
        End If
        ' Reached on every path except the conflict exit; both COM references are released and
        ' cleared here.
        ReleaseCOM(oupUserProperty)
        ReleaseCOM(oupItemProperties)
        oupUserProperty = Nothing
        oupItemProperties = Nothing

        Exit Sub

GlobalErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "subSetUserDefinedFieldValueRDO", "")

    End Sub
    ''' <summary>
    ''' Applies the same creation and conversion rules as subSetUserDefinedFieldValueRDO, but starts
    ''' from an existing UserProperties collection instead of an item. Because of that, the conflict
    ''' message cannot name the item's subject. The caller keeps the collection; only the found or
    ''' added property is released here.
    ''' </summary>
    Public Sub subSetUserDefinedFieldValue(ByRef objFields As Outlook.UserProperties, ByVal strPropName As String, ByVal varValue As Object, Optional ByVal intDataType As VariantType = VariantType.String, Optional ByVal blnIgnoreErrors As Boolean = False, Optional ByVal blnAddToFolderFields As Boolean = False)

        '---------------------------------------------------------------------------------------
        ' Procedure : SetUserDefinedFieldValue
        '---------------------------------------------------------------------------------------
        '
        Dim objThisField As Outlook.UserProperty = Nothing

        On Error GoTo GlobalErrorHandler

        If Not objFields Is Nothing Then
            On Error Resume Next
            objThisField = objFields.Find(strPropName)
            ' Same conflict check as in the item-based setter; the early exit skips the release of
            ' objThisField at the end.
            If Err.Number = -2147352567 Then
                MsgBox("There is a conflict with this Outlook item." & vbCrLf & "You would need to resolve this conflict, by opening it, and choosing a version of the item to retain!", MsgBoxStyle.Information, "PeldeNor SharePoint Publisher Helper (Personal)")
                Exit Sub
            End If

            Call Err.Clear()

            If objThisField Is Nothing Then
                Select Case intDataType
                    Case VariantType.Boolean
                        objThisField = objFields.Add(strPropName, Outlook.OlUserPropertyType.olYesNo)
                    Case VariantType.String
                        objThisField = objFields.Add(strPropName, Outlook.OlUserPropertyType.olText)
                    Case VariantType.Double, VariantType.Long, VariantType.Integer
                        objThisField = objFields.Add(strPropName, Outlook.OlUserPropertyType.olNumber)
                    Case VariantType.Date
                        objThisField = objFields.Add(strPropName, Outlook.OlUserPropertyType.olDateTime)
                    Case VariantType.Currency
                        objThisField = objFields.Add(strPropName, Outlook.OlUserPropertyType.olCurrency)
                End Select
            End If

            If Not objThisField Is Nothing Then
                Select Case intDataType
                    Case VariantType.Boolean
                        On Error Resume Next
                        objThisField.value = CBool(varValue)
                        If Err.Number Then
                            objThisField.value = CStr("")
                        End If
                    Case VariantType.String
                        objThisField.value = CStr(varValue)
                    ' As in the other setters, the three numeric types share one branch: numeric
                    ' input is stored unconverted and anything else stores 0.
                    Case VariantType.Double, VariantType.Long, VariantType.Integer
                        If IsNumeric(varValue) Then
                            objThisField.value = varValue
                        Else
                            objThisField.value = CInt(0)
                        End If
                    Case VariantType.Date
                        If IsDate(varValue) Then
                            objThisField.value = CDate(varValue)
                        Else
                            objThisField.value = GetCuluturedDate(CStr(varValue))
                        End If
                    Case VariantType.Currency
                        On Error Resume Next
                        If IsDBNull(varValue) Then
                            objThisField.value = 0
                        Else
                            ' If user's OS is not English (US), this is where
                            ' and error happens at.  In this case, we will
                            ' use the defaults of 0.
                            objThisField.value = CDbl(varValue)
                        End If
                End Select
            End If
        End If
        ' Only the property is released; objFields belongs to the caller and is left untouched.
        ReleaseCOM(objThisField)
        objThisField = Nothing

        Exit Sub

GlobalErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "SetUserDefinedFieldValue", "")

    End Sub
    ''' <summary>
    ''' Item-based variant that passes True as the third argument of UserProperties.Add, which in
    ''' the Outlook object model is AddToFolderFields. A newly created property is therefore also
    ''' defined among the fields of the item's folder. Conversion and fallback rules match the other
    ''' two setters.
    ''' </summary>
    Public Sub subSetUserDefinedFieldValue_FromItem(ByRef ouiItem As Object, ByVal strPropName As String, ByVal varValue As Object, Optional ByVal intDataType As VariantType = VariantType.String, Optional ByVal blnIgnoreErrors As Boolean = False, Optional ByVal blnAddToFolderFields As Boolean = False)

        '---------------------------------------------------------------------------------------
        ' Procedure : SetUserDefinedFieldValue
        '---------------------------------------------------------------------------------------
        '
        Dim objThisField As Outlook.UserProperty = Nothing
        Dim objUserProperties As Outlook.UserProperties = Nothing

        On Error GoTo GlobalErrorHandler

        If Not ouiItem Is Nothing Then
            On Error Resume Next
            objUserProperties = ouiItem.UserProperties
            ' The Find call goes through CObj and is resolved late-bound at run time, and its
            ' errors are skipped like the rest of this block.
            objThisField = CObj(objUserProperties).Find(strPropName)
            If Err.Number = -2147352567 Then
                MsgBox("There is a conflict with this Outlook item '" & ouiItem.Subject & "'." & vbCrLf & "You would need to resolve this conflict, by opening it, and choosing a version of the item to retain!", MsgBoxStyle.Information, "PeldeNor SharePoint Publisher Helper (Personal)")
                Exit Sub
            End If

            Call Err.Clear()

            If objThisField Is Nothing Then
                Select Case intDataType
                    Case VariantType.Boolean
                        objThisField = objUserProperties.Add(strPropName, Outlook.OlUserPropertyType.olYesNo, True)
                    Case VariantType.String
                        objThisField = objUserProperties.Add(strPropName, Outlook.OlUserPropertyType.olText, True)
                    Case VariantType.Double, VariantType.Long, VariantType.Integer
                        objThisField = objUserProperties.Add(strPropName, Outlook.OlUserPropertyType.olNumber, True)
                    Case VariantType.Date
                        objThisField = objUserProperties.Add(strPropName, Outlook.OlUserPropertyType.olDateTime, True)
                    Case VariantType.Currency
                        objThisField = objUserProperties.Add(strPropName, Outlook.OlUserPropertyType.olCurrency, True)
                End Select
            End If

            If Not objThisField Is Nothing Then
                Select Case intDataType
                    Case VariantType.Boolean
                        On Error Resume Next
                        objThisField.value = CBool(varValue)
                        If Err.Number Then
                            objThisField.value = CStr("")
                        End If
                    Case VariantType.String
                        objThisField.value = CStr(varValue)
                    Case VariantType.Double, VariantType.Long, VariantType.Integer
                        If IsNumeric(varValue) Then
                            objThisField.value = varValue
                        Else
                            objThisField.value = CInt(0)
                        End If
                    Case VariantType.Date
                        If IsDate(varValue) Then
                            objThisField.value = CDate(varValue)
                        Else
                            objThisField.value = GetCuluturedDate(CStr(varValue))
                        End If
                    Case VariantType.Currency
                        On Error Resume Next
                        If IsDBNull(varValue) Then
                            objThisField.value = 0
                        Else
                            ' If user's OS is not English (US), this is where
                            ' and error happens at.  In this case, we will
                            ' use the defaults of 0.
                            objThisField.value = CDbl(varValue)
                        End If
                End Select
            End If
        End If
        ReleaseCOM(objThisField)
        ReleaseCOM(objUserProperties)
        objThisField = Nothing
        objUserProperties = Nothing

        Exit Sub

GlobalErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "subSetUserDefinedFieldValue_FromItem", "")

    End Sub
    ''' <summary>
    ''' Reads strPropName from a UserProperties collection and converts it to intDataType. A found
    ''' property is converted with type-specific fallbacks. A missing property, or a Nothing
    ''' collection whose Find error is skipped, yields varDefaultValue converted to the type, or
    ''' else a neutral value such as 0, an empty string or datBadDate.
    ''' </summary>
    Public Function funcGetUserDefinedFieldValue(ByRef objFields As Outlook.UserProperties, ByVal strPropName As String, ByVal intDataType As VariantType, Optional ByVal varDefaultValue As Object = "") As Object

        '---------------------------------------------------------------------------------------
        ' Procedure : GetUserDefinedFieldValue
        '---------------------------------------------------------------------------------------
        '
        Dim objThisField As Outlook.UserProperty = Nothing
        ' Returned for Date requests when neither the stored value nor the default supplies a
        ' date.
        Dim datBadDate As Date = DateSerial(4501, 1, 1)
        Dim ReturnValue As Object = Nothing

        On Error GoTo GlobalErrorHandler

        ' This immediately replaces the handler above, so no error in this function reaches
        ' GlobalErrorHandler. After a failure, the function returns whatever ReturnValue held at
        ' that moment.
        On Error Resume Next
        objThisField = objFields.Find(strPropName)

        If Not objThisField Is Nothing Then
            Select Case intDataType
                Case VariantType.Boolean
                    ' A stored value that CBool cannot convert raises an error, which is skipped,
                    ' and the function returns Nothing.
                    ReturnValue = CBool(objThisField.value)
                Case VariantType.String
                    ' An empty stored text is replaced by a nonempty default. Stored '' with
                    ' default 'Open' returns 'Open', while stored 'Closed' returns 'Closed'
                    ' whatever the default is.
                    If CStr(varDefaultValue) <> "" And CStr(objThisField.value) = "" Then
                        ReturnValue = CStr(varDefaultValue)
                    Else
                        ReturnValue = CStr(objThisField.value)
                    End If
                ' Integer and Long return the stored value without conversion, so a stored 2.5
                ' comes back as 2.5, not 2.
                Case VariantType.Integer, VariantType.Long
                    If IsNumeric(objThisField.value) Then
                        ReturnValue = objThisField.value
                    Else
                        ReturnValue = CInt(0)
                    End If
                Case VariantType.Double
                    If IsNumeric(objThisField.value) Then
                        ReturnValue = CDbl(objThisField.value)
                    Else
                        ' A non-numeric stored value yields Integer 0 here, even though Double was
                        ' requested.
                        ReturnValue = CInt(0)
                    End If
                Case VariantType.Date
                    If IsDate(objThisField.value) Then
                        ReturnValue = CDate(objThisField.value)
                    Else
                        ' When the stored value is not a valid date, a nonempty default is parsed
                        ' through GetCuluturedDate; otherwise datBadDate is returned.
                        If varDefaultValue <> "" Then
                            ReturnValue = GetCuluturedDate(CStr(varDefaultValue))
                        Else
                            ReturnValue = datBadDate
                        End If
                    End If
                Case VariantType.Currency   ' Currency
                    ' DBNull reads as 0. If CDbl fails, the error is cleared and ReturnValue stays
                    ' Nothing.
                    If IsDBNull(objThisField.value) Then
                        ReturnValue = 0
                    Else
                        On Error Resume Next
                        ReturnValue = CDbl(objThisField.value)
                        Err.Clear()
                    End If
            End Select
        Else
            Select Case intDataType
                Case VariantType.Boolean
                    ' Only a numeric default is used here, so 0 gives False and 1 gives True. The
                    ' usual empty-string default leaves ReturnValue as Nothing.
                    If IsNumeric(varDefaultValue) Then
                        ReturnValue = CBool(varDefaultValue)
                    End If
                Case VariantType.String
                    If CStr(varDefaultValue) <> "" Then
                        ReturnValue = CStr(varDefaultValue)
                    Else
                        ReturnValue = CStr("")
                    End If
                Case VariantType.Integer
                    If IsNumeric(varDefaultValue) Then
                        ' A numeric default such as '7' returns 7, and a non-numeric default such
                        ' as '' returns 0.
                        If CInt(varDefaultValue) = 0 Then
                            ReturnValue = CInt(0)
                        Else
                            ReturnValue = CInt(varDefaultValue)
                        End If
                    Else
                        ReturnValue = CInt(0)
                    End If
                Case VariantType.Long
                    If IsNumeric(varDefaultValue) Then
                        If CLng(varDefaultValue) = 0 Then
                            ReturnValue = 0
                        Else
                            ReturnValue = CLng(varDefaultValue)
                        End If
                    Else
                        ReturnValue = 0
                    End If
                Case VariantType.Double
                    If IsNumeric(varDefaultValue) Then
                        If CDbl(varDefaultValue) = 0 Then
                            ReturnValue = 0
                        Else
                            ReturnValue = CDbl(varDefaultValue)
                        End If
                    Else
                        ReturnValue = 0
                    End If
                Case VariantType.Date
                    ' The default is returned exactly as given, without the GetCuluturedDate
                    ' parsing used when the property exists. A text default therefore comes back
                    ' as text rather than as a Date.
                    If varDefaultValue <> "" Then
                        ReturnValue = varDefaultValue
                    Else
                        ReturnValue = datBadDate
                    End If
                ' Currency ignores the default, so a missing property always returns 0.
                Case VariantType.Currency
                    ReturnValue = 0
            End Select
        End If

        Return ReturnValue

        Exit Function

GlobalErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "GetUserDefinedFieldValue", "")

    End Function
    ''' <summary>
    ''' Applies the same lookup and conversion rules as funcGetUserDefinedFieldValue, starting from
    ''' an item instead of its UserProperties collection. A Nothing item makes the UserProperties
    ''' read fail; the error is skipped and the default path below is taken.
    ''' </summary>
    Public Function funcGetUserDefinedFieldValue_FromItem(ByVal ouiItem As Object, ByVal strPropName As String, ByVal intDataType As VariantType, Optional ByVal varDefaultValue As Object = "") As Object

        '---------------------------------------------------------------------------------------
        ' Procedure : GetUserDefinedFieldValue
        '---------------------------------------------------------------------------------------
        '
        Dim objThisField As Outlook.UserProperty = Nothing
        Dim objUserProperties As Outlook.UserProperties = Nothing
        Dim datBadDate As Date = DateSerial(4501, 1, 1)
        Dim ReturnValue As Object = Nothing

        On Error GoTo GlobalErrorHandler

        On Error Resume Next
        ' The collection obtained here is not released before returning, unlike in
        ' subSetUserDefinedFieldValue_FromItem.
        objUserProperties = ouiItem.UserProperties
        objThisField = objUserProperties.Find(strPropName)

        If Not objThisField Is Nothing Then
            Select Case intDataType
                Case VariantType.Boolean
                    ReturnValue = CBool(objThisField.value)
                Case VariantType.String
                    If CStr(varDefaultValue) <> "" And CStr(objThisField.value) = "" Then
                        ReturnValue = CStr(varDefaultValue)
                    Else
                        ReturnValue = CStr(objThisField.value)
                    End If
                Case VariantType.Integer, VariantType.Long
                    If IsNumeric(objThisField.value) Then
                        ReturnValue = objThisField.value
                    Else
                        ReturnValue = CInt(0)
                    End If
                Case VariantType.Double
                    If IsNumeric(objThisField.value) Then
                        ReturnValue = CDbl(objThisField.value)
                    Else
                        ReturnValue = CInt(0)
                    End If
                Case VariantType.Date
                    If IsDate(objThisField.value) Then
                        ReturnValue = CDate(objThisField.value)
                    Else
                        If varDefaultValue <> "" Then
                            ReturnValue = GetCuluturedDate(CStr(varDefaultValue))
                        Else
                            ReturnValue = datBadDate
                        End If
                    End If
                Case VariantType.Currency   ' Currency
                    If IsDBNull(objThisField.value) Then
                        ReturnValue = 0
                    Else
                        On Error Resume Next
                        ReturnValue = CDbl(objThisField.value)
                        Err.Clear()
                    End If
            End Select
        Else
            Select Case intDataType
                Case VariantType.Boolean
                    If IsNumeric(varDefaultValue) Then
                        ReturnValue = CBool(varDefaultValue)
                    End If
                Case VariantType.String
                    If CStr(varDefaultValue) <> "" Then
                        ReturnValue = CStr(varDefaultValue)
                    Else
                        ReturnValue = CStr("")
                    End If
                Case VariantType.Integer
                    If IsNumeric(varDefaultValue) Then
                        If CInt(varDefaultValue) = 0 Then
                            ReturnValue = CInt(0)
                        Else
                            ReturnValue = CInt(varDefaultValue)
                        End If
                    Else
                        ReturnValue = CInt(0)
                    End If
                Case VariantType.Long
                    If IsNumeric(varDefaultValue) Then
                        If CLng(varDefaultValue) = 0 Then
                            ReturnValue = 0
                        Else
                            ReturnValue = CLng(varDefaultValue)
                        End If
                    Else
                        ReturnValue = 0
                    End If
                Case VariantType.Double
                    If IsNumeric(varDefaultValue) Then
                        If CDbl(varDefaultValue) = 0 Then
                            ReturnValue = 0
                        Else
                            ReturnValue = CDbl(varDefaultValue)
                        End If
                    Else
                        ReturnValue = 0
                    End If
                Case VariantType.Date
                    If varDefaultValue <> "" Then
                        ReturnValue = varDefaultValue
                    Else
                        ReturnValue = datBadDate

                    End If
                Case VariantType.Currency
                    ReturnValue = 0
            End Select
        End If

        Return ReturnValue

        Exit Function

GlobalErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "funcGetUserDefinedFieldValue_FromItem", "")

    End Function
    ''' <summary>
    ''' Stores strToSave as 1000-character text properties named strBaseName0, strBaseName1 and so
    ''' on, then writes the highest segment index into strBaseName &amp; 'Count'. A reader must
    ''' therefore fetch Count+1 segments. The item itself is not saved here. Any failure jumps to
    ''' the handler, which shows a permission message unless blnIgnoreErrors is set.
    ''' </summary>
    Public Function subFixLongProperty(ByVal ouiItem As Object, ByVal strToSave As String, ByVal strBaseName As String, Optional ByVal blnIgnoreErrors As Boolean = False)

        '---------------------------------------------------------------------------------------
        ' Procedure : subFixLongProperty
        ' Purpose   : Add corresponding property to an item, splitting it into segments.
        '---------------------------------------------------------------------------------------
        '
        ' psFixLongProperty Outlook.Item, strToSave As String, strBaseName As String
        On Error GoTo LongErrorHandler
        Dim longBaseLoop As Long, longOnlyLoop As Integer

        ' The division gives a Double, which assignment to the Integer rounds with banker's
        ' rounding. For example, 1400 characters gives 1.4 and rounds to 1, 1600 gives 1.6 and
        ' rounds to 2, and 2500 gives 2.5 and rounds to 2. In each case the loop reaches the last
        ' character; when the value rounds up, the final segment is empty.
        longOnlyLoop = Len(strToSave) / 1000

        For longBaseLoop = 0 To longOnlyLoop
            ' Mid is 1-based, so segment k holds characters k*1000+1 to k*1000+1000; with 2500
            ' characters, segment 2 holds 2001 to 2500. The type argument 1 is olText in
            ' OlUserPropertyType.
            ouiItem.UserProperties.Add(strBaseName & longBaseLoop, 1).value = Mid(strToSave, longBaseLoop * 1000 + 1, 1000)
        Next longBaseLoop

        ' The type argument 3 is olNumber. The stored value is the last segment index, not the
        ' segment count; for 2500 characters it is 2.
        ouiItem.UserProperties.Add(strBaseName & "Count", 3).value = longOnlyLoop

LongExit:
        Exit Function
LongErrorHandler:
        ' Errors are reported only when the caller did not ask to ignore them; either way, control
        ' resumes at LongExit and the function returns.
        If Not blnIgnoreErrors Then
            MsgBox("Error saving " & strBaseName & " " & CONST_CHECK_PERMISSION, MsgBoxStyle.Critical, "PeldeNor SharePoint Publisher Helper (Personal)")
        End If

        Resume LongExit

    End Function
    ''' <summary>
    ''' Builds a path such as \\Mailbox\Inbox\Projects for a folder by walking up through Parent
    ''' until it reaches a folder whose name equals one of the namespace's top-level folders. A
    ''' folder whose parent is the namespace itself returns \\ followed by its own name. This is the
    ''' format funcFolderFromPath splits back into folders.
    ''' </summary>
    Public Function funcGetFullFolderPath(ByRef oufFolder As Outlook.MAPIFolder, ByVal oun As Outlook.NameSpace)

        '---------------------------------------------------------------------------------------
        ' Procedure : funcGetFullFolderPath
        '---------------------------------------------------------------------------------------
        '
        Dim oufFolderTemp As Outlook.MAPIFolder
        Dim strFolderList As String
        Dim strFolders As String = ""
        Dim strTmpFldrName As String
        Dim blnSubFolder As Boolean
        Dim varFolders As Object
        Dim varTmpFldrName As Object

        On Error Resume Next

        'To get names of all family folders
        strFolderList = oufFolder.Name

        ' Collects the top-level folder names separated by semicolons. The Split below therefore
        ' ends with one empty entry, which matches no real folder name.
        For Each oufFolderTemp In oun.Folders
            strFolders = strFolders & oufFolderTemp.Name & ";"
        Next

        varFolders = Split(strFolders, ";")
        oufFolderTemp = oufFolder

        ' A top-level folder has the namespace as its parent and returns directly, so the walk
        ' below always starts from a subfolder.
        If TypeOf oufFolder.Parent Is Outlook.NameSpace Then Return "\\" & strFolderList

        ' For Projects under Inbox under Mailbox, the first pass finds Inbox among no top-level
        ' names and builds Inbox\Projects. The second pass matches Mailbox, builds
        ' \\Mailbox\Inbox\Projects and ends the loop.
        Do While Not blnSubFolder
            oufFolderTemp = oufFolderTemp.Parent
            strTmpFldrName = oufFolderTemp.Name
            blnSubFolder = False

            For Each varTmpFldrName In varFolders
                ' Matching is by name only, so a subfolder whose name equals a top-level folder's
                ' name also ends the walk at that point.
                If varTmpFldrName = strTmpFldrName Then
                    blnSubFolder = True
                End If
            Next

            If Not blnSubFolder Then
                strFolderList = strTmpFldrName & "\" & strFolderList
            Else
                strFolderList = "\\" & strTmpFldrName & "\" & strFolderList
            End If
        Loop

        oufFolderTemp = Nothing

        Return strFolderList

    End Function

    ''' <summary>
    ''' Undoes three percent escapes in one folder-name segment, then trims surrounding spaces.
    ''' </summary>
    Public Function DecodeFolderName(ByVal strRawFolder As String) As String

        On Error GoTo GlobalErrorHandler
        Dim strTmp As String = ""

        strTmp = Replace(strRawFolder, "%5C", "\")
        strTmp = Replace(strTmp, "%2F", "/")
        ' '%25' is replaced last so that an escaped percent is not decoded twice: '%255C' becomes
        ' '%5C', not a backslash.
        strTmp = Replace(strTmp, "%25", "%")

        Return Trim(strTmp)

        Exit Function

GlobalErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "CommonDBCodes.DecodeFolderName", "")

    End Function

    ''' <summary>
    ''' Reverses funcGetFullFolderPath. Splitting '\\Mailbox\Inbox\Projects' on backslashes gives
    ''' '', '', 'Mailbox', 'Inbox' and 'Projects'. Element 2 therefore names the top-level folder
    ''' and each later element a subfolder, each decoded by DecodeFolderName. A path with no
    ''' backslash is treated as a recipient name, and that recipient's shared Inbox is opened. Any
    ''' raised error goes to the handler, which returns Nothing without a message.
    ''' </summary>
    Public Function funcFolderFromPath(ByVal strPath As String, Optional ByVal blnReportError As Boolean = False) As Outlook.MAPIFolder

        ' fnFolderFromPath - returns Outlook.MAPIFolder from a specified path.
        ' May return Nothing if no folder has been found.
        ' strPath - path like "Personal Folders\Test\Docs\Word"
        Dim objArr As Object = Nothing, lngCt As Integer = 0
        Dim oufFolder As Outlook.MAPIFolder = Nothing
        Dim onuRecipient As Outlook.Recipient = Nothing
        Dim strErrFolder As String = ""

        On Error GoTo GlobalErrorHandler

        If Trim(strPath) <> "" Then
            objArr = Split(strPath, "\")
            ' The first branch needs at least three elements. 'A\B' has only two, so reading
            ' objArr(2) raises and the handler returns Nothing.
            If UBound(objArr) > 0 Then
                strErrFolder = DecodeFolderName(objArr(2))
                oufFolder = ounCurrNameSpace.Folders.Item(strErrFolder)
                For lngCt = 3 To UBound(objArr)
                    strErrFolder = DecodeFolderName(objArr(lngCt))
                    oufFolder = oufFolder.Folders.Item(strErrFolder)
                Next
            Else
                ' The single element is resolved as a recipient, and GetSharedDefaultFolder opens
                ' that mailbox's Inbox.
                onuRecipient = ounCurrNameSpace.CreateRecipient(objArr(0))
                oufFolder = ounCurrNameSpace.GetSharedDefaultFolder(onuRecipient, Outlook.OlDefaultFolders.olFolderInbox)
            End If
            ' The message appears only when a lookup returned Nothing without raising; raised
            ' errors bypass it. strErrFolder then holds the last segment tried.
            If oufFolder Is Nothing Then
                If blnReportError Then
                    MsgBox("Cannot access the specified path!" & vbNewLine & "Please make sure it exists and you have the appropriate permission!" & vbNewLine & strErrFolder, MsgBoxStyle.Critical, "PeldeNor SharePoint Publisher Helper (Personal)")
                End If
            End If
        End If

        Return oufFolder

ExitHere:
        onuRecipient = Nothing

        Exit Function

GlobalErrorHandler:
        Resume ExitHere

    End Function

    ''' <summary>
    ''' Only drops the module's two shared references; Outlook keeps running. subGetOutlook
    ''' reconnects on its next call because it tests oua for Nothing.
    ''' </summary>
    Public Sub subKillOutlookObjects()

        '---------------------------------------------------------------------------------------
        ' Procedure : subKillOutlookObjects
        '---------------------------------------------------------------------------------------
        '
        On Error Resume Next

        ounCurrNameSpace = Nothing
        oua = Nothing
        Call Err.Clear()

    End Sub

    ''' <summary>
    ''' Reads the major version into the shared intOutlookVersion, sets HideCommandBars from it and
    ''' returns it. For example, a Version of '16.0.1234.1000' gives 16, so HideCommandBars becomes
    ''' True.
    ''' </summary>
    Public Function OutlookVersion2(ByVal ouaTemp) As Integer

        '---------------------------------------------------------------------------------------
        ' Procedure : OutlookVersion2
        ' Purpose   : Returns Outlook's version number.
        '               Version security for toolbars attachments
        '               Version 10.xxxx = Outlook 2002
        '               Version 11.xxxx = Outlook 2003
        '---------------------------------------------------------------------------------------
        '
        On Error GoTo GlobalErrorHandler

        ' intOutlookVersion is the value the ribbon, CommandBar and ReleaseCOM branches elsewhere
        ' in this module compare against 14.
        intOutlookVersion = fncGetVersion(ouaTemp.Version)

        ' Office 2010 and later
        If intOutlookVersion >= 14 Then
            HideCommandBars = True
        Else
            HideCommandBars = False
        End If

        Return intOutlookVersion

        Exit Function

GlobalErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "OutlookVersion2", "")

    End Function

    ''' <summary>
    ''' Returns the digits before the first dot. For '14.0.7015.1000', InStr finds position 3, Left
    ''' keeps '14' and CInt gives 14.
    ''' </summary>
    Private Function fncGetVersion(ByVal strVersion As String) As Integer

        '---------------------------------------------------------------------------------------
        ' Procedure : fncGetVersion (FUNCTION)
        ' Purpose   : To extract the installation version from Outlook or Access
        '---------------------------------------------------------------------------------------
        '
        Dim lngPos As Integer

        ' The string must contain a dot. Without one, lngPos is 0, Left receives -1 and raises an
        ' error that reaches the caller's handler.
        lngPos = InStr(1, strVersion, ".")
        strVersion = Left(strVersion, lngPos - 1)
        Return CInt(strVersion)

    End Function

    ''' <summary>
    ''' Brings the Outlook explorer to the front so the PickFolder dialog appears above it, waits
    ''' for the user's choice, then reactivates the passed form. The chosen folder is returned, or
    ''' Nothing when the user cancels or any step fails, since every error here is skipped.
    ''' </summary>
    Public Function funcPickOutlookFolder(ByRef frmToReactiveate As Object) As Outlook.MAPIFolder

        '---------------------------------------------------------------------------------------
        ' Procedure : funcPickOutlookFolder
        ' Purpose   : Use this function to open a folder explorer and return a selected folder
        '---------------------------------------------------------------------------------------
        '
        Dim ouiCurFolder As Outlook.MAPIFolder = Nothing
        Dim ouiExpCurr As Outlook.Explorer = Nothing

        On Error Resume Next

        ouiExpCurr = oua.ActiveExplorer()
        ' Bugfix - HelpDeskDesigner doesn't close
        ' Problem arises with OL2003 and late versions
        ouiExpCurr.Activate()
        ' AppActivate locates the top-level window by its caption text.
        AppActivate(oua.ActiveWindow.caption)

        ouiCurFolder = ounCurrNameSpace.PickFolder
        If Not frmToReactiveate Is Nothing Then
            ' frmToReactiveate is late-bound and needs Text and Focus members, as a Windows Forms
            ' form has.
            AppActivate(frmToReactiveate.Text)
            frmToReactiveate.Focus()
        End If

        Call Err.Clear()

        ' The explorer reference goes to ReleaseCOM only above version 14; for other versions the
        ' variable is just set to Nothing.
        If intOutlookVersion > 14 Then
            ReleaseCOM(ouiExpCurr)
        End If
        ouiExpCurr = Nothing

        Return ouiCurFolder

    End Function
    ''' <summary>
    ''' Opens any item by its entry ID, optionally within a given store. It uses the cached
    ''' namespace when set and otherwise a fresh MAPI namespace from oua. Errors are skipped, so an
    ''' unknown or empty ID returns Nothing. The return type is untyped, so the caller decides what
    ''' kind of item it expects.
    ''' </summary>
    Public Function GetItemFromID(ByVal EntryID As String, Optional ByVal StoreID As String = "")

        '---------------------------------------------------------------------------------------
        ' Procedure : GetItemFromID
        ' Purpose   : Call any item in any open Outlook folder
        '---------------------------------------------------------------------------------------
        '
        Dim oumItem As Object = Nothing 'Outlook.MailItem

        On Error GoTo GetItemFromIDHandler

        If Not ounCurrNameSpace Is Nothing Then
            On Error Resume Next
            ' An empty StoreID selects the one-argument form of GetItemFromID.
            If StoreID <> "" Then
                oumItem = ounCurrNameSpace.GetItemFromID(EntryID, StoreID)
            Else
                oumItem = ounCurrNameSpace.GetItemFromID(EntryID)
            End If
            Call Err.Clear()
        Else
            On Error Resume Next
            If StoreID <> "" Then
                oumItem = oua.GetNamespace("MAPI").GetItemFromID(EntryID, StoreID)
            Else
                oumItem = oua.GetNamespace("MAPI").GetItemFromID(EntryID)
            End If
            Call Err.Clear()
        End If

        Return oumItem

        Exit Function

GetItemFromIDHandler:
        Call subGlobalErrorHandler(Err, Erl, "GetItemFromID", "")

    End Function
    ''' <summary>
    ''' Uses the same namespace choice and error skipping as GetItemFromID, returning Nothing when
    ''' the requested default folder cannot be obtained.
    ''' </summary>
    Public Function GetDefaultFolder(ByVal FolderType As Outlook.OlDefaultFolders) As Outlook.MAPIFolder

        '---------------------------------------------------------------------------------------
        ' Procedure : GetDefaultFolder
        ' Purpose   : Returning the default folder for a given Outlook OlDefaultFolder
        '---------------------------------------------------------------------------------------
        '
        Dim oufGetFolderTemp As Outlook.MAPIFolder = Nothing

        On Error GoTo GetDefaultFolderHandler

        If Not ounCurrNameSpace Is Nothing Then
            On Error Resume Next
            oufGetFolderTemp = ounCurrNameSpace.GetDefaultFolder(FolderType)
            Call Err.Clear()
        Else
            On Error Resume Next
            oufGetFolderTemp = oua.GetNamespace("MAPI").GetDefaultFolder(FolderType)
            Call Err.Clear()
        End If

        Return oufGetFolderTemp

        Exit Function

GetDefaultFolderHandler:
        Call subGlobalErrorHandler(Err, Erl, "GetDefaultFolder", "")

    End Function
    ''' <summary>
    ''' Classifies a path the same way funcFolderFromPath chooses its branch.
    ''' </summary>
    Function fncFolderFromPathType(ByVal strPath As String) As String
        '-----------------------------------------
        'returns the name of the last object.
        '-----------------------------------------
        Dim objArr As Object

        On Error GoTo ErrHandler
        If Trim(strPath) <> "" Then
            objArr = Split(strPath, "\")
            ' Any backslash gives 'Folder', no backslash gives 'MailBox', and a blank path gives
            ' an empty string.
            If UBound(objArr) > 0 Then
                fncFolderFromPathType = "Folder"
            Else
                fncFolderFromPathType = "MailBox"
            End If
        Else
            fncFolderFromPathType = ""
        End If

ExitHere:
        Exit Function

ErrHandler:
        fncFolderFromPathType = ""
        Resume ExitHere

    End Function
    ''' <summary>
    ''' Executes the CommandBar control with ID 1751 on the given inspector, once per process. The
    ''' Static blnHacked keeps its value across calls and is set only when an enabled control was
    ''' found. After that, later calls do nothing, even for other inspectors.
    ''' </summary>
    Public Sub DisableCCBCC(ByRef ouiCurrInspector As Object)

        '---------------------------------------------------------------------------------------
        ' Procedure : DisableCCBCC
        ' Purpose   : Disabling CC/BCC buttons as not used
        '---------------------------------------------------------------------------------------
        '
        Static blnHacked As Boolean
        Dim ouiCurCtl As Object = Nothing 'Outlook.CommandBarButton

        On Error Resume Next
        If Not blnHacked Then
            ouiCurCtl = ouiCurrInspector.CommandBars.FindControl(, 1751)
            Call Err.Clear()

            If Not ouiCurCtl Is Nothing Then
                ' A missing or disabled control leaves the flag False, so the next call tries
                ' again.
                If ouiCurCtl.Enabled = True Then
                    blnHacked = True
                    ' The flag is set before Execute, so even a failed Execute counts as done.
                    ouiCurCtl.Execute()
                End If
            End If
        End If

        ouiCurCtl = Nothing
        Call Err.Clear()

    End Sub

    ''' <summary>
    ''' Tries the process's own CreateObject first, then asks the Outlook application to create the
    ''' object. Nothing is returned when both fail, and no error escapes the function.
    ''' </summary>
    Public Function fncCreateObject(ByVal strClass As String) As Object

        '---------------------------------------------------------------------------------------
        ' Procedure : fncCreateObject
        ' Purpose   : Preventing exceptions when unable to CreateObject
        '---------------------------------------------------------------------------------------
        '
        Dim objNew As Object = Nothing

        On Error Resume Next
        objNew = CreateObject(strClass)
        Call Err.Clear()

        If objNew Is Nothing Then
            ' The second attempt needs a connected oua; without one, a failed first attempt
            ' returns Nothing.
            If Not oua Is Nothing Then
                On Error Resume Next
                objNew = oua.CreateObject(strClass)
                Call Err.Clear()
            End If
        End If

        If Not objNew Is Nothing Then
            fncCreateObject = objNew
        Else
            fncCreateObject = Nothing
        End If

        Call Err.Clear()

    End Function

    ''' <summary>
    ''' Maps a category color index from 1 to 25 to its display name, and -1 or 0 to 'No color
    ''' assigned.'. Any other index matches no case and returns an empty string.
    ''' </summary>
    Public Function GetOutlookCategoryColorName(ByVal ColorIndex As Integer) As String

        Dim sColor As String = ""
        On Error GoTo GetOutlookCategoryColorName_Error

        Select Case ColorIndex
            Case 1
                sColor = "Red"
            Case 2
                sColor = "Orange"
            Case 3
                sColor = "Peach"
            Case 4
                sColor = "Yellow"
            Case 5
                sColor = "Green"
            Case 6
                sColor = "Teal"
            Case 7
                sColor = "Olive"
            Case 8
                sColor = "Blue"
            Case 9
                sColor = "Purple"
            Case 10
                sColor = "Maroon"
            Case 11
                sColor = "Steel"
            Case 12
                sColor = "Dark Steel"
            Case 13
                sColor = "Gray"
            Case 14
                sColor = "Dark Gray"
            Case 15
                sColor = "Black"
            Case 16
                sColor = "Dark Red"
            Case 17
                sColor = "Dark Orange"
            Case 18
                sColor = "Dark Peach"
            Case 19
                sColor = "Dark Yellow"
            Case 20
                sColor = "Dark Green"
            Case 21
                sColor = "Dark Teal"
            Case 22
                sColor = "Dark Olive"
            Case 23
                sColor = "Dark Blue"
            Case 24
                sColor = "Dark Purple"
            Case 25
                sColor = "Dark Maroon"

            Case -1, 0
                sColor = "No color assigned."
        End Select

        Return sColor

        Exit Function

GetOutlookCategoryColorName_Error:
        Call subGlobalErrorHandler(Err, Erl, "GetOutlookCategoryColorName", "")
    End Function

    ''' <summary>
    ''' Returns the swatch color for a category color index, using the same numbering as
    ''' GetOutlookCategoryColorName, with -1 and 0 sharing one color. An index outside -1 to 25
    ''' matches no case and returns the unassigned Color value, Color.Empty.
    ''' </summary>
    Public Function GetOleColorFromColorIndex(ByVal intColorIndex As Integer) As Drawing.Color
        Dim colResult As Drawing.Color

        On Error GoTo GetOleColorFromColorIndex_Error

        Select Case intColorIndex
            Case 0, -1
                colResult = Drawing.ColorTranslator.FromOle(&HE5CEC3)
            Case 1
                colResult = Drawing.ColorTranslator.FromOle(&H6A63E4)
            Case 2
                colResult = Drawing.ColorTranslator.FromOle(&H5494F4)
            Case 3
                colResult = Drawing.ColorTranslator.FromOle(&H4CCAFF)
            Case 4
                colResult = Drawing.ColorTranslator.FromOle(&H54F9FF)
            Case 5
                colResult = Drawing.ColorTranslator.FromOle(&H7AD183)
            Case 6
                colResult = Drawing.ColorTranslator.FromOle(&HB5D27B)
            Case 7
                colResult = Drawing.ColorTranslator.FromOle(&H8AC1B0)
            Case 8
                colResult = Drawing.ColorTranslator.FromOle(&HD99B72)
            Case 9
                colResult = Drawing.ColorTranslator.FromOle(&HD17892)
            Case 10
                colResult = Drawing.ColorTranslator.FromOle(&HA282C3)
            Case 11
                colResult = Drawing.ColorTranslator.FromOle(&HDDCCC4)
            Case 12
                colResult = Drawing.ColorTranslator.FromOle(&H755647)
            Case 13
                colResult = Drawing.ColorTranslator.FromOle(&HA5A5A5)
            Case 14
                colResult = Drawing.ColorTranslator.FromOle(&H4F4F4F)
            Case 15
                colResult = Drawing.ColorTranslator.FromOle(&H0)
            Case 16
                colResult = Drawing.ColorTranslator.FromOle(&H241DA8)
            Case 17
                colResult = Drawing.ColorTranslator.FromOle(&HD4DAC)
            Case 18
                colResult = Drawing.ColorTranslator.FromOle(&H178A8)
            Case 19
                colResult = Drawing.ColorTranslator.FromOle(&H19195)
            Case 20
                colResult = Drawing.ColorTranslator.FromOle(&H2A7634)
            Case 21
                colResult = Drawing.ColorTranslator.FromOle(&H61792D)
            Case 22
                colResult = Drawing.ColorTranslator.FromOle(&H38695C)
            Case 23
                colResult = Drawing.ColorTranslator.FromOle(&H8E502A)
            Case 24
                colResult = Drawing.ColorTranslator.FromOle(&H8D314E)
            Case 25
                colResult = Drawing.ColorTranslator.FromOle(&H5D3680)
        End Select

        Return colResult

        Exit Function

GetOleColorFromColorIndex_Error:
        Call subGlobalErrorHandler(Err, Erl, "GetOleColorFromColorIndex", "")
    End Function

    ''' <summary>
    ''' Chooses a converter by field name, compared in lowercase so that 'Importance' and
    ''' 'IMPORTANCE' both match. The field 'status' maps to task status. An unknown field returns
    ''' the raw value, implicitly converted to String, so 5 becomes '5'.
    ''' </summary>
    Public Function GetEnumString(ByVal strField As String, ByVal intValue As Object) As String

        Select Case LCase(strField)
            Case "importance"
                Return GetImportance(intValue)
            Case "flagstatus"
                Return GetFlagStatus(intValue)
            Case "flagicon"
                Return GetFlagIcon(intValue)
            Case "sensitivity"
                Return GetSensitivity(intValue)
            Case "bodyformat"
                Return GetBodyFormat(intValue)
            Case "busystatus"
                Return GetBusyStatus(intValue)
            Case "downloadstate"
                Return GetDownloadState(intValue)
            Case "status"
                Return GetTaskStatus(intValue)
            Case "meetingstatus"
                Return GetMeetingStatus(intValue)
            Case "netmeetingtype"
                Return GetNetMeetingType(intValue)
            Case "gender"
                Return GetContactGender(intValue)
            Case "selectedmailingaddress"
                Return GetContactSelectedMailingAddress(intValue)
            Case "delegationstate"
                Return GetDelegationState(intValue)
            Case "ownership"
                Return GetOwnership(intValue)
            Case "responsestatus"
                Return GetResponseStatus(intValue)
            Case "recurrencestate"
                Return GetRecurrenceState(intValue)
            Case Else
                Return intValue
        End Select

    End Function

    ''' <summary>
    ''' Any value equal to 0 gives 'False' and anything else gives 'True'. The comparison is
    ''' late-bound, so the text '0' also counts as 0.
    ''' </summary>
    Public Function GetBoolean(ByVal intValue As Object) As String

        If intValue = 0 Then
            Return "False"
        Else
            Return "True"
        End If

    End Function

    ''' <summary>
    ''' Values other than 1 and 2, including 0, fall to 'Low'.
    ''' </summary>
    Public Function GetImportance(ByVal intValue As Object) As String

        Select Case intValue
            Case 1
                Return "Normal"
            Case 2
                Return "High"
            Case Else
                Return "Low"
        End Select

    End Function

    ''' <summary>
    ''' Values other than 1 and 2, including 0, give 'None'.
    ''' </summary>
    Public Function GetFlagStatus(ByVal intValue As Object) As String

        Select Case intValue
            Case 1
                Return "Complete"
            Case 2
                Return "Marked"
            Case Else
                Return "None"
        End Select

    End Function

    ''' <summary>
    ''' Colors are numbered 1 to 6; 0 and any other value give 'None'.
    ''' </summary>
    Public Function GetFlagIcon(ByVal intValue As Object) As String

        Select Case intValue
            Case 1
                Return "Purple"
            Case 2
                Return "Orange"
            Case 3
                Return "Green"
            Case 4
                Return "Yellow"
            Case 5
                Return "Blue"
            Case 6
                Return "Red"
            Case Else
                Return "None"
        End Select

    End Function

    ''' <summary>
    ''' Values 0 and anything outside 1 to 3 give 'Normal'.
    ''' </summary>
    Public Function GetSensitivity(ByVal intValue As Object) As String

        Select Case intValue
            Case 1
                Return "Personal"
            Case 2
                Return "Private"
            Case 3
                Return "Confidential"
            Case Else
                Return "Normal"
        End Select

    End Function

    ''' <summary>
    ''' Values 0 and anything outside 1 to 3 give 'Unspecified'.
    ''' </summary>
    Public Function GetBodyFormat(ByVal intValue As Object) As String

        Select Case intValue
            Case 1
                Return "Plain"
            Case 2
                Return "HTML"
            Case 3
                Return "Rich Text"
            Case Else
                Return "Unspecified"
        End Select

    End Function

    ''' <summary>
    ''' Values 0 and anything outside 1 to 3 give 'Free'.
    ''' </summary>
    Public Function GetBusyStatus(ByVal intValue As Object) As String

        Select Case intValue
            Case 1
                Return "Tentative"
            Case 2
                Return "Busy"
            Case 3
                Return "Out of Office"
            Case Else
                Return "Free"
        End Select

    End Function

    ''' <summary>
    ''' Only 1 gives 'Full Item'; every other value, including 0, gives 'Header Only'.
    ''' </summary>
    Public Function GetDownloadState(ByVal intValue As Object) As String

        If intValue = 1 Then
            Return "Full Item"
        Else
            Return "Header Only"
        End If

    End Function

    ''' <summary>
    ''' Values 0 and anything outside 1 to 4 give 'Not Started'.
    ''' </summary>
    Public Function GetTaskStatus(ByVal intValue As Object) As String

        Select Case intValue
            Case 1
                Return "In Progress"
            Case 2
                Return "Completed"
            Case 3
                Return "Waiting"
            Case 4
                Return "Deferred"
            Case Else
                Return "Not Started"
        End Select

    End Function

    ''' <summary>
    ''' Only 1, 3 and 5 have names; 0, 2, 4 and any other value give 'Non-Meeting'.
    ''' </summary>
    Public Function GetMeetingStatus(ByVal intValue As Object) As String

        Select Case intValue
            Case 1
                Return "Meeting"
            Case 3
                Return "Received"
            Case 5
                Return "Canceled"
            Case Else
                Return "Non-Meeting"
        End Select

    End Function

    ''' <summary>
    ''' Values 0 and anything other than 1 or 2 give 'Net Meeting'.
    ''' </summary>
    Public Function GetNetMeetingType(ByVal intValue As Object) As String

        Select Case intValue
            Case 1
                Return "Net Show"
            Case 2
                Return "Exchange Conferencing"
            Case Else
                Return "Net Meeting"
        End Select

    End Function

    ''' <summary>
    ''' Values 0 and anything other than 1 or 2 give 'Unspecified'.
    ''' </summary>
    Public Function GetContactGender(ByVal intValue As Object) As String

        Select Case intValue
            Case 1
                Return "Female"
            Case 2
                Return "Male"
            Case Else
                Return "Unspecified"
        End Select

    End Function

    ''' <summary>
    ''' Values 0 and anything outside 1 to 3 give 'None'.
    ''' </summary>
    Public Function GetContactSelectedMailingAddress(ByVal intValue As Object) As String

        Select Case intValue
            Case 1
                Return "Home"
            Case 2
                Return "Business"
            Case 3
                Return "Other"
            Case Else
                Return "None"
        End Select

    End Function

    ''' <summary>
    ''' Values 0 and anything outside 1 to 3 give 'Not Delegated'.
    ''' </summary>
    Public Function GetDelegationState(ByVal intValue As Object) As String

        Select Case intValue
            Case 1
                Return "Delegation Unknown"
            Case 2
                Return "Delegation Accepted"
            Case 3
                Return "Delegation Declined"
            Case Else
                Return "Not Delegated"
        End Select

    End Function

    ''' <summary>
    ''' Values 0 and anything other than 1 or 2 give 'New Task'.
    ''' </summary>
    Public Function GetOwnership(ByVal intValue As Object) As String

        Select Case intValue
            Case 1
                Return "Delegated Task"
            Case 2
                Return "Own Task"
            Case Else
                Return "New Task"
        End Select

    End Function

    ''' <summary>
    ''' Values 0 and anything outside 1 to 5 give 'None'.
    ''' </summary>
    Public Function GetResponseStatus(ByVal intValue As Object) As String

        Select Case intValue
            Case 1
                Return "Organized"
            Case 2
                Return "Tentative"
            Case 3
                Return "Accepted"
            Case 4
                Return "Declined"
            Case 5
                Return "Not Responded"
            Case Else
                Return "None"
        End Select

    End Function

    ''' <summary>
    ''' Values 0 to 3 have names, and the text for 1 ends with a space, which callers comparing the
    ''' result must allow for. Any other value gives 'None'.
    ''' </summary>
    Public Function GetRecurrenceState(ByVal intValue As Object) As String

        Select Case intValue
            Case 2
                Return "Appointment Occurrence"
            Case 1
                Return "Appointment Master "
            Case 3
                Return "Appointment Exception"
            Case 0
                Return "Appointment Not Recurring"
            Case Else
                Return "None"
        End Select

    End Function

    ''' <summary>
    ''' Shows the form modally. Any error, such as an argument without ShowDialog, is skipped, and
    ''' the dialog result is discarded, so the caller cannot tell how it closed.
    ''' </summary>
    Public Sub ShowFormModal(ByVal frmWindow As Object)

        On Error Resume Next
        frmWindow.ShowDialog()
        Call Err.Clear()

    End Sub

    ''' <summary>
    ''' Returns True only for a recurring AppointmentItem whose state is not the series master, such
    ''' as an occurrence or an exception. Every other case, including Nothing and non-appointment
    ''' items, reaches Exit Function and returns the default False.
    ''' </summary>
    Public Function IsRecurrenceAppointmentOccurence(ByVal objItem As Object) As Boolean

        On Error GoTo IsRecurrenceAppointmentOccurenceHandler

        If Not objItem Is Nothing Then
            If TypeOf objItem Is Outlook.AppointmentItem Then
                If objItem.IsRecurring = True Then
                    If objItem.RecurrenceState <> Outlook.OlRecurrenceState.olApptMaster Then
                        Return True
                    End If
                End If
            End If
        End If

        Exit Function

IsRecurrenceAppointmentOccurenceHandler:
        Call subGlobalErrorHandler(Err, Erl, "IsRecurrenceAppointmentOccurence", "")

    End Function

    ''' <summary>
    ''' For a recurring appointment, returns the item itself when it is the series master. For any
    ''' other recurrence state, it returns the occurrence its pattern holds at the item's own Start.
    ''' Nothing or a non-recurring item returns Nothing.
    ''' </summary>
    Public Function GetRecurrenceAppointment(ByVal objRecurringAppointment As Outlook.AppointmentItem)

        Dim objItem As Object

        On Error GoTo GetRecurrenceAppointmentHandler

        If Not objRecurringAppointment Is Nothing Then
            If objRecurringAppointment.IsRecurring = True Then
                If objRecurringAppointment.RecurrenceState = Outlook.OlRecurrenceState.olApptMaster Then
                    Return objRecurringAppointment
                Else
                    Dim objRecurPattern As Outlook.RecurrencePattern = objRecurringAppointment.GetRecurrencePattern()
                    ' GetOccurrence raises when no occurrence starts at that time. The error goes
                    ' to the handler, after which the function returns Nothing.
                    Dim objRecurringItem = objRecurPattern.GetOccurrence(objRecurringAppointment.Start)
                    If Not objRecurringItem Is Nothing Then
                        Return objRecurringItem
                    End If
                    ' Reached only when GetOccurrence returned Nothing without raising; execution
                    ' then continues to Return Nothing.
                    objRecurPattern = Nothing
                    objRecurringItem = Nothing
                End If
            End If
        End If

        Return Nothing

        Exit Function

GetRecurrenceAppointmentHandler:
        Call subGlobalErrorHandler(Err, Erl, "GetRecurrenceAppointment", "")

    End Function

    ''' <summary>
    ''' Looks up the occurrence of a recurring series that starts at dtStart. Nothing is returned
    ''' for a Nothing or non-recurring item. If no occurrence starts at dtStart, GetOccurrence
    ''' raises and the handler runs.
    ''' </summary>
    Public Function GetOccurenceAppointmentOnly(ByVal objRecurringAppointment As Outlook.AppointmentItem, ByVal dtStart As Date) As Outlook.AppointmentItem

        Dim objItem As Object

        On Error GoTo GetOccurenceAppointmentOnlyHandler

        If Not objRecurringAppointment Is Nothing Then
            If objRecurringAppointment.IsRecurring = True Then
                Dim objRecurPattern As Outlook.RecurrencePattern = objRecurringAppointment.GetRecurrencePattern()
                ' The variable is typed as AppointmentItem, so GetOccurrence's result is cast on
                ' assignment.
                Dim objRecurringItem As Outlook.AppointmentItem = objRecurPattern.GetOccurrence(dtStart)
                If Not objRecurringItem Is Nothing Then
                    Return objRecurringItem
                End If
                objRecurPattern = Nothing
                objRecurringItem = Nothing
            End If
        End If

        Exit Function

GetOccurenceAppointmentOnlyHandler:
        Call subGlobalErrorHandler(Err, Erl, "GetOccurenceAppointmentOnly", "")
    End Function
    ''' <summary>
    ''' Tests whether Outlook's active window is an inspector, judged by its runtime type name. The
    ''' result is False when Outlook is not connected or has no active window.
    ''' </summary>
    Public Function IsActiveWindowOfInspector() As Boolean

        '---------------------------------------------------------------------------------------
        ' Procedure : OOM.IsActiveWindowOfInspector
        ' Purpose   : Determine if the Outlook window displayed is an Inspector window.
        '---------------------------------------------------------------------------------------
        '

        On Error Resume Next
        Dim ouiCurrInspector As Object = oua.ActiveWindow()   'Outlook.Inspector
        Call Err.Clear()

        On Error Resume Next
        If Not ouiCurrInspector Is Nothing Then
            ' An explorer window reports a different type name, so it leaves the function's
            ' default False in place.
            If TypeName(ouiCurrInspector) = "Inspector" Then
                IsActiveWindowOfInspector = True
            End If
        End If
        Call Err.Clear()
        ouiCurrInspector = Nothing

    End Function

    ''' <summary>
    ''' Extracts a file path from a hex-encoded store ID. Each pair of hex digits becomes one
    ''' character, null characters are removed, and the text from the drive letter before the first
    ''' ':\' onward is returned. If no ':\' is present, the function returns Nothing.
    ''' </summary>
    Public Function GetPathFromStoreID(ByVal sStoreID As String) As String
        On Error Resume Next
        Dim i As Long
        Dim sPath As String = ""
        For i = 1 To Len(sStoreID) Step 2
            ' Each two-digit slice is prefixed with &h so that Chr reads it as hexadecimal; an odd
            ' trailing digit forms a one-digit slice.
            sPath = sPath & Chr("&h" & Mid(sStoreID, i, 2))
        Next
        'Get rid of the extra NULL characters.
        sPath = Replace(sPath, vbNullChar, "")
        Dim iInStr As Long
        iInStr = InStr(sPath, ":\")
        If iInStr Then
            ' Keeps Len - (iInStr - 2) characters from the right, which is everything from
            ' position iInStr - 1, the drive letter. With ':\' at position 5, the result starts at
            ' position 4.
            GetPathFromStoreID = Right(sPath, Len(sPath) - (iInStr - 2))
        End If
    End Function

    ''' <summary>
    ''' Classifies an item as 'task' when its message class contains IPM.TASK, and as 'appointment'
    ''' otherwise, so mail and every other class also yield 'appointment'.
    ''' </summary>
    Public Function GetItemTypeName(ByVal ouiItem As Object) As String

        Dim strMsgClass As String

        On Error GoTo GetItemTypeNameHandler

        ' Uppercasing lets a message class such as 'IPM.Task.Custom' match in any letter case.
        strMsgClass = UCase(ouiItem.MessageClass)

        If InStr(strMsgClass, "IPM.TASK") > 0 Then
            GetItemTypeName = "task"
        Else
            GetItemTypeName = "appointment"
        End If

        Call Err.Clear()

        Exit Function

GetItemTypeNameHandler:
        Call subGlobalErrorHandler(Err, Erl, "GetItemTypeName", "")

    End Function

    ''' <summary>
    ''' Returns the item open in the active inspector, or, from the active explorer, either the
    ''' whole Selection collection (blnOptionSelection True) or its first item. All errors are
    ''' skipped, so having no window or an empty selection returns Nothing. The result type differs
    ''' by mode, so callers must know which one they asked for.
    ''' </summary>
    Public Function GetSelectedOutlookItem(Optional ByVal blnOptionSelection As Boolean = False)

        '---------------------------------------------------------------------------------------
        ' Procedure : GetSelectedOutlookItem
        ' Purpose   : Return the outlook item selected
        '---------------------------------------------------------------------------------------
        Dim ouiItem As Object = Nothing
        Dim ouiInsp As Outlook.Inspector = Nothing
        Dim oueCurrFolder As Outlook.Explorer = Nothing
        Dim strType As String = ""

        On Error Resume Next

        ' The active window's type name decides the mode. If it cannot be read, strType stays
        ' empty and the explorer branch runs.
        strType = TypeName(oua.ActiveWindow)
        Call Err.Clear()

        ' ===================================================================
        '       DETERMINE IF WE ARE LOOKING AT
        '       AN INSPECTOR OR AN EXPLORER OBJECT.
        ' ===================================================================
        If strType = "Inspector" Then
            On Error Resume Next
            ouiInsp = oua.ActiveInspector  'Outlook v. 8+
            ouiItem = ouiInsp.CurrentItem
            ' Releasing the inspector depends on the shared version, as in funcPickOutlookFolder.
            If intOutlookVersion > 14 Then
                ReleaseCOM(ouiInsp)
            End If
            ouiInsp = Nothing
            Call Err.Clear()
        Else
            oueCurrFolder = oua.ActiveExplorer
            If blnOptionSelection Then
                On Error Resume Next
                ouiItem = oueCurrFolder.Selection
                Call Err.Clear()
            Else
                On Error Resume Next
                ' Selection is 1-based; with nothing selected, Item(1) raises and ouiItem stays
                ' Nothing.
                ouiItem = oueCurrFolder.Selection.Item(1)
                Call Err.Clear()
            End If
            If intOutlookVersion > 14 Then
                ReleaseCOM(oueCurrFolder)
            End If
            oueCurrFolder = Nothing
        End If
        Call Err.Clear()

        Return ouiItem

    End Function

    ''' <summary>
    ''' Triggers a send and receive of all accounts, but only when intHackSendReceivedButton is
    ''' nonzero. Version 14 and later run the ribbon command by name. Older versions execute the
    ''' first CommandBar control found with ID 5488, or else 7095.
    ''' </summary>
    Public Sub ClickSendReceiveButtonInOutlook()
        Dim objOutExplorer As Outlook.Explorer = Nothing
        Dim objButton As Object = Nothing

        On Error GoTo ClickSendReceiveButtonInOutlook_Error

        If intHackSendReceivedButton Then

            objOutExplorer = oua.ActiveExplorer

            ' Office 2010 and higher
            If intOutlookVersion >= 14 Then
                On Error Resume Next
                ' ExecuteMso runs a ribbon command by its name; any failure is skipped.
                objOutExplorer.CommandBars.ExecuteMso("SendReceiveAll")
                Call Err.Clear()
            Else
                ' Older versions of Outlook - may or may not work
                On Error Resume Next
                ' The second control ID is tried only when the first finds nothing.
                objButton = objOutExplorer.CommandBars.FindControl(1, 5488)
                Call Err.Clear()
                If objButton Is Nothing Then
                    On Error Resume Next
                    objButton = objOutExplorer.CommandBars.FindControl(1, 7095)
                    Call Err.Clear()
                End If
                If Not objButton Is Nothing Then
                    objButton.Execute()
                End If

                objButton = Nothing
                Call Err.Clear()
            End If
            If intOutlookVersion > 14 Then
                ReleaseCOM(objOutExplorer)
            End If
            objOutExplorer = Nothing
        End If
        Exit Sub

ClickSendReceiveButtonInOutlook_Error:
        Call subGlobalErrorHandler(Err, Erl, "ClickSendReceiveButtonInOutlook", "")
    End Sub
    ''' <summary>
    ''' Resolves a display name to a recipient, takes 48 characters from offset 72 of its entry ID
    ''' string, and opens the item with that ID through GetItemFromID. An entry ID shorter than 120
    ''' characters makes Substring raise. The error is skipped, and GetItemFromID receives an empty
    ''' ID and returns Nothing.
    ''' </summary>
    Public Function getOutlookContactFromSenderName(ByVal strSenderName As String) As Outlook.ContactItem

        '---------------------------------------------------------------------------------------
        ' Procedure : getOutlookContactFromSenderName
        ' Purpose   : Bugfix - outlook doesn't save contact name changes in contacts
        '---------------------------------------------------------------------------------------
        '
        Dim oulRecipient As Outlook.Recipient = Nothing
        Dim ouiContact As Outlook.ContactItem = Nothing

        On Error GoTo getOutlookContactFromSenderName_Error

        ' Uses ounCurrNameSpace directly, so a missing connection sends control to the handler,
        ' and the function then returns Nothing.
        oulRecipient = ounCurrNameSpace.CreateRecipient(strSenderName)
        If Not oulRecipient Is Nothing Then
            oulRecipient.Resolve()

            Dim strEntryID As String = ""
            On Error Resume Next
            ' The cast to ContactItem on the next line also fails under Resume Next when the item
            ' is not a contact, which leaves ouiContact as Nothing.
            strEntryID = oulRecipient.EntryID.Substring(72, 48)

            ouiContact = GetItemFromID(strEntryID, "")
        End If

        oulRecipient = Nothing

        Return ouiContact

getOutlookContactFromSenderName_Error:
        Call subGlobalErrorHandler(Err, Erl, "getOutlookContactFromSenderName", "")

    End Function

    ''' <summary>
    ''' Reads an entry ID from the item's PropertyAccessor, as the binary property at that schema
    ''' path converted to a hex string, and looks it up as an address entry. A contact-backed entry
    ''' opens the linked Outlook contact; any other entry opens its details dialog.
    ''' </summary>
    Public Sub DisplayAddressEntryDetails(ByVal oM As Object)
        '---------------------------------------------------------------------------------------
        ' Procedure : DisplayAddressEntryDetails
        ' Purpose   : Detects outlook vs. exchange sender and displays it's details
        '---------------------------------------------------------------------------------------
        '
        Dim strSenderEntryID As String
        Dim oPA As Object
        Dim ouiContact As Outlook.ContactItem
        Dim ouiSenderAddressEntry As Outlook.AddressEntry

        On Error GoTo DisplayAddressEntryDetailsHandler

        oPA = oM.PropertyAccessor
        On Error Resume Next
        strSenderEntryID = oPA.BinaryToString(oPA.GetProperty("http://schemas.microsoft.com/mapi/proptag/0x0C190102"))
        Call Err.Clear()

        ' After the Resume Next, no later failure reaches the handler. An empty or unknown ID
        ' leaves the entry Nothing, and nothing is displayed.
        ouiSenderAddressEntry = oua.Session.GetAddressEntryFromID(strSenderEntryID)
        If ouiSenderAddressEntry.AddressEntryUserType = Outlook.OlAddressEntryUserType.olOutlookContactAddressEntry Then
            ouiContact = ouiSenderAddressEntry.GetContact
            ouiContact.Display()
        Else
            ouiSenderAddressEntry.Details()
        End If

        Exit Sub

DisplayAddressEntryDetailsHandler:
        Call subGlobalErrorHandler(Err, Erl, "DisplayAddressEntryDetails", "")
    End Sub

    ''' <summary>
    ''' Looks for an Outlook Bitness value under Office 14.0 to 17.0, first in the native registry
    ''' view and then under Wow6432Node from 17.0 down, stopping at the first nonempty value. An
    ''' empty value or 'x86' means 32-bit; any other text, such as 'x64', means 64-bit.
    ''' </summary>
    Public Function IsOutlook64Bit() As Boolean
        '---------------------------------------------------------------------------------------
        ' Procedure : Outlook.IsOutlook64Bit
        ' Purpose   : TRUE if Outlook.Application is 64-bit
        '---------------------------------------------------------------------------------------
        '
        Dim strBitness As String

        On Error GoTo IsOutlook64BitHandler

        ' Each probe passes an empty default, so a missing key or value keeps strBitness empty and
        ' the next location is tried.
        strBitness = Trim(ReadFromRegistry(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Microsoft\Office\14.0\Outlook", "Bitness", ""))
        If strBitness = "" Then
            strBitness = Trim(ReadFromRegistry(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Microsoft\Office\15.0\Outlook", "Bitness", ""))
        End If
        If strBitness = "" Then
            strBitness = Trim(ReadFromRegistry(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Microsoft\Office\16.0\Outlook", "Bitness", ""))
        End If
        If strBitness = "" Then
            strBitness = Trim(ReadFromRegistry(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Microsoft\Office\17.0\Outlook", "Bitness", ""))
        End If

        If strBitness = "" Then
            strBitness = Trim(ReadFromRegistry(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\Microsoft\Office\17.0\Outlook", "Bitness", ""))
        End If
        If strBitness = "" Then
            strBitness = Trim(ReadFromRegistry(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\Microsoft\Office\16.0\Outlook", "Bitness", ""))
        End If

        If strBitness = "" Then
            strBitness = Trim(ReadFromRegistry(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\Microsoft\Office\15.0\Outlook", "Bitness", ""))
        End If

        If strBitness = "" Then
            strBitness = Trim(ReadFromRegistry(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\Microsoft\Office\14.0\Outlook", "Bitness", ""))
        End If

        If strBitness = "" Or strBitness = "x86" Then
            Return False
        Else
            Return True
        End If

        Exit Function

IsOutlook64BitHandler:
        Call subGlobalErrorHandler(Err, Erl, "Outlook.IsOutlook64Bit", "")
    End Function

    ''' <summary>
    ''' Returns False if the name contains any of the listed punctuation characters and True
    ''' otherwise, so an empty name counts as valid. For example, 'Due Date' is valid while
    ''' 'Ticket.Status' is not. The ElseIf chain stops at the first match, but the result does not
    ''' depend on which character matched.
    ''' </summary>
    Public Function IsValidOutlookFieldName(ByVal strRawField As String) As Boolean
        Dim blnValid As Boolean = True

        On Error GoTo IsValidOutlookFieldNameHandler

        If InStr(strRawField, "[") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "]") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "#") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, ".") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "!") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "`") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "\") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "|") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "$") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "%") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "^") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "&") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "*") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "(") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, ")") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "{") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "}") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "+") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "=") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, ":") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, ";") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, ">") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "<") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, ",") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, "'") > 0 Then
            blnValid = False
        ElseIf InStr(strRawField, """") > 0 Then
            blnValid = False
        End If

        Return blnValid

        Exit Function

IsValidOutlookFieldNameHandler:
        Call subGlobalErrorHandler(Err, Erl, "OutlookCode.IsValidOutlookFieldName", "")
    End Function

    ''' <summary>
    ''' Moves a post item into the default Drafts folder and straight back into the folder it came
    ''' from. It returns the item as it is after the second move, or Nothing if any step fails. Each
    ''' Move returns the moved item, and that returned object is what the next step uses.
    ''' </summary>
    Public Function MoveToDraftAndBackToOpenFolder(ByVal objTicket As Outlook.PostItem)

        '---------------------------------------------------------------------------------------
        ' Procedure : OutlookCode.MoveToDraftAndBackToOpenFolder
        ' Purpose   : Move to draft and back to open folder to solve skipping issues
        '---------------------------------------------------------------------------------------
        '
        Dim ouiTempNote As Outlook.PostItem
        Dim oufCurFolder As Outlook.MAPIFolder = Nothing
        Dim oufDrafts As Outlook.MAPIFolder = Nothing
        Dim varReturn As Object = Nothing

        On Error GoTo MoveToDraftAndBackToOpenFolderHandler

        On Error Resume Next
        ' A failed Drafts lookup is skipped; without a Drafts folder nothing is moved and Nothing
        ' is returned.
        oufDrafts = ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderDrafts)
        Call Err.Clear()

        On Error GoTo MoveToDraftAndBackToOpenFolderHandler
        If Not oufDrafts Is Nothing Then
            ' The parent is read before the first move, because afterwards the item's parent would
            ' be Drafts.
            oufCurFolder = objTicket.Parent
            If Not oufCurFolder Is Nothing Then
                On Error Resume Next
                ouiTempNote = objTicket.Move(oufDrafts)
                Call Err.Clear()
                On Error GoTo MoveToDraftAndBackToOpenFolderHandler
                If Not ouiTempNote Is Nothing Then
                    On Error Resume Next
                    varReturn = ouiTempNote.Move(oufCurFolder)
                    Call Err.Clear()
                End If
            End If
        End If

        oufDrafts = Nothing
        ouiTempNote = Nothing
        oufCurFolder = Nothing

        Return varReturn

        Exit Function

MoveToDraftAndBackToOpenFolderHandler:
        Call subGlobalErrorHandler(Err, Erl, "OutlookCode.MoveToDraftAndBackToOpenFolder", "")

    End Function
    ''' <summary>
    ''' Puts the active inspector's item into edit mode. Version 14 and later run the EditMessage
    ''' ribbon command. Older versions execute CommandBar control 3273, but only when it is both
    ''' visible and enabled. Errors are skipped throughout, so with no open inspector nothing
    ''' happens.
    ''' </summary>
    Public Sub EditPostItem()
        ' Resolves combining PostItem issues
        Dim objButton As Object = Nothing
        Dim ouiCurrWindow As Outlook.Inspector = Nothing
        Dim ouiCurrCmd As Object = Nothing

        On Error Resume Next
        ouiCurrWindow = oua.ActiveInspector()
        ouiCurrCmd = ouiCurrWindow.CommandBars

        If intOutlookVersion >= 14 Then
            ouiCurrCmd.ExecuteMso("EditMessage")
        Else
            objButton = ouiCurrCmd.FindControl(, 3273)
            If Not objButton Is Nothing Then
                If objButton.Visible = True Then
                    If objButton.Enabled = True Then
                        objButton.Execute()
                    End If
                End If
            End If
        End If

        ReleaseCOM(objButton)
        objButton = Nothing
        ReleaseCOM(ouiCurrCmd)
        ouiCurrCmd = Nothing
        If intOutlookVersion > 14 Then ReleaseCOM(ouiCurrWindow)
        ouiCurrWindow = Nothing
        Call Err.Clear()

        Exit Sub

    End Sub

    ''' <summary>
    ''' Strips underscores, spaces, commas, ampersands, square brackets and number signs, so 'Due
    ''' Date_1 [x]' becomes 'DueDate1x'. All other characters pass through unchanged.
    ''' </summary>
    Public Function GetValidOutlookFieldName(ByVal strName As String) As String

        '---------------------------------------------------------------------------------------
        ' Procedure : OutlookCode.GetValidOutlookFieldName
        ' Purpose   : Returns a valid Outlook field name.
        '---------------------------------------------------------------------------------------
        '
        Dim strTmp As String

        strTmp = Replace(strName, "_", "")
        strTmp = Replace(strTmp, " ", "")
        strTmp = Replace(strTmp, ",", "")
        strTmp = Replace(strTmp, "&", "")
        strTmp = Replace(strTmp, "[", "")
        strTmp = Replace(strTmp, "]", "")
        strTmp = Replace(strTmp, "#", "")

        Return strTmp

    End Function

    ''' <summary>
    ''' Prefixes 'Ticket.' to the cleaned name, so 'Due Date' becomes 'Ticket.DueDate'.
    ''' </summary>
    Public Function GetTITCustomFieldName(ByVal strField As String) As String

        '---------------------------------------------------------------------------------------
        ' Procedure : OutlookCode.GetTITCustomFieldName
        ' Purpose   : Returns the TITCustom field name.
        '---------------------------------------------------------------------------------------
        '
        Dim strField_Name As String = ""

        On Error GoTo GetTITCustomFieldNameHandler

        strField_Name = "Ticket." & GetValidOutlookFieldName(strField)

        Return strField_Name

        Exit Function

GetTITCustomFieldNameHandler:
        Call subGlobalErrorHandler(Err, Erl, "OutlookCode.GetTITCustomFieldName", "")

    End Function

    ''' <summary>
    ''' Maps a folder's DefaultItemType to the program's folder mode, with mail and post folders
    ''' sharing MailFolder. Other item types, such as notes, match no case and return the enum's
    ''' zero value.
    ''' </summary>
    Public Function GetOutlookFolderType(ByVal oufFolder As Outlook.MAPIFolder) As mVariables.enDefaultFolderMode

        '---------------------------------------------------------------------------------------
        ' Procedure : OutlookCode.GetOutlookFolderType
        ' Purpose   : Returns the default folder mode matching an Outlook folder.
        '---------------------------------------------------------------------------------------
        '
        On Error GoTo GetOutlookFolderTypeHandler

        Select Case oufFolder.DefaultItemType
            Case Outlook.OlItemType.olMailItem, Outlook.OlItemType.olPostItem
                Return mVariables.enDefaultFolderMode.MailFolder
            Case Outlook.OlItemType.olAppointmentItem
                Return mVariables.enDefaultFolderMode.AppointmentFolder
            Case Outlook.OlItemType.olTaskItem
                Return mVariables.enDefaultFolderMode.TaskFolder
            Case Outlook.OlItemType.olJournalItem
                Return mVariables.enDefaultFolderMode.JournalFolder
            Case Outlook.OlItemType.olContactItem
                Return mVariables.enDefaultFolderMode.ContactFolder
        End Select

        Exit Function

GetOutlookFolderTypeHandler:
        Call subGlobalErrorHandler(Err, Erl, "Outlook.GetOutlookFolderType", "")

    End Function

    ''' <summary>
    ''' Returns the default Inbox, Calendar, Tasks, Journal or Contacts folder according to the
    ''' shared DefaultFolderMode; any other mode returns Nothing. It uses ounCurrNameSpace directly,
    ''' so the connection must already be set up.
    ''' </summary>
    Public Function GetDefaultOutlookFolder() As Outlook.MAPIFolder

        '---------------------------------------------------------------------------------------
        ' Procedure : fCommonMappings.GetDefaultOutlookFolder
        ' Purpose   : Returns an outlook folder based on default folder mode
        '---------------------------------------------------------------------------------------
        '
        Dim ouiCurrFolder As Outlook.MAPIFolder = Nothing

        On Error GoTo GetDefaultOutlookFolderHandler

        Select Case DefaultFolderMode
            Case mVariables.enDefaultFolderMode.MailFolder
                ouiCurrFolder = ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
            Case mVariables.enDefaultFolderMode.AppointmentFolder
                ouiCurrFolder = ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderCalendar)
            Case mVariables.enDefaultFolderMode.TaskFolder
                ouiCurrFolder = ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderTasks)
            Case mVariables.enDefaultFolderMode.JournalFolder
                ouiCurrFolder = ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderJournal)
            Case mVariables.enDefaultFolderMode.ContactFolder
                ouiCurrFolder = ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
        End Select

        Return ouiCurrFolder

        Exit Function

GetDefaultOutlookFolderHandler:
        Call subGlobalErrorHandler(Err, Erl, "fCommonMappings.GetDefaultOutlookFolder", "")

    End Function

    ''' <summary>
    ''' Makes sure Outlook is connected and has at least one explorer window. It calls subGetOutlook
    ''' when oua is missing, fills the namespace if needed, and opens an explorer on the requested
    ''' default folder if none exists. It exits quietly when either connection step fails.
    ''' </summary>
    Public Sub subGetRootCurrent(Optional ByVal intDefaultfolder As Outlook.OlDefaultFolders = Outlook.OlDefaultFolders.olFolderInbox)

        '---------------------------------------------------------------------------------------
        ' Procedure : InitOutlooks.InitializeOutlookConnection
        '---------------------------------------------------------------------------------------
        '
        Dim ouiExplorer As Outlook.Explorer = Nothing
        Dim oufDefault As Outlook.MAPIFolder = Nothing

        On Error Resume Next
        ' subGetOutlook is called with the Inbox here; intDefaultfolder is used only for the
        ' explorer opened below.
        If oua Is Nothing Then subGetOutlook(Outlook.OlDefaultFolders.olFolderInbox)
        If ounCurrNameSpace Is Nothing Then
            On Error Resume Next
            ounCurrNameSpace = oua.GetNamespace("MAPI")
        End If
        If oua Is Nothing Then Exit Sub
        If ounCurrNameSpace Is Nothing Then Exit Sub

        ' Runs only when Outlook has no explorer at all; the new explorer is displayed on
        ' intDefaultfolder.
        If oua.Explorers.Count = 0 Then
            oufDefault = GetDefaultFolder(intDefaultfolder)
            ouiExplorer = oua.Explorers.Add(oufDefault, Outlook.OlFolderDisplayMode.olFolderDisplayNormal)
            ouiExplorer.Display()
        End If

        oufDefault = Nothing
        ouiExplorer = Nothing
        Call Err.Clear()

        Exit Sub

GlobalErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "InitializeOutlookConnection", "")

    End Sub

    ''' <summary>
    ''' Connects the shared oua to Outlook. It first attaches to a running instance, then creates a
    ''' new one, then tries version-specific ProgIDs from 17 down to 9 and finally the plain ProgID.
    ''' If all attempts fail, a message is shown and subEnd is called. With oua set, it refreshes
    ''' the namespace and, when no explorer is active, adds one on the default folder if none exist
    ''' and activates the first.
    ''' </summary>
    Public Sub subGetOutlook(Optional olDefaultFolder As Outlook.OlDefaultFolders = Outlook.OlDefaultFolders.olFolderInbox)
        '---------------------------------------------------------------------------------------
        ' PROCEDURE : subGetOutlook
        ' Purpose   : Returns Address of Current Outlook Application
        '---------------------------------------------------------------------------------------
        '
        On Error Resume Next
        If oua Is Nothing Then
            ' GetObject with the path omitted attaches to an already running instance; on failure
            ' the error is skipped and oua stays Nothing.
            oua = GetObject(, "Outlook.Application")
            If oua Is Nothing Then
                oua = New Outlook.Application
                If oua Is Nothing Then
                    oua = CreateObject("Outlook.Application.17")
                    If oua Is Nothing Then
                        oua = CreateObject("Outlook.Application.16")
                        If oua Is Nothing Then
                            oua = CreateObject("Outlook.Application.15")
                            If oua Is Nothing Then
                                oua = CreateObject("Outlook.Application.14")
                                If oua Is Nothing Then
                                    oua = CreateObject("Outlook.Application.12")
                                    If oua Is Nothing Then
                                        oua = CreateObject("Outlook.Application.11")
                                        If oua Is Nothing Then
                                            oua = CreateObject("Outlook.Application.10")
                                            If oua Is Nothing Then
                                                oua = CreateObject("Outlook.Application.9")
                                                If oua Is Nothing Then
                                                    oua = CreateObject("Outlook.Application")
                                                    If oua Is Nothing Then
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            If oua Is Nothing Then
                MsgBox("S")
                subEnd()
            End If
        End If
        ' Runs on every call, even when oua was already connected, so ounCurrNameSpace is replaced
        ' each time.
        If Not oua Is Nothing Then ounCurrNameSpace = oua.GetNamespace("MAPI")

        If oua.ActiveExplorer Is Nothing Then
            ' Explorers is 1-based, so Item(1) is the first explorer, either the one just added or
            ' one that already existed.
            If oua.Explorers.Count = 0 Then oua.Explorers.Add(GetDefaultFolder(olDefaultFolder), Outlook.OlFolderDisplayMode.olFolderDisplayNormal)
            oua.Explorers.Item(1).Activate()
        End If
        Call Err.Clear()

    End Sub

End Module
