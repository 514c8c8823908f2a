''' <summary>
''' The user's settings and configured lists. They are kept in HKCU\Software\PeldeNor\DPOS, where
''' the add-in and the processor each read what the other wrote.
''' </summary>
Public Class cGlobalSettings

    ''' <summary>
    ''' Lists tied to one folder each, stored as ConfiguredLists.
    ''' </summary>
    Public objConfiguredLists As New cConfiguredLists
    ''' <summary>
    ''' Common lists per Outlook item type, stored as ConfiguredLists plus the type's name.
    ''' </summary>
    Public objConfiguredListsMail As New cConfiguredLists
    Public objConfiguredListsAppointment As New cConfiguredLists
    Public objConfiguredListsTask As New cConfiguredLists
    Public objConfiguredListsJournal As New cConfiguredLists
    Public objConfiguredListsContact As New cConfiguredLists
    ''' <summary>
    ''' Stored as MonitoredFolders.
    ''' </summary>
    Public objMonitoredFolderSettingsList As New cMonitoredFolderDataList

    ' Every Integer and String field below is one setting, stored under its own name. The flags
    ' are 0 when off.
    Public intHideProgressBar As Integer
    Public OpenPublishedItemInWebBrowser As Integer
    ''' <summary>
    ''' 0 leaves a published item where it is; 1 copies and 2 moves it to a "Published Items"
    ''' subfolder; 3 copies and 4 moves it to the folder set below for its item type.
    ''' </summary>
    Public intMoveCopyProcessedItemsTo As Integer
    Public strMoveProcessedItemsToFolderMail As String = ""
    Public strMoveProcessedItemsToFolderAppointment As String = ""
    Public strMoveProcessedItemsToFolderTask As String = ""
    Public strMoveProcessedItemsToFolderJournal As String = ""
    Public strMoveProcessedItemsToFolderContact As String = ""
    Public intRetainAttachmentsInSharePoint As Integer
    Public intRetainImagesInSharePoint As Integer
    Public intUploadOutlookItemAsMSG As Integer
    ''' <summary>
    ''' Format of the time that begins the name of an item uploaded as .msg.
    ''' </summary>
    Public strDateTimeFormat As String = "yyyy-MM-dd HHmm"
    Public intAllowUpdateToExistingSharePointItem As Integer
    Public intAutoUpdate As Integer
    Public intDeleteOutlookItem As Integer
    Public intDeleteSharePointItemWhenOutlookItemIsDeleted As Integer
    Public intDisplayEmailBeforeSending As Integer
    Public intDontAllowMultipleItems As Integer
    Public intDontAllowRepublish As Integer
    Public intEmbedIDToSubject As Integer
    Public intEmbedSharePointURLToOutlook As Integer
    Public intMarkComplete As Integer
    Public intPromptFolderPublish As Integer
    Public intRemoveAttachmentsFromOutlook As Integer
    ''' <summary>
    ''' Whom to e-mail when a new item of each type is published; the addresses are separated by
    ''' ";".
    ''' </summary>
    Public intNotifyTheseUsersOnNewMailPublished As Integer
    Public strNotifyTheseUsersOnNewMailPublished As String = ""
    Public intNotifyTheseUsersOnNewAppointmentPublished As Integer
    Public strNotifyTheseUsersOnNewAppointmentPublished As String = ""
    Public intNotifyTheseUsersOnNewTaskPublished As Integer
    Public strNotifyTheseUsersOnNewTaskPublished As String = ""
    Public intNotifyTheseUsersOnNewJournalPublished As Integer
    Public strNotifyTheseUsersOnNewJournalPublished As String = ""
    Public intNotifyTheseUsersOnNewContactPublished As Integer
    Public strNotifyTheseUsersOnNewContactPublished As String = ""
    ''' <summary>
    ''' The language's English name, which InitializeLanguagePhrases reads; "" follows Windows.
    ''' </summary>
    Public AppliedLanguage As String = ""

    ''' <summary>
    ''' The add-in passes True for its first read while it starts; every read loads the same
    ''' values. A setting never saved, or saved empty, gets its default from the field above.
    ''' </summary>
    Public Sub ReadSettings(ByVal blnAddinStarting As Boolean)
10:     On Error GoTo L0
        Dim objDefaults As New cGlobalSettings

20:     For Each objField As Reflection.FieldInfo In SettingFields()
30:         objField.SetValue(Me, Convert.ChangeType(ReadSettingFromRegistry("", objField.Name, objField.GetValue(objDefaults)), objField.FieldType))
40:     Next

50:     objConfiguredLists = ReadConfiguredLists("ConfiguredLists")
        ' The folder list dialog shows only the lists of the folder it was opened for.
60:     objConfiguredLists.blnFolderOnlyMode = True
70:     objConfiguredListsMail = ReadConfiguredLists("ConfiguredListsMail")
80:     objConfiguredListsAppointment = ReadConfiguredLists("ConfiguredListsAppointment")
90:     objConfiguredListsTask = ReadConfiguredLists("ConfiguredListsTask")
100:    objConfiguredListsJournal = ReadConfiguredLists("ConfiguredListsJournal")
110:    objConfiguredListsContact = ReadConfiguredLists("ConfiguredListsContact")

120:    objMonitoredFolderSettingsList = New cMonitoredFolderDataList
130:    objMonitoredFolderSettingsList.FromString(ReadSettingFromRegistry("", "MonitoredFolders"))
140:    For Each objFolderData As cMonitoredFolderData In objMonitoredFolderSettingsList.dicList.Values
150:        objFolderData.objConfiguredList = GetConfiguredListFromCaption(objFolderData.SharePointList)
160:    Next

170:    Exit Sub
L0:
180:    subGlobalErrorHandler(Err, Erl, "cGlobalSettings.ReadSettings", "")
    End Sub

    ''' <summary>
    ''' Stores the settings and the monitored folders. The configured lists are stored on their own
    ''' by SaveConfiguredList when they change, so lists saved meanwhile by the other program are
    ''' not overwritten here.
    ''' </summary>
    Public Sub WriteSettings()
