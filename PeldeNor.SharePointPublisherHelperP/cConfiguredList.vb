''' <summary>
''' Holds configured list entries and round-trips them through a single string in which entries are
''' joined by "#SEP#" and each entry's nine fields are joined by "|". The last field holds the
''' mapping text parsed by cMappings. FromString fills DicList, keying each entry with GetKeyName or
''' GetKeyNameFolder. ToStringValues writes the entries back in the same field order, and ToListView
''' shows them, optionally only those for RootFolderEntryID.
''' </summary>
Public Class cConfiguredList

    ''' <summary>
    ''' A non-empty value marks the entry as folder-specific when parsed, and it becomes part of the
    ''' dictionary key.
    ''' </summary>
    Public EntryID As String
    Public strFolderPath As String
    Public strMessageClass As String
    Public strFormType As String
    Public strMailPostType As String
    Public ListSiteURL As String
    Public ListName As String
    Public ListGUID As String
    ''' <summary>
    ''' Raw mapping text; ToStringValues rebuilds it from Mappings, so edits to Mappings are what
    ''' get saved.
    ''' </summary>
    Public strFields As String
    Public Mappings As cMappings
    Public blnFolderSpecific As Boolean

End Class

Public Class cConfiguredLists

    ''' <summary>
    ''' Keyed by site URL and list name, plus EntryID for folder-specific entries.
    ''' </summary>
    Public DicList As New Dictionary(Of String, cConfiguredList)
    ''' <summary>
    ''' When True, only entries whose trimmed EntryID equals the trimmed RootFolderEntryID are
    ''' shown.
    ''' </summary>
    Public blnFolderOnlyMode As Boolean = False

    Public Sub ToListView(ByRef lv As ListView)
        On Error GoTo eh

        ' reload listview
        Dim strKey As String
        Dim lstNew As cConfiguredList
        Dim lvitemNew As ListViewItem
        Dim blnADD As Boolean = True

        ' The view is cleared before the empty check, so an empty dictionary leaves an empty view.
        lv.Items.Clear()
        If DicList.Count = 0 Then
            Exit Sub
        End If

        For Each strKey In DicList.Keys

            lstNew = DicList(strKey)
            blnADD = True

            If blnFolderOnlyMode Then
                If Trim(lstNew.EntryID) <> Trim(RootFolderEntryID) Then
                    blnADD = False
                End If
            End If

            If blnADD Then
                ' The item key is the dictionary key, and the item shows the list name, site URL
                ' and message class under the "list" image.
                lvitemNew = lv.Items.Add(strKey, lstNew.ListName, "list")
                lvitemNew.SubItems.Add(lstNew.ListSiteURL)
                lvitemNew.SubItems.Add(lstNew.strMessageClass)

                If lstNew.blnFolderSpecific = False Then
                    ' The Tag is rebuilt with the same key function that FromString chose for this
                    ' entry.
                    lvitemNew.Tag = GetKeyName(lstNew.ListSiteURL, lstNew.ListName)
                Else
                    lvitemNew.Tag = GetKeyNameFolder(lstNew.EntryID, lstNew.ListSiteURL, lstNew.ListName)
                End If

            End If

        Next strKey

        Exit Sub
eh:
        subGlobalErrorHandler(Err, Erl, "ConfiguredLists.ToListView", "")

    End Sub

    Public Sub FromString(ByVal StringToParse As String)
        ' Purpose: Parse a string presentation of the lists

        On Error GoTo eh
        Dim data
        Dim value
        Dim fields
        Dim lstThis As cConfiguredList
        Dim strKey As String

        ' Read data string
        If StringToParse = "" Then Exit Sub
        ' For example, "a|b|c|d|e|f|g|h|i#SEP#j|k|l|m|n|o|p|q|r" yields two entries; an entry with
        ' fewer than nine fields raises on the missing index and jumps to the handler, keeping the
        ' entries already added.
        data = Split(StringToParse, "#SEP#")

        ' For each list entry
        For Each value In data

            ' Split into fields
            fields = Split(value, "|")

            ' Create new list object
            lstThis = New cConfiguredList

            With lstThis
                .blnFolderSpecific = False

                ' Set default
                .EntryID = CStr(fields(0))
                .strFolderPath = CStr(fields(1))
                .strMessageClass = CStr(fields(2))
                .strMailPostType = CStr(fields(3))
                .strFormType = CStr(fields(4))
                .ListSiteURL = CStr(fields(5))
                .ListName = CStr(fields(6))
                .ListGUID = CStr(fields(7))
                .strFields = CStr(fields(8))

                ' Blank type fields default to "0", so an entry saved as "x|y|z|||..." reads back
                ' with both types set to "0".
                If .strMailPostType = "" Then
                    .strMailPostType = "0"
                End If

                If .strFormType = "" Then
                    .strFormType = "0"
                End If

                If .EntryID <> "" Then
                    .blnFolderSpecific = True
                End If

            End With

            If lstThis.blnFolderSpecific Then
                strKey = GetKeyNameFolder(lstThis.EntryID, lstThis.ListSiteURL, lstThis.ListName)
            Else
                strKey = GetKeyName(lstThis.ListSiteURL, lstThis.ListName)
            End If

            lstThis.Mappings = New cMappings
            lstThis.Mappings.FromString(lstThis.strFields)

            ' add to dic
            If DicList.ContainsKey(strKey) = False Then
                DicList.Add(strKey, lstThis)
            End If

        Next value

        lstThis = Nothing

        Exit Sub
eh:
        subGlobalErrorHandler(Err, Erl, "ConfiguredLists.SetString", "")

    End Sub


    Public Function ToStringValues() As String

        Dim lstnew As cConfiguredList
        Dim strReturn As String = ""
        Dim strLists As String = ""

        On Error GoTo eh

        If DicList.Count > 0 Then
            For Each lstnew In DicList.Values

                If lstnew IsNot Nothing Then
                    With lstnew
                        ' The mappings are serialized before the fields are joined, so the ninth
                        ' field reflects their current state.
                        .strFields = .Mappings.ToStringText()

                        ' The field order matches the indices read in FromString, including
                        ' strMailPostType before strFormType.
                        strReturn = .EntryID & "|"
                        strReturn = strReturn & .strFolderPath & "|"
                        strReturn = strReturn & .strMessageClass & "|"
                        strReturn = strReturn & .strMailPostType & "|"
                        strReturn = strReturn & .strFormType & "|"
                        strReturn = strReturn & .ListSiteURL & "|"
                        strReturn = strReturn & .ListName & "|"
                        strReturn = strReturn & .ListGUID & "|"
                        strReturn = strReturn & .strFields

                        ' The separator goes only between entries, so one entry yields no "#SEP#"
                        ' and an empty dictionary yields "".
                        If strLists <> "" Then
                            strLists = strLists & "#SEP#" & strReturn
                        Else
                            strLists = strReturn
                        End If
                    End With
                End If
            Next
        End If

        ToStringValues = strLists

        lstnew = Nothing

        Exit Function
' The return value is assigned only after the loop, so an error here leaves the function returning
' Nothing.
eh:
        subGlobalErrorHandler(Err, Erl, "ConfiguredLists.ToString", "")

    End Function
End Class
