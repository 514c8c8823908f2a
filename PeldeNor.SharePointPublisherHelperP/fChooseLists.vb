' Shows the SharePoint list mappings set up for one Outlook folder and returns the user's choice
' through shared variables outside the form. The caller sets strFolder and oufOutlookFolder before
' showing the form, because Load reads both of them. Load fills in the captions, an item-type
' entry and the mapping rows. New and Edit put "NEW" or the chosen row's key into SelectedKey and
' then hide the form instead of closing it, so the caller can still read the result. Delete
' removes a mapping only after the user confirms it. Option Strict Off allows the late-bound call
' to DefaultItemType on an Object.
Option Strict Off

Imports PeldeNor.SharePointPublisherHelperP.mVariables

Public Class fChooseLists


    ''' <summary>
    ''' This text replaces "[X]" in both the window title and the existing-lists label.
    ''' </summary>
    Public strFolder As String = ""
    ''' <summary>
    ''' If this is Nothing, Load exits before it sets any caption or fills any list.
    ''' </summary>
    Public oufOutlookFolder As Object = Nothing
    Private strLists As String
    ''' <summary>
    ''' Load sets this to a lowercase tag such as "mail". It stays empty for item types that no Case
    ''' matches.
    ''' </summary>
    Private OutlookTypeTag As String = ""
    Private OutlookTypeIndex As Int32 = 0

    Private Sub fChooseLists_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
10:     On Error GoTo L0
        Me.TopMost = False

20:     If oufOutlookFolder Is Nothing Then Exit Sub


30:     lblExistingLists.Text = LANG_lblExistingListsFolder

40:     cmdNewLink.Text = LANG_cmdNewLink
50:     cmdEditLink.Text = LANG_cmdEditLink
60:     cmdDeleteLink.Text = LANG_cmdDeleteLink
70:     cmdCancel.Text = LANG_EXIT

80:     colList.Text = LANG_LIST_NAME
90:     colSite.Text = LANG_SHAREPOINT_SITE
100:    colMessageClass.Text = LANG_FORM

120:    With lvTypes.Items
130:        Select Case oufOutlookFolder.DefaultItemType
                ' Mail and post folders share one "Mail" entry. Any other item type adds no entry.
                Case Microsoft.Office.Interop.Outlook.OlItemType.olMailItem, Microsoft.Office.Interop.Outlook.OlItemType.olPostItem
140:                .Add("Mail", "Mail", "Mail")
150:                OutlookTypeTag = "mail"
160:            Case Microsoft.Office.Interop.Outlook.OlItemType.olAppointmentItem
170:                .Add("Appointment", "Appointment", "Appointment")
180:                OutlookTypeTag = "appointment"
190:            Case Microsoft.Office.Interop.Outlook.OlItemType.olTaskItem
200:                .Add("Task", "Task", "Task")
210:                OutlookTypeTag = "task"
220:            Case Microsoft.Office.Interop.Outlook.OlItemType.olJournalItem
230:                .Add("Journal", "Journal", "Journal")
240:                OutlookTypeTag = "journal"
250:            Case Microsoft.Office.Interop.Outlook.OlItemType.olContactItem
260:                .Add("Contact", "Contact", "Contact")
270:                OutlookTypeTag = "contact"
280:        End Select
        End With

290:    objTeamSettings.objConfiguredLists.ToListView(lvLists)

300:    cmdEditLink.Enabled = False
310:    cmdDeleteLink.Enabled = False

320:    Me.Text = Replace(LANG_CONFIGURE_SHAREPOINT_LISTS_FOR_X_FOLDER, "[X]", strFolder)

330:    lblExistingLists.Text = Replace(LANG_lblExistingListsFolder, "[X]", strFolder)

