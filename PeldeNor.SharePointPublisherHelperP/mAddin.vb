Public Module mAddin

    Public Const CONST_FOLDER_MODE_TAG As String = "*FOLDER*"
    Public Const CONST_COMMON_LIST_MODE_TAG As String = "*COMMON*"
    ''' <summary>
    ''' Both lookups read their list collections from here, so it must be loaded before either is
    ''' called.
    ''' </summary>
    Public objTeamSettings As cGlobalSettings
    ''' <summary>
    ''' Common lists are shown as this prefix plus "Name (SiteURL)", for example "Common List - Docs
    ''' (S)" for list Docs at site S. GetKeyFromCommonLists rebuilds that exact text to match the
    ''' selection, so changing the prefix stops stored selections from matching.
    ''' </summary>
    Public Const CONST_COMMON_LIST As String = "Common List - "

    ''' <summary>
    ''' Get the Key value of a select list/library.
    ''' </summary>
    Public Function GetKeyForSelectedList(strFolderPath As String, strSelectedSite As String) As String
10:     Dim strKey As String = ""
20:     Dim strConfiguredSite As String = ""
30:     Dim objConfiguredList As cConfiguredList = Nothing
40:     Dim objMAPIFolder As Microsoft.Office.Interop.Outlook.MAPIFolder = Nothing

50:     On Error Resume Next

60:     objMAPIFolder = funcFolderFromPath(strFolderPath, False)

70:     Err.Clear()

80:     On Error GoTo L1

90:     If Not objMAPIFolder Is Nothing Then
100:        If strSelectedSite <> "" Then
110:            For Each objConfiguredList In objTeamSettings.objConfiguredLists.DicList.Values
120:                If objConfiguredList Is Nothing Then Exit For
130:                strConfiguredSite = objConfiguredList.ListName & " (" & objConfiguredList.ListSiteURL & ")"
140:                If strConfiguredSite = strSelectedSite Then
150:                    strKey = GetKeyNameFolder(objMAPIFolder.EntryID, objConfiguredList.ListSiteURL, objConfiguredList.ListName)
160:                    Exit For
170:                End If
180:            Next
190:            If strKey = "" Then
200:                strKey = GetKeyFromCommonLists(objMAPIFolder, strSelectedSite)
210:            End If
220:            GetKeyForSelectedList = strKey
230:        End If
240:    End If

250:    objConfiguredList = Nothing

260:    Exit Function
' Configured lists are searched before common lists, and the first match wins. Errors from the
' folder lookup are cleared, so a folder that cannot be found gives an empty result. Other errors
' come here with the line label from Erl, and the function returns whatever was assigned to it so
' far.
L1:
270:    subGlobalErrorHandler(Err, Erl, "Main.GetKeyForSelectedList", "")

    End Function

    ''' <summary>
    ''' Get the Key value of a list/library from the Common Lists selection.
    ''' </summary>
    Public Function GetKeyFromCommonLists(objFolder As Microsoft.Office.Interop.Outlook.MAPIFolder, strSelectedSite As String) As String
10:     On Error GoTo L0

20:     Dim objConfiguredLists As cConfiguredLists = Nothing
30:     Dim objConfiguredList As cConfiguredList = Nothing
40:     Dim strKey As String = ""
50:     Dim strCommonListName As String = ""

60:     If objFolder.DefaultItemType = Microsoft.Office.Interop.Outlook.OlItemType.olMailItem Or objFolder.DefaultItemType = Microsoft.Office.Interop.Outlook.OlItemType.olPostItem Then
70:         objConfiguredLists = objTeamSettings.objConfiguredListsMail
80:     ElseIf objFolder.DefaultItemType = Microsoft.Office.Interop.Outlook.OlItemType.olAppointmentItem Then
90:         objConfiguredLists = objTeamSettings.objConfiguredListsAppointment
100:    ElseIf objFolder.DefaultItemType = Microsoft.Office.Interop.Outlook.OlItemType.olTaskItem Then
110:        objConfiguredLists = objTeamSettings.objConfiguredListsTask
120:    ElseIf objFolder.DefaultItemType = Microsoft.Office.Interop.Outlook.OlItemType.olJournalItem Then
130:        objConfiguredLists = objTeamSettings.objConfiguredListsJournal
140:    ElseIf objFolder.DefaultItemType = Microsoft.Office.Interop.Outlook.OlItemType.olContactItem Then
150:        objConfiguredLists = objTeamSettings.objConfiguredListsContact
160:    End If

170:    If Not objConfiguredLists Is Nothing Then
180:        For Each objConfiguredList In objConfiguredLists.DicList.Values
190:            strCommonListName = CONST_COMMON_LIST & objConfiguredList.ListName & " (" & objConfiguredList.ListSiteURL & ")"
200:            If strCommonListName = strSelectedSite Then
210:                strKey = GetKeyName(objConfiguredList.ListSiteURL, objConfiguredList.ListName)
220:                Exit For
230:            End If
240:        Next
250:    End If

260:    GetKeyFromCommonLists = strKey

270:    Exit Function
' A folder whose default item type is not one of the five handled types leaves no list set, and
' the key returned is empty.
L0:
280:    subGlobalErrorHandler(Err, Erl, "Main.GetKeyFromCommonLists", "")

    End Function

    ''' <summary>
    ''' Key of a common list, "&lt;site&gt;/&lt;list&gt;", the form in which the processor names the list of
    ''' a published folder's items. Callers compare keys case-insensitively.
    ''' </summary>
    Public Function GetKeyName(ByVal strSiteURL As String, ByVal strListName As String) As String
        GetKeyName = GetKeyPart(strSiteURL) & "/" & GetKeyPart(strListName)
    End Function

    ''' <summary>
    ''' Key of a list tied to one folder: the folder's EntryID before the common list's key.
    ''' </summary>
    Public Function GetKeyNameFolder(ByVal strFolderEntryID As String, ByVal strSiteURL As String, ByVal strListName As String) As String
        GetKeyNameFolder = GetKeyPart(strFolderEntryID) & "/" & GetKeyName(strSiteURL, strListName)
    End Function

    ''' <summary>
    ''' Keys travel in the processor's parameters, where "|" separates the fields, "*" stands for a
    ''' space and line breaks separate entry IDs, so none of these may stay in a key.
    ''' </summary>
    Private Function GetKeyPart(ByVal strPart As String) As String
        GetKeyPart = Trim(strPart)
        For Each strChar As String In New String() {"|", "*", vbCr, vbLf}
            GetKeyPart = Replace(GetKeyPart, strChar, "")
        Next
    End Function

End Module
