' Lets the user publish the existing items of newly monitored Outlook folders that already have a
' SharePoint list assigned. The caller assigns objNewFoldersList, then calls PromptToProcess,
' which fills lstNew and reports whether any folder qualifies. If the user proceeds with optNew
' selected, cmdProceed publishes each qualifying folder through mMain.subPublishItems. Both
' buttons finish by calling mMain.RefreshMonitorMailFolders.
Imports Microsoft.Office.Interop
Imports PeldeNor.SharePointPublisherHelperP

Public Class frmProcessAllItems

    ''' <summary>
    ''' Must be assigned before PromptToProcess or cmdProceed runs, because both read its dicList
    ''' without a Nothing check.
    ''' </summary>
    Public objNewFoldersList As cMonitoredFolderDataList

    ''' <summary>
    ''' Hides the form first and publishes only when optNew is checked. A folder whose path cannot
    ''' be resolved is skipped without an error. A list name containing "Common List - " marks the
    ''' folder as common.
    ''' </summary>
    Private Sub cmdProceed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProceed.Click
10:     On Error GoTo ERROR_Renamed
        Dim myFolder As Outlook.MAPIFolder
        Dim strKey As String, bCommon As Boolean
        Dim objFolderData As cMonitoredFolderData

20:
30:
40:
50:
60:     Me.Hide()

70:     If Me.optNew.Checked = True Then
80:         If objNewFoldersList.dicList.Count > 0 Then
90:             For Each objFolderData In objNewFoldersList.dicList.Values
100:                If objFolderData.SharePointList <> "" Then
110:                    On Error Resume Next
                        ' Cleared before the lookup because errors are ignored here: a failed
                        ' lookup would otherwise leave the previous folder in place and publish it
                        ' again.
                        myFolder = Nothing
120:                    myFolder = mOutlookCode.funcFolderFromPath(objFolderData.FolderPath, False)
130:                    Err.Clear()
140:                    On Error GoTo ERROR_Renamed

150:                    If myFolder IsNot Nothing Then
160:                        strKey = mAddin.GetKeyForSelectedList(objFolderData.FolderPath, objFolderData.SharePointList)
170:                        If InStr(objFolderData.SharePointList, "Common List - ") = 0 Then
                            ' Not a common list
180:                            bCommon = False
190:                        Else
200:                            bCommon = True
210:                        End If

220:                        Call mMain.subPublishItems(myFolder, strKey, myFolder, bCommon, False)
240:                    End If
250:                End If
260:            Next
270:        End If
280:    End If

300:    myFolder = Nothing

310:    mMain.RefreshMonitorMailFolders()

320:    Exit Sub

' Erl reports the numeric label of the failing line to the global handler.
ERROR_Renamed:
330:    modErrorHandling.subGlobalErrorHandler(Err, Erl, "fProcessAllItems.cmdProceed_Click", "")
    End Sub

    ''' <summary>
    ''' Returns True only when at least one folder has a non-empty SharePointList. The options are
    ''' disabled only when dicList is empty.
    ''' </summary>
    Public Function PromptToProcess() As Boolean
        Dim objFolderData As cMonitoredFolderData
10:     On Error GoTo ERROR_Renamed
20:
30:     If objNewFoldersList.dicList.Count > 0 Then
40:         For Each objFolderData In objNewFoldersList.dicList.Values
50:             If objFolderData.SharePointList <> "" Then
60:                 lstNew.Items.Add(objFolderData.FolderPath)
70:             End If
80:         Next
90:     Else
100:        Me.lblNewAutomatic.Enabled = False
110:        Me.lblNew2.Enabled = False
120:        Me.lstNew.Enabled = False
130:        Me.optNew.Enabled = False
140:        Me.optNothing.Enabled = False
150:    End If

160:    If Me.lstNew.Items.Count = 0 Then
170:        PromptToProcess = False
180:    Else
190:        PromptToProcess = True
200:    End If

210:    Exit Function

ERROR_Renamed:
220:    modErrorHandling.subGlobalErrorHandler(Err, Erl, "fProcessAllItems.PromptToProcess", "")
    End Function

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Refreshes folder monitoring even when nothing is published.
        Call mMain.RefreshMonitorMailFolders()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets every caption from the LANG_ text values.
    ''' </summary>
    Private Sub frmProcessAllItems_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
10:     On Error GoTo ERROR_Renamed
20:     Me.lblNewAutomatic.Text = LANG_lblNewAutomatic
30:     Me.lblNew2.Text = LANG_lblNew2
40:     Me.optNew.Text = LANG_optNew
50:     Me.optNothing.Text = LANG_optNothing
60:     Me.cmdProceed.Text = LANG_PROCEED
70:     Me.cmdCancel.Text = LANG_CANCEL
80:     Me.Text = LANG_WHAT_DO_YOU_WANT_TO_DO

90:     Exit Sub

ERROR_Renamed:
100:    modErrorHandling.subGlobalErrorHandler(Err, Erl, "fProcessAllItems.frmProcessAllItems_Load", "")
    End Sub
End Class