340:    Exit Sub
' Erl passes the numbered line where the error happened to the global handler.
L0:
350:    subGlobalErrorHandler(Err(), Erl(), "fChooseLists_Load", "")
        Exit Sub
    End Sub
    ''' <summary>
    ''' Before each open, this resets the shared credentials to empty and the authentication mode to
    ''' default credentials. The form hides only once SelectedKey is set; otherwise it stays open
    ''' and shows the warning.
    ''' </summary>
    Private Sub OpenSelectedMapping(ByVal blnNew As Boolean)

10:     On Error GoTo L0

20:     UserName = ""
30:     Password = ""

40:     AuthenticationMode = SPAuthenticationMode.DefaultCredentials

50:     If blnNew = True Then
            ' "NEW" tells the caller to create a mapping rather than load an existing one.
            SelectedKey = "NEW"
60:         Me.Hide()
70:     Else
80:         If lvLists.SelectedItems Is Nothing = False Then
90:             If lvLists.SelectedItems.Count > 0 Then
                    ' Only the first selected row is used; its Tag holds the mapping key.
                    SelectedKey = lvLists.SelectedItems(0).Tag
100:                Me.Hide()
110:            Else
120:                lblWarning.Text = LANG_WARNING_CHOOSE_A_LIST_TO_CONTINUE_MAPPING
130:            End If
140:        Else
150:            lblWarning.Text = LANG_WARNING_CHOOSE_A_LIST_TO_CONTINUE_MAPPING
160:        End If
170:    End If

180:    Exit Sub
L0:
190:    subGlobalErrorHandler(Err(), Erl(), "ChooseLists.OpenSelectedMapping", "")
    End Sub
    ''' <summary>
    ''' Double-clicking a row does the same as pressing Edit.
    ''' </summary>
    Private Sub lvLists_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvLists.DoubleClick
        OpenSelectedMapping(False)
    End Sub

    ''' <summary>
    ''' This enables Delete even when an item is being deselected; cmdDelete_Click checks the
    ''' selection count again, so with nothing selected it does nothing.
    ''' </summary>
    Private Sub lvLists_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvLists.ItemSelectionChanged
        cmdDeleteLink.Enabled = True
    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewLink.Click
        OpenSelectedMapping(True)
    End Sub

    ''' <summary>
    ''' An empty SelectedKey tells the caller that the user chose nothing.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        SelectedKey = ""
        Me.Hide()
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditLink.Click
        OpenSelectedMapping(False)
    End Sub

    ''' <summary>
    ''' Edit and Delete are enabled together whenever at least one row is selected, and disabled
    ''' together otherwise.
    ''' </summary>
    Private Sub lvLists_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvLists.SelectedIndexChanged
10:     On Error GoTo L0

20:     If lvLists.SelectedItems Is Nothing = False Then
30:         If lvLists.SelectedItems.Count = 0 Then
40:             cmdEditLink.Enabled = False
50:             cmdDeleteLink.Enabled = False
60:         Else
70:             cmdEditLink.Enabled = True
80:             cmdDeleteLink.Enabled = True
90:         End If
100:    End If

110:    Exit Sub
L0:
120:    subGlobalErrorHandler(Err(), Erl(), "fChooseLists.lvLists_SelectedIndexChanged", "")

    End Sub
    ''' <summary>
    ''' The confirmation shows the row's first column text. The row is removed only if the settings
    ''' removal returns True. Resume Next stops a failure while removing the row from reaching the
    ''' global handler.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteLink.Click
10:     On Error GoTo L0
20:
30:     If lvLists.SelectedItems Is Nothing = False Then
40:         If lvLists.SelectedItems.Count > 0 Then
50:             Dim strKey As String = lvLists.SelectedItems(0).Tag()
60:             Dim result As MsgBoxResult = MsgBox(Replace(LANG_CONFIRMATION_DELETE_MAPPING, "[X]", lvLists.SelectedItems(0).SubItems(0).Text), MsgBoxStyle.Question + MsgBoxStyle.YesNo)
70:             If result = MsgBoxResult.Yes Then
80:                 If objTeamSettings.RemoveFolderConfiguredListFromSharePoint(strKey) = True Then
90:                     On Error Resume Next
100:                    lvLists.SelectedItems(0).Remove()
110:                    Err.Clear()
120:                    cmdDeleteLink.Enabled = False
130:                End If
140:            End If
150:        End If
160:    End If

170:    Exit Sub
' Errors from the confirmation or the settings call end up here.
L0:
180:    subGlobalErrorHandler(Err(), Erl(), "cmdDelete_Click", "")
    End Sub

End Class