10:     On Error GoTo L0

20:     For Each objField As Reflection.FieldInfo In SettingFields()
30:         WriteSettingToRegistry("", objField.Name, objField.GetValue(Me))
40:     Next
50:     WriteSettingToRegistry("", "MonitoredFolders", objMonitoredFolderSettingsList.ToStringText)

60:     Exit Sub
L0:
70:     subGlobalErrorHandler(Err, Erl, "cGlobalSettings.WriteSettings", "")
    End Sub

    ''' <summary>
    ''' strValue is a cConfiguredLists' ToStringValues, strName the name ReadSettings reads it by.
    ''' </summary>
    Public Sub SaveConfiguredList(ByVal strName As String, ByVal strValue As String)
        WriteSettingToRegistry("", strName, strValue)
    End Sub

    ''' <summary>
    ''' True when the folder's list was there and the lists without it are stored.
    ''' </summary>
    Public Function RemoveFolderConfiguredListFromSharePoint(ByVal strKey As String) As Boolean
10:     On Error GoTo L0

20:     If objConfiguredLists.DicList.Remove(strKey) Then
30:         SaveConfiguredList("ConfiguredLists", objConfiguredLists.ToStringValues)
40:         RemoveFolderConfiguredListFromSharePoint = True
50:     End If

60:     Exit Function
L0:
70:     subGlobalErrorHandler(Err, Erl, "cGlobalSettings.RemoveFolderConfiguredListFromSharePoint", "")
    End Function

    ''' <summary>
    ''' The folder list with this key, or Nothing.
    ''' </summary>
    Public Function GetConfigureListFromKey(ByVal strKey As String) As cConfiguredList
        Return FindConfiguredList(objConfiguredLists, strKey)
    End Function

    ''' <summary>
    ''' The common list with this key for an Outlook item type (OlItemType; posts share the mail
    ''' lists), or Nothing.
    ''' </summary>
    Public Function GetCommonConfigureListFromKeyAndItemType(ByVal intItemType As Integer, ByVal strKey As String) As cConfiguredList
        Dim enMode As enDefaultFolderMode = enDefaultFolderMode.None
        Select Case intItemType
            Case Microsoft.Office.Interop.Outlook.OlItemType.olMailItem, Microsoft.Office.Interop.Outlook.OlItemType.olPostItem
                enMode = enDefaultFolderMode.MailFolder
            Case Microsoft.Office.Interop.Outlook.OlItemType.olAppointmentItem
                enMode = enDefaultFolderMode.AppointmentFolder
            Case Microsoft.Office.Interop.Outlook.OlItemType.olTaskItem
                enMode = enDefaultFolderMode.TaskFolder
            Case Microsoft.Office.Interop.Outlook.OlItemType.olJournalItem
                enMode = enDefaultFolderMode.JournalFolder
            Case Microsoft.Office.Interop.Outlook.OlItemType.olContactItem
                enMode = enDefaultFolderMode.ContactFolder
        End Select
        Return FindConfiguredList(GetCommonConfiguredLists(enMode), strKey)
    End Function

    ''' <summary>
    ''' The common list with this key for the type of the folder at strFolderPath, or Nothing.
    ''' </summary>
    Public Function GetCommonConfigureListFromKey2_RDO(ByVal strFolderPath As String, ByVal strKey As String) As cConfiguredList
