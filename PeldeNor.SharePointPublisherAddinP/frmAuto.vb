Imports Microsoft.Office.Interop
Imports PeldeNor.SharePointPublisherHelperP

''' <summary>
''' Settings… > Automatic Publishing: the Outlook folders whose new items are published as they
''' arrive, each with the configured SharePoint list it publishes to and whether it is active.
''' Nothing changes until Save, which writes the settings, asks what to do with the items the
''' newly added folders already hold (frmProcessAllItems) and restarts the monitoring.
''' </summary>
Public Class frmAuto

    ''' <summary>
    ''' The lists configured for the picked folder, by the caption shown: "List (Site)" for the
    ''' folder's own lists, "Common List - List (Site)" for the common lists of its item type.
    ''' </summary>
    Private dicLists As New Dictionary(Of String, cConfiguredList)
    ''' <summary>
    ''' Holds the folder entries added since the form opened. Save passes on only those of them that
    ''' are still rows in the list when saved, so a folder added and then removed is neither stored
    ''' nor offered for processing.
    ''' </summary>
    Private colNewFolders As New List(Of cMonitoredFolderData)

    ''' <summary>
    ''' Fills one row for each stored monitored folder. The start-up box is ticked for any stored
    ''' value except "0", and the default "0" leaves it clear when nothing is stored.
    ''' </summary>
    Private Sub frmAuto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
10:     On Error GoTo L0
        Dim objFolderData As cMonitoredFolderData

20:     Me.Text = LANG_AUTO_LIVE_PUBLISHING
30:     lblSelectAnOption.Text = LANG_lblSelectAnOption
40:     lblSelectedMailbox.Text = LANG_lblSelectedMailbox
50:     cmdPickFolder.Text = LANG_cmdPickFolder
60:     lblSharePointList.Text = LANG_SHAREPOINT_LIST
70:     cmdAddFolder.Text = LANG_cmdAddFolder
80:     lblMonitoredFoldersList.Text = LANG_lblMonitoredFoldersList
90:     colActive.Text = LANG_ACTIVE
100:    colFolder.Text = LANG_FOLDER
110:    colList.Text = LANG_SHAREPOINT_LIST
120:    cmdActivateAll.Text = LANG_cmdActivateAll
130:    cmdDeactivateAll.Text = LANG_cmdDeactivateAll
140:    cmdRemove.Text = LANG_REMOVE
150:    cmdRemoveAll.Text = LANG_REMOVE_ALL
160:    chkPublishUnprocessedItemsAtStartup.Text = LANG_chkPublishUnprocessedItemsAtStartup
170:    cmdSave.Text = LANG_SAVE
180:    cmdCancel.Text = LANG_CANCEL

190:    For Each objFolderData In objTeamSettings.objMonitoredFolderSettingsList.dicList.Values
200:        Call AddToList(objFolderData)
210:    Next
220:    chkPublishUnprocessedItemsAtStartup.Checked = (ReadSettingFromRegistry("", "intPublishUnprocessedItemsAtStartup", "0") <> "0")

230:    Exit Sub
L0:
240:    Call subGlobalErrorHandler(Err, Erl(), "Auto.frmAuto_Load", "")
    End Sub

    ''' <summary>
    ''' The row key is the folder path, which is what lets cmdAddFolder spot a duplicate through
    ''' ContainsKey. The first column gets empty text because it only carries the Active check box.
    ''' Tag keeps the same data object, so cmdSave reads back and updates that object rather than
    ''' rebuilding it from the columns.
    ''' </summary>
    Private Sub AddToList(ByVal objFolderData As cMonitoredFolderData)
        Dim lviFolder As ListViewItem = lvwFolders.Items.Add(objFolderData.FolderPath, "", "")
        lviFolder.SubItems.Add(objFolderData.FolderPath)
        lviFolder.SubItems.Add(objFolderData.SharePointList)
        ' Any nonzero Active counts as active. cmdSave writes CInt(Checked), which is -1 for a
        ' ticked row and 0 for a clear one, so stored values end up as -1 or 0.
        lviFolder.Checked = (objFolderData.Active <> 0)
        lviFolder.Tag = objFolderData
    End Sub

    ''' <summary>
    ''' If the picker fails or is cancelled, its error is cleared and oufFolder stays Nothing, so
    ''' the method leaves the text box and the combo as they were. Otherwise it rebuilds the
    ''' captions from scratch: the folder's own lists first, then the common lists under the
    ''' CONST_COMMON_LIST prefix. A caption that repeats replaces the earlier entry in dicLists.
    ''' </summary>
    Private Sub cmdPickFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPickFolder.Click
10:     On Error GoTo L0
20:     Dim oufFolder As Outlook.MAPIFolder = Nothing
        Dim objLists As cConfiguredLists
        Dim objList As cConfiguredList

30:     On Error Resume Next
40:     oufFolder = mRedemption.PickOutlookFolder(Me)
50:     Err.Clear()
60:     On Error GoTo L0
70:     If oufFolder Is Nothing Then Exit Sub

80:     txtFolder.Text = oufFolder.FolderPath
90:     cboList.Items.Clear()
100:    dicLists.Clear()
110:    objLists = objTeamSettings.GetConfiguredListsForFolder(oufFolder)
120:    If Not objLists Is Nothing Then
130:        For Each objList In objLists.DicList.Values
140:            dicLists(objList.ListName & " (" & objList.ListSiteURL & ")") = objList
150:        Next
160:    End If
170:    objLists = mMain.GetCommonConfiguredListsForThisOutlook(oufFolder)
180:    If Not objLists Is Nothing Then
190:        For Each objList In objLists.DicList.Values
200:            dicLists(mAddin.CONST_COMMON_LIST & objList.ListName & " (" & objList.ListSiteURL & ")") = objList
210:        Next
220:    End If
230:    cboList.Items.AddRange(dicLists.Keys.ToArray())
240:    If cboList.Items.Count > 0 Then cboList.SelectedIndex = 0
250:    oufFolder = Nothing

260:    Exit Sub
L0:
270:    Call subGlobalErrorHandler(Err, Erl(), "Auto.cmdPickFolder_Click", "")
    End Sub

    ''' <summary>
    ''' A folder is monitored once, and only with a list configured for it; it starts active.
    ''' </summary>
    Private Sub cmdAddFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddFolder.Click
