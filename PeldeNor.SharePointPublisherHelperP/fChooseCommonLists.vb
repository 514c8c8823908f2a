''' <summary>
''' Lets the user choose an Outlook item type and then create, edit or delete the common SharePoint
''' list mappings stored for that type in objTeamSettings. On load, the type comes from
''' OutlookTypeTag or, if that is empty, from the folder in oufFolder; selecting it in lvTypes
''' raises ItemSelectionChanged, which refreshes OutlookTypeTag and fills lvLists. Choosing New or
''' Edit writes the results into SelectedKey, CommonConfiguredLists, DefaultFolderMode and
''' PreviousSelectedTab and resets the credentials, and Cancel clears SelectedKey. Either way the
''' form is hidden rather than closed, so the caller can read those values and the public fields
''' afterwards.
''' </summary>
Public Class fChooseCommonLists

    ''' <summary>
    ''' Must be empty or equal to one of the five lvTypes keys ("Mail", "Appointment", "Task",
    ''' "Journal", "Contact"); any other value makes Items(OutlookTypeTag) return Nothing, and the
    ''' load then goes to the error handler.
    ''' </summary>
    Public OutlookTypeTag As String = ""
    ''' <summary>
    ''' Only read on load, and only when OutlookTypeTag is empty, to work out which type to
    ''' preselect.
    ''' </summary>
    Public oufFolder = Nothing

    ''' <summary>
    ''' Each lvTypes item uses the same string as key, text and image key, so item names match the
    ''' tags used by the Select Case blocks below. Edit and Delete are disabled at the end because
    ''' no list row is chosen yet. If the folder type matches no case, nothing is selected and
    ''' lvLists stays empty.
    ''' </summary>
    Private Sub fChooseCommonLists_Load(sender As Object, e As EventArgs) Handles MyBase.Load
10:     On Error GoTo L0

20:     lblExistingLists.Text = LANG_lblExistingLists
30:     cmdNewLink.Text = LANG_cmdNewLink
40:     cmdEditLink.Text = LANG_cmdEditLink
50:     cmdDeleteLink.Text = LANG_cmdDeleteLink
60:     cmdCancel.Text = LANG_EXIT
70:     colList.Text = LANG_LIST_NAME
80:     colSite.Text = LANG_SHAREPOINT_SITE
90:     colMessageClass.Text = LANG_FORM
100:    Me.Text = LANG_CONFIGURE_COMMON_SHAREPOINT_LISTS

110:    With lvTypes.Items
120:        .Add("Mail", "Mail", "Mail")
130:        .Add("Appointment", "Appointment", "Appointment")
140:        .Add("Task", "Task", "Task")
150:        .Add("Journal", "Journal", "Journal")
160:        .Add("Contact", "Contact", "Contact")
        End With

180:    If OutlookTypeTag = "" Then
190:        Select Case GetOutlookFolderTypeRDO(oufFolder)
                ' Setting Selected raises lvTypes_ItemSelectionChanged, which sets OutlookTypeTag
                ' and loads lvLists for that type.
                Case enDefaultFolderMode.MailFolder
210:                lvTypes.Items("Mail").Selected = True
                Case enDefaultFolderMode.AppointmentFolder
230:                lvTypes.Items("Appointment").Selected = True
                Case enDefaultFolderMode.TaskFolder
250:                lvTypes.Items("Task").Selected = True
                Case enDefaultFolderMode.JournalFolder
270:                lvTypes.Items("Journal").Selected = True
                Case enDefaultFolderMode.ContactFolder
290:                lvTypes.Items("Contact").Selected = True
            End Select
        Else
320:        lvTypes.Items(OutlookTypeTag).Selected = True
        End If

340:    cmdEditLink.Enabled = False
350:    cmdDeleteLink.Enabled = False

360:    Exit Sub
' On any error, the handler is given Erl (the numbered line that failed), and the rest of the
' setup is skipped.
L0:
370:    subGlobalErrorHandler(Err, Erl, "fChooseCommonLists_Load", "")
    End Sub

    ''' <summary>
    ''' Checking the option disables the existing lists, and any earlier warning is hidden.
    ''' </summary>
    Private Sub optNew_CheckedChanged(sender As Object, e As EventArgs) Handles optNew.CheckedChanged
        lvLists.Enabled = Not optNew.Checked
        lblWarning.Visible = False
    End Sub


    ''' <summary>
    ''' Resets the shared credentials to default authentication before every attempt. blnNew True
    ''' publishes the key "NEW"; otherwise it publishes the Tag of the first selected row. Both
    ''' paths publish the list object and folder mode for the current type and then hide the form.
    ''' When no row is selected, only the warning text changes and the form stays open.
    ''' </summary>
    Private Sub OpenSelectedMapping(blnNew As Boolean)

10:     On Error GoTo L0

20:     UserName = ""
30:     Password = ""
40:     AuthenticationMode = SPAuthenticationMode.DefaultCredentials

        ' Recorded before branching, so it is also set when the warning path leaves the form open.
        PreviousSelectedTab = OutlookTypeTag

50:     If blnNew Then
            ' Marks a new mapping, as opposed to the key of an existing row.
            SelectedKey = "NEW"
60:         CommonConfiguredLists = getSelectedCommonMapping()
70:         DefaultFolderMode = getDefaultFolderType()

80:         Me.Hide()
        Else

100:        If lvLists.SelectedItems IsNot Nothing Then
110:            If lvLists.SelectedItems.Count > 0 Then
                    ' The row Tag holds the dictionary key of the mapping, the same key
                    ' DeleteCommonMapping removes.
                    SelectedKey = lvLists.SelectedItems(0).Tag
120:                CommonConfiguredLists = getSelectedCommonMapping()
130:                DefaultFolderMode = getDefaultFolderType()

140:                Me.Hide()
                Else
160:                lblWarning.Text = LANG_WARNING_CHOOSE_A_LIST_TO_CONTINUE_MAPPING
                End If
            Else
190:            lblWarning.Text = LANG_WARNING_CHOOSE_A_LIST_TO_CONTINUE_MAPPING
            End If
        End If

220:    Exit Sub
L0:
230:    subGlobalErrorHandler(Err, Erl, "fChooseCommonLists.OpenSelectedMapping", "")

    End Sub

    ''' <summary>
    ''' Wired to cmdEditLink, so it opens the selected row for editing.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdEditLink.Click
        OpenSelectedMapping(False)
    End Sub

    ''' <summary>
    ''' An empty SelectedKey tells the caller that nothing was chosen.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        SelectedKey = ""
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Removes strKey from the dictionary of the current type and then saves the whole list again
    ''' under the setting name "ConfiguredLists" plus the type name. Returns True only when the key
    ''' existed; an unknown key or type leaves the settings untouched and returns False.
    ''' </summary>
    Private Function DeleteCommonMapping(strKey As String) As Boolean

10:     On Error GoTo L5
20:     Dim blnDeleted As Boolean = False

30:     Select Case OutlookTypeTag
            ' All five cases follow the same pattern, and the setting name passed to
            ' SaveConfiguredList must match the list object being changed.
            Case "Mail"
40:             If objTeamSettings.objConfiguredListsMail.DicList.ContainsKey(strKey) Then
50:                 objTeamSettings.objConfiguredListsMail.DicList.Remove(strKey)
60:                 objTeamSettings.SaveConfiguredList("ConfiguredListsMail", objTeamSettings.objConfiguredListsMail.ToStringValues)
70:                 blnDeleted = True
                End If

            Case "Appointment"
100:            If objTeamSettings.objConfiguredListsAppointment.DicList.ContainsKey(strKey) Then
110:                objTeamSettings.objConfiguredListsAppointment.DicList.Remove(strKey)
120:                objTeamSettings.SaveConfiguredList("ConfiguredListsAppointment", objTeamSettings.objConfiguredListsAppointment.ToStringValues)
130:                blnDeleted = True
                End If

            Case "Task"
160:            If objTeamSettings.objConfiguredListsTask.DicList.ContainsKey(strKey) Then
170:                objTeamSettings.objConfiguredListsTask.DicList.Remove(strKey)
180:                objTeamSettings.SaveConfiguredList("ConfiguredListsTask", objTeamSettings.objConfiguredListsTask.ToStringValues)
190:                blnDeleted = True
                End If

            Case "Journal"
220:            If objTeamSettings.objConfiguredListsJournal.DicList.ContainsKey(strKey) Then
230:                objTeamSettings.objConfiguredListsJournal.DicList.Remove(strKey)
240:                objTeamSettings.SaveConfiguredList("ConfiguredListsJournal", objTeamSettings.objConfiguredListsJournal.ToStringValues)
250:                blnDeleted = True
                End If

            Case "Contact"
280:            If objTeamSettings.objConfiguredListsContact.DicList.ContainsKey(strKey) Then
290:                objTeamSettings.objConfiguredListsContact.DicList.Remove(strKey)
300:                objTeamSettings.SaveConfiguredList("ConfiguredListsContact", objTeamSettings.objConfiguredListsContact.ToStringValues)
310:                blnDeleted = True
                End If

        End Select

340:    Return blnDeleted

350:    Exit Function
' After the handler runs, the function ends with the Boolean default, False, so the caller does
' not remove the row.
L5:
360:    subGlobalErrorHandler(Err, Erl, "fChooseCommonLists.DeleteCommonMapping", "")

    End Function

    ''' <summary>
    ''' Maps OutlookTypeTag to the folder mode; for example "Task" gives
    ''' enDefaultFolderMode.TaskFolder.
    ''' </summary>
    Private Function getDefaultFolderType() As enDefaultFolderMode

10:     On Error GoTo L5

20:     Select Case OutlookTypeTag
            Case "Mail"
30:             Return enDefaultFolderMode.MailFolder
            Case "Appointment"
50:             Return enDefaultFolderMode.AppointmentFolder
            Case "Task"
70:             Return enDefaultFolderMode.TaskFolder
            Case "Journal"
90:             Return enDefaultFolderMode.JournalFolder
            Case "Contact"
110:            Return enDefaultFolderMode.ContactFolder
        End Select

        ' Reached only when no case matched, so the enum's default value is returned.
        Exit Function
L5:
140:    subGlobalErrorHandler(Err, Erl, "fChooseCommonLists.getDefaultFolderType", "")
    End Function


    ''' <summary>
    ''' Returns the objTeamSettings list object that matches OutlookTypeTag; an unmatched tag gives
    ''' the function's default value.
    ''' </summary>
    Private Function getSelectedCommonMapping() As cConfiguredLists

10:     On Error GoTo L5

20:     Select Case OutlookTypeTag
            Case "Mail"
30:             Return objTeamSettings.objConfiguredListsMail
            Case "Appointment"
50:             Return objTeamSettings.objConfiguredListsAppointment
            Case "Task"
70:             Return objTeamSettings.objConfiguredListsTask
            Case "Journal"
90:             Return objTeamSettings.objConfiguredListsJournal
            Case "Contact"
110:            Return objTeamSettings.objConfiguredListsContact
        End Select

130:    Exit Function
L5:
140:    subGlobalErrorHandler(Err, Erl, "fChooseCommonLists.getSelectedCommonMapping", "")
    End Function

    ''' <summary>
    ''' The confirmation text replaces "[X]" with the first-column text of the row. Only a confirmed
    ''' and successful delete removes the row, disables Delete and sends MappingChanged. Resume Next
    ''' keeps a failure while removing the row from skipping the notification.
    ''' </summary>
    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDeleteLink.Click

10:     On Error GoTo L0

30:     If lvLists.SelectedItems IsNot Nothing Then
40:         If lvLists.SelectedItems.Count > 0 Then

50:             Dim strKey As String = lvLists.SelectedItems(0).Tag

60:             Dim Answer As MsgBoxResult = MsgBox(Replace(LANG_CONFIRMATION_DELETE_MAPPING, "[X]", lvLists.SelectedItems(0).SubItems(0).Text), MsgBoxStyle.Question + MsgBoxStyle.YesNo)
70:             If Answer = MsgBoxResult.Yes Then
80:                 If DeleteCommonMapping(strKey) Then
90:                     On Error Resume Next
100:                    lvLists.SelectedItems(0).Remove()
110:                    Err.Clear()
120:                    cmdDeleteLink.Enabled = False
130:                    subSendMessage(confMessage.MappingChanged)
                    End If
                End If

            End If
        End If

180:    Exit Sub
L0:
190:    subGlobalErrorHandler(Err, Erl, "fChooseCommonLists.cmdDelete_Click", "")
    End Sub

    ''' <summary>
    ''' Same as Edit: opens the first selected row.
    ''' </summary>
    Private Sub lvLists_DoubleClick(sender As Object, e As EventArgs) Handles lvLists.DoubleClick
        OpenSelectedMapping(False)
    End Sub

    ''' <summary>
    ''' This runs for deselected items too, because e.IsSelected is not checked. OutlookTypeTag, ls
    ''' and lvLists therefore follow the last item the event was raised for. Edit and Delete are
    ''' disabled because the list is reloaded with no row chosen.
    ''' </summary>
    Private Sub lvTypes_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles lvTypes.ItemSelectionChanged
10:     On Error GoTo L5

40:     OutlookTypeTag = e.Item.Name

60:     cmdEditLink.Enabled = False
70:     cmdDeleteLink.Enabled = False

80:     Select Case e.Item.Name

            ' ls keeps x at 85, and y goes 20, 100, 200, 290 and 380 for the five types in order.
            Case "Mail"
90:             ls.Location = New Point(85, 20)
110:            objTeamSettings.objConfiguredListsMail.ToListView(lvLists)

            Case "Appointment"
                ls.Location = New Point(85, 100)
150:            objTeamSettings.objConfiguredListsAppointment.ToListView(lvLists)

            Case "Task"
                ls.Location = New Point(85, 200)
190:            objTeamSettings.objConfiguredListsTask.ToListView(lvLists)

            Case "Journal"
                ls.Location = New Point(85, 290)
230:            objTeamSettings.objConfiguredListsJournal.ToListView(lvLists)

            Case "Contact"
                ls.Location = New Point(85, 380)
270:            objTeamSettings.objConfiguredListsContact.ToListView(lvLists)

        End Select

290:    lblExistingLists.Text = Replace(LANG_lblExistingLists, "[X]", e.Item.Text)

300:    Exit Sub
L5:
310:    subGlobalErrorHandler(Err, Erl, "fChooseCommonLists.lvTypes_ItemSelectionChanged", "")
    End Sub

    ''' <summary>
    ''' Wired to cmdNewLink, so it starts a new mapping.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles cmdNewLink.Click
        OpenSelectedMapping(True)
    End Sub

    ''' <summary>
    ''' Edit and Delete are enabled only while at least one list row is selected.
    ''' </summary>
    Private Sub lvLists_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvLists.SelectedIndexChanged
10:     On Error GoTo L0

20:     If lvLists.SelectedItems IsNot Nothing Then
30:         If lvLists.SelectedItems.Count = 0 Then
40:             cmdEditLink.Enabled = False
50:             cmdDeleteLink.Enabled = False
            Else
70:             cmdEditLink.Enabled = True
80:             cmdDeleteLink.Enabled = True
            End If
        End If

110:    Exit Sub
L0:
120:    subGlobalErrorHandler(Err, Erl, "fChooseCommonLists.lvLists_SelectedIndexChanged", "")
    End Sub

    Private Sub lvTypes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvTypes.SelectedIndexChanged

    End Sub
End Class