10:     On Error GoTo L0
        Dim objFolder As Object = funcFolderFromPathRDO(strFolderPath, False)

20:     If Not objFolder Is Nothing Then
30:         GetCommonConfigureListFromKey2_RDO = FindConfiguredList(GetCommonConfiguredLists(GetOutlookFolderTypeRDO(objFolder)), strKey)
40:     End If

50:     Exit Function
L0:
60:     subGlobalErrorHandler(Err, Erl, "cGlobalSettings.GetCommonConfigureListFromKey2_RDO", "")
    End Function

    ''' <summary>
    ''' The folder lists tied to this folder, under their own keys.
    ''' </summary>
    Public Function GetConfiguredListsForFolder(ByVal oufFolder As Microsoft.Office.Interop.Outlook.MAPIFolder) As cConfiguredLists
10:     On Error GoTo L0
20:     GetConfiguredListsForFolder = New cConfiguredLists

30:     For Each objEntry As KeyValuePair(Of String, cConfiguredList) In objConfiguredLists.DicList
40:         If Trim(objEntry.Value.EntryID) = Trim(oufFolder.EntryID) Then
50:             GetConfiguredListsForFolder.DicList.Add(objEntry.Key, objEntry.Value)
60:         End If
70:     Next

80:     Exit Function
L0:
90:     subGlobalErrorHandler(Err, Erl, "cGlobalSettings.GetConfiguredListsForFolder", "")
    End Function

    Private Function SettingFields() As IEnumerable(Of Reflection.FieldInfo)
        Return GetType(cGlobalSettings).GetFields().Where(Function(objField) objField.FieldType Is GetType(Integer) OrElse objField.FieldType Is GetType(String))
    End Function

    Private Function ReadConfiguredLists(ByVal strName As String) As cConfiguredLists
        Dim strText As String = ReadSettingFromRegistry("", strName)
        ReadConfiguredLists = New cConfiguredLists
        If strText <> "" Then ReadConfiguredLists.FromString(strText)
    End Function

    Private Function GetCommonConfiguredLists(ByVal enMode As enDefaultFolderMode) As cConfiguredLists
        Select Case enMode
            Case enDefaultFolderMode.MailFolder
                Return objConfiguredListsMail
            Case enDefaultFolderMode.AppointmentFolder
                Return objConfiguredListsAppointment
            Case enDefaultFolderMode.TaskFolder
                Return objConfiguredListsTask
            Case enDefaultFolderMode.JournalFolder
                Return objConfiguredListsJournal
            Case enDefaultFolderMode.ContactFolder
                Return objConfiguredListsContact
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Keys are compared without regard to case, as the add-in compares them.
    ''' </summary>
    Private Function FindConfiguredList(ByVal objLists As cConfiguredLists, ByVal strKey As String) As cConfiguredList
        If Not objLists Is Nothing Then
            For Each objEntry As KeyValuePair(Of String, cConfiguredList) In objLists.DicList
                If LCase(objEntry.Key) = LCase(strKey) Then Return objEntry.Value
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The list a monitored folder's caption names: a common list for a caption beginning with
    ''' CONST_COMMON_LIST, otherwise a folder list.
    ''' </summary>
    Private Function GetConfiguredListFromCaption(ByVal strCaption As String) As cConfiguredList
        For Each objLists As cConfiguredLists In New cConfiguredLists() {objConfiguredLists, objConfiguredListsMail, objConfiguredListsAppointment, objConfiguredListsTask, objConfiguredListsJournal, objConfiguredListsContact}
            For Each objList As cConfiguredList In objLists.DicList.Values
                If If(objLists Is objConfiguredLists, "", CONST_COMMON_LIST) & objList.ListName & " (" & objList.ListSiteURL & ")" = strCaption Then Return objList
            Next
        Next
        Return Nothing
    End Function

End Class