10:     On Error GoTo L0
        Dim objFolderData As cMonitoredFolderData

20:     If txtFolder.Text = "" Then Exit Sub
30:     If lvwFolders.Items.ContainsKey(txtFolder.Text) Then
40:         MsgBox(Replace(LANG_FOLDER_ALREADY_MONITORED, "[X]", txtFolder.Text), MsgBoxStyle.Exclamation, Me.Text)
50:     ElseIf Not dicLists.ContainsKey(cboList.Text) Then
60:         MsgBox(LANG_SHAREPOINT_LIST_NOT_CONFIGURED_FOR_PUBLISHING, MsgBoxStyle.Exclamation, Me.Text)
70:     Else
80:         objFolderData = New cMonitoredFolderData
90:         objFolderData.Active = -1
100:        objFolderData.FolderPath = txtFolder.Text
110:        objFolderData.SharePointList = cboList.Text
120:        objFolderData.objConfiguredList = dicLists(cboList.Text)
130:        colNewFolders.Add(objFolderData)
140:        Call AddToList(objFolderData)
150:        txtFolder.Text = ""
160:        cboList.Items.Clear()
170:    End If

180:    Exit Sub
L0:
190:    Call subGlobalErrorHandler(Err, Erl(), "Auto.cmdAddFolder_Click", "")
    End Sub

    ''' <summary>
    ''' Both buttons share this handler, and the clicked button decides the state. Every row is
    ''' ticked for cmdActivateAll and cleared for cmdDeactivateAll. Nothing is written until Save.
    ''' </summary>
    Private Sub cmdActivateAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActivateAll.Click, cmdDeactivateAll.Click
        For Each lviFolder As ListViewItem In lvwFolders.Items
            lviFolder.Checked = (sender Is cmdActivateAll)
        Next
    End Sub

    ''' <summary>
    ''' The selection is copied to a separate list before any row is removed. Removing a row changes
    ''' SelectedItems, and looping over it directly while removing would skip entries or fail. The
    ''' removed folders leave the settings only when Save rebuilds them from the remaining rows.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        If lvwFolders.SelectedItems.Count = 0 Then Exit Sub
        If MsgBox(LANG_CONFIRMATION_REMOVE_SELECTED_FOLDERS_FROM_LIST, MsgBoxStyle.Question + MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
            For Each lviFolder As ListViewItem In lvwFolders.SelectedItems.Cast(Of ListViewItem).ToList()
                lviFolder.Remove()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Only the rows are cleared here. The stored settings and colNewFolders keep their entries
    ''' until Save rebuilds the settings from whatever rows are left, so Cancel after Remove All
    ''' changes nothing.
    ''' </summary>
    Private Sub cmdRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveAll.Click
        If lvwFolders.Items.Count = 0 Then Exit Sub
        If MsgBox(LANG_CONFIRMATION_REMOVE_ALL_MONITORED_FOLDERS, MsgBoxStyle.Question + MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
            lvwFolders.Items.Clear()
        End If
    End Sub

    ''' <summary>
    ''' The stored folder list is emptied and refilled from the rows in their shown order, with
    ''' Active taken from each row's check box. Because AddToList keys rows by path and cmdAddFolder
    ''' refuses a path already listed, each path reaches .Add once. The form hides before
    ''' frmProcessAllItems prompts, and it closes only after that dialog, or the refresh, has
    ''' finished.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
10:     On Error GoTo L0
        Dim objFolderData As cMonitoredFolderData
20:     Dim objNewFolders As New cMonitoredFolderDataList
30:     Dim fProcess As New frmProcessAllItems

40:     With objTeamSettings.objMonitoredFolderSettingsList.dicList
50:         .Clear()
60:         For Each lviFolder As ListViewItem In lvwFolders.Items
70:             objFolderData = lviFolder.Tag
80:             objFolderData.Active = CInt(lviFolder.Checked)
90:             .Add(objFolderData.FolderPath, objFolderData)
100:            If colNewFolders.Contains(objFolderData) Then objNewFolders.dicList.Add(objFolderData.FolderPath, objFolderData)
110:        Next
120:    End With
130:    Call objTeamSettings.WriteSettings()
140:    Call WriteSettingToRegistry("", "intPublishUnprocessedItemsAtStartup", CInt(chkPublishUnprocessedItemsAtStartup.Checked))
150:    Me.Hide()

        ' frmProcessAllItems restarts the monitoring whatever is chosen there.
160:    fProcess.objNewFoldersList = objNewFolders
170:    If fProcess.PromptToProcess() = True Then
180:        fProcess.ShowDialog()
190:    Else
200:        Call mMain.RefreshMonitorMailFolders()
210:    End If
220:    Me.Close()

230:    Exit Sub
L0:
240:    Call subGlobalErrorHandler(Err, Erl(), "Auto.cmdSave_Click", "")
    End Sub

    ''' <summary>
    ''' At Outlook start-up, when chosen here: publishes the items that each active monitored folder
    ''' holds and that were not published yet (folder mode, skipping processed items).
    ''' </summary>
    Public Shared Sub subPublishUnprocessedItemsAtStartup()
10:     On Error GoTo L0
        ' The method is Shared, so it runs without an open frmAuto, and it does nothing while the
        ' stored setting is "0". A folder is skipped when it is inactive, has no list caption, or
        ' when funcFolderFromPath returns Nothing for its path. The stored caption is used twice:
        ' with the path to find the list key, and through IsCommonList to tell whether it names a
        ' common list.
        Dim objFolderData As cMonitoredFolderData
        Dim oufFolder As Outlook.MAPIFolder

20:     If ReadSettingFromRegistry("", "intPublishUnprocessedItemsAtStartup", "0") = "0" Then Exit Sub
30:     For Each objFolderData In objTeamSettings.objMonitoredFolderSettingsList.dicList.Values
40:         If objFolderData.Active <> 0 And objFolderData.SharePointList <> "" Then
50:             oufFolder = mOutlookCode.funcFolderFromPath(objFolderData.FolderPath, False)
60:             If Not oufFolder Is Nothing Then
70:                 Call mMain.subPublishItems(oufFolder, mAddin.GetKeyForSelectedList(objFolderData.FolderPath, objFolderData.SharePointList), oufFolder, mMain.IsCommonList(objFolderData.SharePointList), True)
80:             End If
90:         End If
100:    Next

110:    Exit Sub
L0:
120:    Call subGlobalErrorHandler(Err, Erl(), "Auto.subPublishUnprocessedItemsAtStartup", "")
    End Sub

End Class
