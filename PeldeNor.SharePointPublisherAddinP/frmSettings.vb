' Implements the add-in's personal settings dialog. On load it captions each control with a LANG_
' string and copies the fields of mAddin.objTeamSettings into checkboxes, option buttons and
' textboxes; Save copies them back, calls WriteSettings and then closes. Integer flags pass
' through CBool on load and CInt on save, so a checked box is stored as -1 and an unchecked one as
' 0, and any non-zero stored value shows as checked. Change handlers enable dependent controls
' only while the option that governs them is on. Browse and Choose buttons fill textboxes through
' the mRedemption folder and address pickers.
Imports PeldeNor.SharePointPublisherHelperP
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Gets and sets the configuration settings for the Addins
''' </summary>
Public Class frmSettings

    ''' <summary>
    ''' Fills the form in three stages: captions first, then values from mAddin.objTeamSettings,
    ''' then the language list and the enabled state of dependent controls. Any error before the
    ''' language section jumps to L0, so the steps after the failing one never run and their
    ''' controls keep their designer values. EnableControls and the two _Action calls are made
    ''' explicitly because CheckedChanged fires only when a value actually changes. A stored setting
    ''' equal to the designer default would otherwise leave the dependent controls out of step.
    ''' </summary>
    Private Sub frmSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
10:     On Error GoTo L0

20:     tpGeneral.Text = LANG_GENERAL
30:     tpUI.Text = LANG_USER_INTERFACE
40:     tpOthers.Text = LANG_POST_PROCESSING
50:     tpNotifications.Text = LANG_NOTIFICATIONS
60:     cmdSave.Text = LANG_SAVE
70:     cmdCancel.Text = LANG_CANCEL
80:     Me.Text = LANG_PERSONAL_SETTINGS
90:     cmdBrowseMail.Text = LANG_BROWSE
100:    cmdBrowseAppointment.Text = LANG_BROWSE
110:    cmdBrowseTask.Text = LANG_BROWSE
120:    cmdBrowseJournal.Text = LANG_BROWSE
130:    cmdBrowseContact.Text = LANG_BROWSE
140:    lblSelectLang.Text = LANG_CHOOSE_A_LANGUAGE
150:    cmdNotifyUsersOnNewMailPublished.Text = LANG_CHOOSE
160:    cmdNotifyUsersOnNewAppointmentPublished.Text = LANG_CHOOSE
170:    cmdNotifyUsersOnNewTaskPublished.Text = LANG_CHOOSE
180:    cmdNotifyUsersOnNewJournalPublished.Text = LANG_CHOOSE
190:    cmdNotifyUsersOnNewContactPublished.Text = LANG_CHOOSE
200:    chkHideProgressDialog.Text = LANG_chkHideProgressDialog
210:    chkOpenItemAfterSuccessfulPublish.Text = LANG_chkOpenItemAfterSuccessfulPublish
220:    chkAllowMultipleItems.Text = LANG_chkAllowMultipleItems
230:    lblMultipleItemsWarning.Text = LANG_lblMultipleItemsWarning
240:    chkPromptFolderPublish.Text = LANG_chkPromptFolderPublish
340:    lblRibbonRestartRequired.Text = LANG_lblRibbonRestartRequired
350:    lblProcessedEmailsDesc.Text = LANG_lblProcessedEmailsDesc
360:    optMoveToNone.Text = LANG_optMoveToNone
370:    optCopyToSubfolder.Text = LANG_optCopyToSubfolder
380:    optMoveToSubfolder.Text = LANG_optMoveToSubfolder
390:    optCopyToThisFolder.Text = LANG_optCopyToThisFolder
400:    optMoveToThisFolder.Text = LANG_optMoveToThisFolder
410:    lblForMailItems.Text = LANG_lblForMailItems
420:    lblForAppointmentItems.Text = LANG_lblForAppointmentItems
430:    lblForTaskItems.Text = LANG_lblForTaskItems
440:    lblJournalItems.Text = LANG_lblJournalItems
450:    lblContactItems.Text = LANG_lblContactItems
460:    chkNotifyUsersOnNewMailPublished.Text = LANG_chkNotifyUsersOnNewMailPublished
470:    chkNotifyUsersOnNewAppointmentPublished.Text = LANG_chkNotifyUsersOnNewAppointmentPublished
480:    chkNotifyUsersOnNewTaskPublished.Text = LANG_chkNotifyUsersOnNewTaskPublished
490:    chkNotifyUsersOnNewJournalPublished.Text = LANG_chkNotifyUsersOnNewJournalPublished
500:    chkNotifyUsersOnNewContactPublished.Text = LANG_chkNotifyUsersOnNewContactPublished
510:    chkDisplayEmailBeforeSending.Text = LANG_chkDisplayEmailBeforeSending

520:    tpAutomations.Text = LANG_AUTOMATIONS
530:    lblAttachments.Text = LANG_ATTACHMENTS

540:    tpGeneral.Text = LANG_GENERAL

570:    cmdCancel.Text = LANG_CANCEL
600:    chkUpdateExistingSharePointItem.Text = LANG_chkUpdateExistingSharePointItem
610:    chkEmbedCaseURL.Text = LANG_chkEmbedCaseURL
620:    chkEmbedPublishedIDToOutlookItemSubject.Text = LANG_chkEmbedPublishedIDToOutlookItemSubject
630:    chkMarkCompleteToPublishedOutlookItem.Text = LANG_chkMarkCompleteToPublishedOutlookItem
640:    chkNotAllowRePublish.Text = LANG_chkNotAllowRePublish
650:    chkDeleteSharePointCase.Text = LANG_chkDeleteSharePointCase
660:    chkDeleteOutlookItem.Text = LANG_chkDeleteOutlookItem
670:    chkUploadAttachments.Text = LANG_chkUploadAttachments
680:    chkRemoveAttachmentsFromOutlookItem.Text = LANG_chkRemoveAttachmentsFromOutlookItem
690:    ckhUploadEmails.Text = LANG_ckhUploadEmails
700:    chkRetainEmbeddedImages.Text = LANG_chkRetainEmbeddedImages
        ' If mAddin.objTeamSettings is Nothing, the first field read in the With block below
        ' raises an error. The handler then jumps to L0, and every value control stays at its
        ' designer state.
        chkAutoUpdate.Text = LANG_AUTO_CHECK_NEW_VERSION_FROM_WWW
770:    With mAddin.objTeamSettings
780:        chkHideProgressDialog.Checked = _
                CBool(.intHideProgressBar)
790:        chkOpenItemAfterSuccessfulPublish.Checked = _
                CBool(.OpenPublishedItemInWebBrowser)

800:        Call EnableControls(False)
810:        If .intMoveCopyProcessedItemsTo = 0 Then
820:            optMoveToNone.Checked = True
830:        ElseIf .intMoveCopyProcessedItemsTo = 1 Then
840:            optCopyToSubfolder.Checked = True
850:        ElseIf .intMoveCopyProcessedItemsTo = 2 Then
860:            optMoveToSubfolder.Checked = True
870:        ElseIf .intMoveCopyProcessedItemsTo = 3 Then
880:            optCopyToThisFolder.Checked = True
890:            Call EnableControls(True)
900:        ElseIf .intMoveCopyProcessedItemsTo = 4 Then
910:            optMoveToThisFolder.Checked = True
920:            Call EnableControls(True)
930:        End If

940:        txtOwnFolderMail.Text = .strMoveProcessedItemsToFolderMail
950:        txtOwnFolderAppointment.Text = .strMoveProcessedItemsToFolderAppointment
960:        txtOwnFolderTask.Text = .strMoveProcessedItemsToFolderTask
970:        txtOwnFolderJournal.Text = .strMoveProcessedItemsToFolderJournal
980:        txtOwnFolderContact.Text = .strMoveProcessedItemsToFolderContact
990:        chkAllowMultipleItems.Checked = _
                CBool(.intDontAllowMultipleItems)
1000:       chkAutoUpdate.Checked = _
                CBool(.intAutoUpdate)
1010:       chkPromptFolderPublish.Checked = _
                CBool(.intPromptFolderPublish)
1020:       chkUploadAttachments.Checked = _
                CBool(.intRetainAttachmentsInSharePoint)
1030:       chkUpdateExistingSharePointItem.Checked = _
                CBool(.intAllowUpdateToExistingSharePointItem)
1040:       chkRemoveAttachmentsFromOutlookItem.Checked = _
                CBool(.intRemoveAttachmentsFromOutlook)
1050:       ckhUploadEmails.Checked = _
                CBool(.intUploadOutlookItemAsMSG)
1060:       chkRetainEmbeddedImages.Checked = _
                CBool(.intRetainImagesInSharePoint)
1070:       chkEmbedCaseURL.Checked = _
                CBool(.intEmbedSharePointURLToOutlook)
1080:       chkDeleteSharePointCase.Checked = _
                CBool(.intDeleteSharePointItemWhenOutlookItemIsDeleted)
1090:       chkDeleteOutlookItem.Checked = _
                CBool(.intDeleteOutlookItem)
1100:       chkMarkCompleteToPublishedOutlookItem.Checked = _
                CBool(.intMarkComplete)
1110:       chkNotAllowRePublish.Checked = _
                CBool(.intDontAllowRepublish)
1120:       chkEmbedPublishedIDToOutlookItemSubject.Checked = _
                CBool(.intEmbedIDToSubject)

1250:       txtNotifyUsersOnNewMailPublished.Text = _
                .strNotifyTheseUsersOnNewMailPublished
1260:       chkNotifyUsersOnNewMailPublished.Checked = _
                CBool(.intNotifyTheseUsersOnNewMailPublished)
1270:       txtNotifyUsersOnNewMailPublished.Enabled = _
                chkNotifyUsersOnNewMailPublished.Checked
1280:       cmdNotifyUsersOnNewMailPublished.Enabled = _
                chkNotifyUsersOnNewMailPublished.Checked

1290:       txtNotifyUsersOnNewAppointmentPublished.Text = _
                .strNotifyTheseUsersOnNewAppointmentPublished
1300:       chkNotifyUsersOnNewAppointmentPublished.Checked = _
                CBool(.intNotifyTheseUsersOnNewAppointmentPublished)
1310:       txtNotifyUsersOnNewAppointmentPublished.Enabled = _
                chkNotifyUsersOnNewAppointmentPublished.Checked
1320:       cmdNotifyUsersOnNewAppointmentPublished.Enabled = _
                chkNotifyUsersOnNewAppointmentPublished.Checked

1330:       txtNotifyUsersOnNewTaskPublished.Text = _
                .strNotifyTheseUsersOnNewTaskPublished
1340:       chkNotifyUsersOnNewTaskPublished.Checked = _
                CBool(.intNotifyTheseUsersOnNewTaskPublished)
1350:       txtNotifyUsersOnNewTaskPublished.Enabled = _
                chkNotifyUsersOnNewTaskPublished.Checked
1360:       cmdNotifyUsersOnNewTaskPublished.Enabled = _
                chkNotifyUsersOnNewTaskPublished.Checked

1370:       txtNotifyUsersOnNewJournalPublished.Text = _
                .strNotifyTheseUsersOnNewJournalPublished
1380:       chkNotifyUsersOnNewJournalPublished.Checked = _
                CBool(.intNotifyTheseUsersOnNewJournalPublished)
1390:       cmdNotifyUsersOnNewJournalPublished.Enabled = _
                chkNotifyUsersOnNewJournalPublished.Checked
1400:       txtNotifyUsersOnNewJournalPublished.Enabled = _
                chkNotifyUsersOnNewJournalPublished.Checked

1410:       chkNotifyUsersOnNewContactPublished.Checked = _
                CBool(.intNotifyTheseUsersOnNewContactPublished)
1420:       txtNotifyUsersOnNewContactPublished.Text = _
                .strNotifyTheseUsersOnNewContactPublished
1430:       txtNotifyUsersOnNewContactPublished.Enabled = _
                chkNotifyUsersOnNewContactPublished.Checked
1440:       cmdNotifyUsersOnNewContactPublished.Enabled = _
                chkNotifyUsersOnNewContactPublished.Checked

1450:       On Error GoTo L0
1460:       With cboLangs
1470:           .Items.Add("English")
1480:           .Items.Add("Chinese")
1490:           .Items.Add("Danish")
1500:           .Items.Add("Dutch")
1510:           .Items.Add("Finnish")
1520:           .Items.Add("French")
1530:           .Items.Add("German")
1540:           .Items.Add("Greek")
1550:           .Items.Add("Italian")
1560:           .Items.Add("Japanese")
1570:           .Items.Add("Korean")
1580:           .Items.Add("Malay")
1590:           .Items.Add("Portuguese")
1600:           .Items.Add("Spanish")
1610:           .Items.Add("Swedish")
1620:           .Items.Add("Turkish")
1630:       End With
            ' The stored language may not match any of the sixteen entries just added, so errors
            ' from setting the combo text are suppressed and cleared. Resume Next stays in force
            ' until the end of the sub. A failure in the later assignment or in the two _Action
            ' calls is therefore skipped, not reported.
            On Error Resume Next
1640:       cboLangs.Text = .AppliedLanguage
1650:       Err.Clear()
1660:       chkDisplayEmailBeforeSending.Checked = _
                CBool(.intDisplayEmailBeforeSending)
1670:   End With
1680:   Call chkUploadAttachments_Action()
1690:   Call chkDeleteSharePointCase_Action()
1700:   Exit Sub
' Reached only through On Error GoTo L0; the Exit Sub above keeps normal flow out. The error
' object, Erl() and a context name go to the shared handler, and the sub then ends without
' resuming.
L0:
1710:   Call subGlobalErrorHandler(Err, Erl(), "fSettings.Form.Load", "")
    End Sub

    ''' <summary>
    ''' Writes each control back into the same field Load read it from, so every pair of assignments
    ''' must stay symmetric. CInt(True) gives -1 and CInt(False) gives 0; for example, a ticked
    ''' chkMarkCompleteToPublishedOutlookItem stores intMarkComplete = -1, which Load turns back
    ''' into True. If no move/copy option is checked, intMoveCopyProcessedItemsTo keeps its previous
    ''' value. Folder paths and notification lists are saved even while their textboxes are
    ''' disabled.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
10:     On Error GoTo L0

20:     With mAddin.objTeamSettings

30:         .intHideProgressBar = _
                CInt(chkHideProgressDialog.Checked)
40:         .OpenPublishedItemInWebBrowser = _
                CInt(chkOpenItemAfterSuccessfulPublish.Checked)
50:         If optMoveToNone.Checked Then
60:             .intMoveCopyProcessedItemsTo = 0
70:         ElseIf optCopyToSubfolder.Checked Then
80:             .intMoveCopyProcessedItemsTo = 1
90:         ElseIf optMoveToSubfolder.Checked Then
100:            .intMoveCopyProcessedItemsTo = 2
110:        ElseIf optCopyToThisFolder.Checked Then
120:            .intMoveCopyProcessedItemsTo = 3
130:        ElseIf optMoveToThisFolder.Checked Then
140:            .intMoveCopyProcessedItemsTo = 4
150:        End If
160:        .strMoveProcessedItemsToFolderMail = _
                txtOwnFolderMail.Text
170:        .strMoveProcessedItemsToFolderAppointment = _
                txtOwnFolderAppointment.Text
180:        .strMoveProcessedItemsToFolderTask = _
                txtOwnFolderTask.Text
190:        .strMoveProcessedItemsToFolderJournal = _
                txtOwnFolderJournal.Text
200:        .strMoveProcessedItemsToFolderContact = _
                txtOwnFolderContact.Text

210:        .intDontAllowMultipleItems = _
                CInt(chkAllowMultipleItems.Checked)
220:        .intAutoUpdate = _
                CInt(chkAutoUpdate.Checked)
230:        .intPromptFolderPublish = _
                CInt(chkPromptFolderPublish.Checked)
240:        .intRetainAttachmentsInSharePoint = _
                CInt(chkUploadAttachments.Checked)
250:        .intAllowUpdateToExistingSharePointItem = _
                CInt(chkUpdateExistingSharePointItem.Checked)
260:        .intRemoveAttachmentsFromOutlook = _
                CInt(chkRemoveAttachmentsFromOutlookItem.Checked)
270:        .intUploadOutlookItemAsMSG = _
                CInt(ckhUploadEmails.Checked)
280:        .intRetainImagesInSharePoint = _
                CInt(chkRetainEmbeddedImages.Checked)
290:        .intEmbedSharePointURLToOutlook = _
                CInt(chkEmbedCaseURL.Checked)
300:        .intDeleteSharePointItemWhenOutlookItemIsDeleted = _
                CInt(chkDeleteSharePointCase.Checked)
310:        .intDeleteOutlookItem = _
                CInt(chkDeleteOutlookItem.Checked)
320:        .intMarkComplete = _
                CInt(chkMarkCompleteToPublishedOutlookItem.Checked)
330:        .intDontAllowRepublish = _
                CInt(chkNotAllowRePublish.Checked)
340:        .intEmbedIDToSubject = _
                CInt(chkEmbedPublishedIDToOutlookItemSubject.Checked)

470:        .intNotifyTheseUsersOnNewMailPublished = _
                CInt(chkNotifyUsersOnNewMailPublished.Checked)
480:        .strNotifyTheseUsersOnNewMailPublished = _
                txtNotifyUsersOnNewMailPublished.Text

490:        .intNotifyTheseUsersOnNewAppointmentPublished = _
                CInt(chkNotifyUsersOnNewAppointmentPublished.Checked)
500:        .strNotifyTheseUsersOnNewAppointmentPublished = _
                txtNotifyUsersOnNewAppointmentPublished.Text

510:        .intNotifyTheseUsersOnNewTaskPublished = _
                CInt(chkNotifyUsersOnNewTaskPublished.Checked)
520:        .strNotifyTheseUsersOnNewTaskPublished = _
                txtNotifyUsersOnNewTaskPublished.Text

530:        .intNotifyTheseUsersOnNewJournalPublished = _
                CInt(chkNotifyUsersOnNewJournalPublished.Checked)
540:        .strNotifyTheseUsersOnNewJournalPublished = _
                txtNotifyUsersOnNewJournalPublished.Text

550:        .intNotifyTheseUsersOnNewContactPublished = _
                CInt(chkNotifyUsersOnNewContactPublished.Checked)
560:        .strNotifyTheseUsersOnNewContactPublished = _
                txtNotifyUsersOnNewContactPublished.Text

570:        On Error Resume Next
580:        .AppliedLanguage = cboLangs.Text
590:        Err.Clear()
600:        .intDisplayEmailBeforeSending = _
                CInt(chkDisplayEmailBeforeSending.Checked)
610:    End With
        ' Persistence happens only after every field has been assigned. An error earlier in the
        ' sub jumps to L0, so nothing is written and the form stays open, although the fields
        ' assigned before the failure are already changed in memory.
        mAddin.objTeamSettings.WriteSettings()

620:    Me.Close()
630:    Exit Sub
' Reached only on error; WriteSettings and Me.Close are skipped, so the dialog remains open for
' another attempt or Cancel.
L0:
640:    Call subGlobalErrorHandler(Err, Erl(), "fSettings.cmdSave.Click", "")
    End Sub

    ''' <summary>
    ''' Despite its general name, this handles only the mail Browse button. It passes 0 to
    ''' PickOutlookFolder, while the other Browse buttons pass 1 to 4. Errors from the picker,
    ''' including those from a dismissed dialog, are cleared, so objFolder stays Nothing and the
    ''' textbox is left unchanged. Only a returned folder's FolderPath is copied into
    ''' txtOwnFolderMail.
    ''' </summary>
    Private Sub cmdBrowse_Click(sender As Object, e As EventArgs) Handles cmdBrowseMail.Click
10:     On Error GoTo L0

20:     Dim objFolder As Outlook.MAPIFolder
30:     On Error Resume Next
40:     objFolder = _
            mRedemption.PickOutlookFolder(Me, 0)
50:     Err.Clear()
60:     On Error GoTo L0
70:     If Not objFolder Is Nothing Then
80:         txtOwnFolderMail.Text = objFolder.FolderPath
90:     End If
100:    objFolder = Nothing
110:    Exit Sub
' Errors after the picker call, such as reading FolderPath, land here with this handler's context
' name.
L0:
120:    Call subGlobalErrorHandler(Err, Erl(), "Settings.cmdBrowse_Click", "")
    End Sub

    ''' <summary>
    ''' Any change to the "none" option disables the own-folder controls, because only the two "this
    ''' folder" options use a chosen folder.
    ''' </summary>
    Private Sub optMoveMailsToNone_CheckedChanged(sender As Object, e As EventArgs) Handles optMoveToNone.CheckedChanged
        ' Runs for both checking and unchecking this option, since the handler does not look at
        ' its own Checked value.
        EnableControls(False)
    End Sub

    ''' <summary>
    ''' The "move to this folder" option needs a target folder per item type, so the own-folder
    ''' textboxes and browse buttons are enabled.
    ''' </summary>
    Private Sub optMoveMailsToThisFolder_CheckedChanged(sender As Object, e As EventArgs) Handles optMoveToThisFolder.CheckedChanged
        ' Runs for both checking and unchecking this option, like every option handler in this
        ' form.
        EnableControls(True)
    End Sub

    ''' <summary>
    ''' Switches the five own-folder textboxes and their five browse buttons as one group, so they
    ''' are always enabled or disabled together. Load calls it once with False before choosing an
    ''' option, and again with True only for stored values 3 and 4. A stored value outside 0 to 4
    ''' checks no option and leaves the group disabled. Disabling affects only editing; the textbox
    ''' contents are still loaded and saved.
    ''' </summary>
    Private Sub EnableControls(blnENabled As Boolean)
        txtOwnFolderMail.Enabled = blnENabled
        txtOwnFolderAppointment.Enabled = blnENabled
        txtOwnFolderTask.Enabled = blnENabled
        txtOwnFolderJournal.Enabled = blnENabled
        txtOwnFolderContact.Enabled = blnENabled
        cmdBrowseMail.Enabled = blnENabled
        cmdBrowseAppointment.Enabled = blnENabled
        cmdBrowseTask.Enabled = blnENabled
        cmdBrowseJournal.Enabled = blnENabled
        cmdBrowseContact.Enabled = blnENabled
    End Sub

    ''' <summary>
    ''' Moving to a subfolder needs no chosen folder, so the own-folder group is disabled.
    ''' </summary>
    Private Sub optMoveMailsToSubfolder_CheckedChanged(sender As Object, e As EventArgs) Handles optMoveToSubfolder.CheckedChanged
        ' Same call as the "none" and "copy to subfolder" handlers; only options 3 and 4 enable
        ' the group.
        EnableControls(False)
    End Sub

    ''' <summary>
    ''' Appointment Browse button: it passes 1 to PickOutlookFolder and, only when a folder comes
    ''' back, writes its FolderPath to txtOwnFolderAppointment. Picker errors are cleared, so a
    ''' failed pick changes nothing.
    ''' </summary>
    Private Sub cmdBrowseAppointment_Click(sender As Object, _
            e As EventArgs) Handles cmdBrowseAppointment.Click

10:     On Error GoTo L0

20:     Dim objFolder As Outlook.MAPIFolder = Nothing
30:     On Error Resume Next
40:     objFolder = _
            mRedemption.PickOutlookFolder(Me, 1)
50:     Err.Clear()
60:     On Error GoTo L0
70:     If Not objFolder Is Nothing Then
80:         txtOwnFolderAppointment.Text = objFolder.FolderPath
90:     End If
100:    objFolder = Nothing
110:    Exit Sub
' Errors outside the guarded picker call are reported here under this handler's name.
L0:
120:    Call subGlobalErrorHandler(Err, Erl(), "Settings.cmdBrowseAppointment_Click", "")
    End Sub

    ''' <summary>
    ''' Task Browse button: it passes 3 to PickOutlookFolder and fills txtOwnFolderTask only when a
    ''' folder is returned. The number passed differs from the textbox order used elsewhere, so it
    ''' must be kept as written when editing.
    ''' </summary>
    Private Sub cmdBrowseTask_Click(sender As Object, e As EventArgs) Handles cmdBrowseTask.Click
10:     On Error GoTo L0

20:     Dim objFolder As Outlook.MAPIFolder = Nothing
30:     On Error Resume Next
40:     objFolder = _
            mRedemption.PickOutlookFolder(Me, 3)
50:     Err.Clear()
60:     On Error GoTo L0
70:     If Not objFolder Is Nothing Then
80:         txtOwnFolderTask.Text = objFolder.FolderPath
90:     End If
100:    objFolder = Nothing
110:    Exit Sub
' Errors outside the guarded picker call are reported here under this handler's name.
L0:
120:    Call subGlobalErrorHandler(Err, Erl(), "Settings.cmdBrowseTask_Click", "")
    End Sub

    ''' <summary>
    ''' Journal Browse button: it passes 4 to PickOutlookFolder and copies the chosen folder's path
    ''' into txtOwnFolderJournal. Picker errors are cleared and leave the textbox unchanged.
    ''' </summary>
    Private Sub cmdBrowseJournal_Click(sender As Object, e As EventArgs) Handles cmdBrowseJournal.Click
10:     On Error GoTo L0

20:     Dim objFolder As Outlook.MAPIFolder = Nothing
30:     On Error Resume Next
40:     objFolder = _
            mRedemption.PickOutlookFolder(Me, 4)
50:     Err.Clear()
60:     On Error GoTo L0
70:     If Not objFolder Is Nothing Then
80:         txtOwnFolderJournal.Text = objFolder.FolderPath
90:     End If
100:    objFolder = Nothing
110:    Exit Sub
' Errors outside the guarded picker call are reported here under this handler's name.
L0:
120:    Call subGlobalErrorHandler(Err, Erl(), "Settings.cmdBrowseJournal_Click", "")
    End Sub

    ''' <summary>
    ''' Contact Browse button: it passes 2 to PickOutlookFolder and copies the chosen folder's path
    ''' into txtOwnFolderContact. Picker errors are cleared and leave the textbox unchanged.
    ''' </summary>
    Private Sub cmdBrowseContact_Click(sender As Object, e As EventArgs) Handles cmdBrowseContact.Click

10:     On Error GoTo L0

20:     Dim objFolder As Outlook.MAPIFolder = Nothing
30:     On Error Resume Next
40:     objFolder = _
            mRedemption.PickOutlookFolder(Me, 2)
50:     Err.Clear()
60:     On Error GoTo L0
70:     If Not objFolder Is Nothing Then
80:         txtOwnFolderContact.Text = objFolder.FolderPath
90:     End If
100:    objFolder = Nothing
110:    Exit Sub
' Errors outside the guarded picker call are reported here under this handler's name.
L0:
120:    Call subGlobalErrorHandler(Err, Erl(), "Settings.cmdBrowseContact_Click", "")
    End Sub

    ''' <summary>
    ''' Copying to a subfolder needs no chosen folder, so the own-folder group is disabled.
    ''' </summary>
    Private Sub optCopyToSubfolder_CheckedChanged(sender As Object, e As EventArgs) Handles optCopyToSubfolder.CheckedChanged
        ' Runs on both check and uncheck of this option.
        EnableControls(False)
    End Sub

    ''' <summary>
    ''' Copying to a chosen folder needs the per-type folder paths, so the group is enabled; Load
    ''' does the same for stored value 3.
    ''' </summary>
    Private Sub optCopyToThisFolder_CheckedChanged(sender As Object, e As EventArgs) Handles optCopyToThisFolder.CheckedChanged
        ' Runs on both check and uncheck of this option.
        EnableControls(True)
    End Sub

    ''' <summary>
    ''' The mail recipient textbox and its Choose button are editable only while notification is
    ''' ticked. Load sets the same pair explicitly, because this event does not fire when the stored
    ''' value equals the designer default. The recipient text is saved whether or not the controls
    ''' are enabled.
    ''' </summary>
    Private Sub chkNotifyUsersOnNewMailPublished_CheckedChanged(sender As Object, e As EventArgs) Handles chkNotifyUsersOnNewMailPublished.CheckedChanged
        txtNotifyUsersOnNewMailPublished.Enabled = chkNotifyUsersOnNewMailPublished.Checked
        cmdNotifyUsersOnNewMailPublished.Enabled = chkNotifyUsersOnNewMailPublished.Checked
    End Sub

    ''' <summary>
    ''' Same pairing for appointments: the textbox and Choose button follow the checkbox, and the
    ''' list is kept when it is unticked.
    ''' </summary>
    Private Sub chkNotifyUsersOnNewAppointmentPublished_CheckedChanged(sender As Object, e As EventArgs) Handles chkNotifyUsersOnNewAppointmentPublished.CheckedChanged
        txtNotifyUsersOnNewAppointmentPublished.Enabled = chkNotifyUsersOnNewAppointmentPublished.Checked
        cmdNotifyUsersOnNewAppointmentPublished.Enabled = chkNotifyUsersOnNewAppointmentPublished.Checked
    End Sub

    ''' <summary>
    ''' Same pairing for tasks: the textbox and Choose button follow the checkbox.
    ''' </summary>
    Private Sub chkNotifyUsersOnNewTaskPublished_CheckedChanged(sender As Object, e As EventArgs) Handles chkNotifyUsersOnNewTaskPublished.CheckedChanged
        txtNotifyUsersOnNewTaskPublished.Enabled = chkNotifyUsersOnNewTaskPublished.Checked
        cmdNotifyUsersOnNewTaskPublished.Enabled = chkNotifyUsersOnNewTaskPublished.Checked
    End Sub

    ''' <summary>
    ''' Same pairing for journal items. Load sets these two controls in the reverse order, which has
    ''' no effect on the result.
    ''' </summary>
    Private Sub chkNotifyUsersOnNewJournalPublished_CheckedChanged(sender As Object, e As EventArgs) Handles chkNotifyUsersOnNewJournalPublished.CheckedChanged
        txtNotifyUsersOnNewJournalPublished.Enabled = chkNotifyUsersOnNewJournalPublished.Checked
        cmdNotifyUsersOnNewJournalPublished.Enabled = chkNotifyUsersOnNewJournalPublished.Checked
    End Sub

    ''' <summary>
    ''' Same pairing for contacts: the textbox and Choose button follow the checkbox.
    ''' </summary>
    Private Sub chkNotifyUsersOnNewContactPublished_CheckedChanged(sender As Object, e As EventArgs) Handles chkNotifyUsersOnNewContactPublished.CheckedChanged
        txtNotifyUsersOnNewContactPublished.Enabled = chkNotifyUsersOnNewContactPublished.Checked
        cmdNotifyUsersOnNewContactPublished.Enabled = chkNotifyUsersOnNewContactPublished.Checked
    End Sub

    ''' <summary>
    ''' Opens the address-list picker through mRedemption and appends the returned addresses to the
    ''' mail recipient list. The new text is joined with ";" only when the box already has content.
    ''' For example, "a@x" plus a pick of "b@x" gives "a@x;b@x", and an empty box simply receives
    ''' "b@x". Duplicates are not removed, so picking the same user twice adds the address twice.
    ''' </summary>
    Private Sub cmdNotifyUsersOnNewMailPublished_Click(sender As Object, e As EventArgs) Handles cmdNotifyUsersOnNewMailPublished.Click

10:     On Error GoTo L0
20:     Dim strEmail As String = ""
30:     Dim objContacts As cContacts = _
            CType(mRedemption.GetUsersFromGAL_RDO(False), cContacts)
        ' A Nothing result from the picker, for example when no selection is made, leaves the
        ' textbox untouched.
        If Not objContacts Is Nothing Then
            ' Emails() supplies the whole selection as one string; an empty string adds nothing
            ' and avoids a stray ";".
            strEmail = objContacts.Emails()
40:         If strEmail <> "" Then
50:             If txtNotifyUsersOnNewMailPublished.Text = "" Then
60:                 txtNotifyUsersOnNewMailPublished.Text = _
                        strEmail
70:             Else
80:                 txtNotifyUsersOnNewMailPublished.Text = _
                        txtNotifyUsersOnNewMailPublished.Text _
                            & ";" & strEmail
90:             End If
100:        End If
        End If
110:    Exit Sub
' Errors from the picker, the cast to cContacts or Emails() are reported here.
L0:
120:    Call subGlobalErrorHandler(Err, Erl(), "NewIssueForm.cmdNotifyUsersOnNewMailPublished_Click", "")
    End Sub

    ''' <summary>
    ''' Same append logic as the mail Choose button, applied to the appointment recipient list: ";"
    ''' is added only between existing text and the new addresses.
    ''' </summary>
    Private Sub cmdNotifyUsersOnNewAppointmentPublished_Click(sender As Object, e As EventArgs) Handles cmdNotifyUsersOnNewAppointmentPublished.Click

10:     On Error GoTo L0
20:     Dim strEmail As String = ""
40:     Dim objContacts As cContacts = _
            CType(mRedemption.GetUsersFromGAL_RDO(False), cContacts)
50:     If Not objContacts Is Nothing Then
60:         strEmail = objContacts.Emails()
70:         If strEmail <> "" Then
80:             If txtNotifyUsersOnNewAppointmentPublished.Text = "" Then
90:                 txtNotifyUsersOnNewAppointmentPublished.Text = _
                        strEmail
100:            Else
110:                txtNotifyUsersOnNewAppointmentPublished.Text = _
                        txtNotifyUsersOnNewAppointmentPublished.Text _
                            & ";" & strEmail
120:            End If
130:        End If
140:    End If
150:    Exit Sub
' Errors from the picker, the cast or Emails() are reported here.
L0:
160:    Call subGlobalErrorHandler(Err, Erl(), "NewIssueForm.cmdNotifyUsersOnNewAppointmentPublished_Click", "")
    End Sub

    ''' <summary>
    ''' Same append logic for the task recipient list; an empty pick or a Nothing result changes
    ''' nothing.
    ''' </summary>
    Private Sub cmdNotifyUsersOnNewTaskPublished_Click(sender As Object, e As EventArgs) Handles cmdNotifyUsersOnNewTaskPublished.Click

10:     On Error GoTo L0
20:     Dim strEmail As String = ""
30:     Dim objContacts As cContacts = _
            CType(mRedemption.GetUsersFromGAL_RDO(False), cContacts)
        ' Nothing from the picker skips the update.
        If Not objContacts Is Nothing Then
            ' Only a non-empty address string is appended.
            strEmail = objContacts.Emails()
40:         If strEmail <> "" Then
50:             If txtNotifyUsersOnNewTaskPublished.Text = "" Then
60:                 txtNotifyUsersOnNewTaskPublished.Text = _
                        strEmail
70:             Else
80:                 txtNotifyUsersOnNewTaskPublished.Text = _
                        txtNotifyUsersOnNewTaskPublished.Text _
                            & ";" & strEmail
90:             End If
            End If
100:    End If
110:    Exit Sub
' Errors from the picker, the cast or Emails() are reported here.
L0:
120:    Call subGlobalErrorHandler(Err, Erl(), "NewIssueForm.cmdNotifyUsersOnNewTaskPublished_Click", "")
    End Sub

    ''' <summary>
    ''' Same append logic for the journal recipient list, joined with ";" after any existing
    ''' addresses.
    ''' </summary>
    Private Sub cmdNotifyUsersOnNewJournalPublished_Click(sender As Object, e As EventArgs) Handles cmdNotifyUsersOnNewJournalPublished.Click
10:     On Error GoTo L0
20:     Dim strEmail As String = ""
40:     Dim objContacts As cContacts = _
            CType(mRedemption.GetUsersFromGAL_RDO(False), cContacts)
50:     If Not objContacts Is Nothing Then
60:         strEmail = objContacts.Emails()
70:         If strEmail <> "" Then
80:             If txtNotifyUsersOnNewJournalPublished.Text = "" Then
90:                 txtNotifyUsersOnNewJournalPublished.Text = _
                        strEmail
100:            Else
110:                txtNotifyUsersOnNewJournalPublished.Text = _
                        txtNotifyUsersOnNewJournalPublished.Text _
                            & ";" & strEmail
120:            End If
130:        End If
140:    End If
150:    Exit Sub
' Errors from the picker, the cast or Emails() are reported here.
L0:
160:    Call subGlobalErrorHandler(Err, Erl(), "NewIssueForm.cmdNotifyUsersOnNewJournalPublished_Click", "")
    End Sub

    ''' <summary>
    ''' Same append logic for the contact recipient list, joined with ";" after any existing
    ''' addresses.
    ''' </summary>
    Private Sub cmdNotifyUsersOnNewContactPublished_Click(sender As Object, e As EventArgs) Handles cmdNotifyUsersOnNewContactPublished.Click
10:     On Error GoTo L0
20:     Dim strEmail As String = ""
40:     Dim objContacts As cContacts = _
            CType(mRedemption.GetUsersFromGAL_RDO(False), cContacts)
50:     If Not objContacts Is Nothing Then
60:         strEmail = objContacts.Emails()
70:         If strEmail <> "" Then
80:             If txtNotifyUsersOnNewContactPublished.Text = "" Then
90:                 txtNotifyUsersOnNewContactPublished.Text = _
                        strEmail
100:            Else
110:                txtNotifyUsersOnNewContactPublished.Text = _
                        txtNotifyUsersOnNewContactPublished.Text _
                            & ";" & strEmail
120:            End If
130:        End If
140:    End If
150:    Exit Sub
' Errors from the picker, the cast or Emails() are reported here.
L0:
160:    Call subGlobalErrorHandler(Err, Erl(), "NewIssueForm.cmdNotifyUsersOnNewContactPublished_Click", "")
    End Sub

    ''' <summary>
    ''' Closes without touching mAddin.objTeamSettings. Edits exist only in the controls, so all of
    ''' them are discarded and nothing is written.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub chkDeleteSharePointCase_CheckedChanged(sender As Object, e As EventArgs) Handles chkDeleteSharePointCase.CheckedChanged
        ' Delegates to the shared routine so that user changes and Load apply the same rule.
        chkDeleteSharePointCase_Action()
    End Sub

    ''' <summary>
    ''' The option to delete the Outlook item can be changed only while deleting the SharePoint item
    ''' is ticked. Disabling does not clear its tick, and Save still stores
    ''' chkDeleteOutlookItem.Checked. Load calls this directly so the rule holds even when no
    ''' CheckedChanged event fired.
    ''' </summary>
    Private Sub chkDeleteSharePointCase_Action()
        If chkDeleteSharePointCase.Checked Then
            chkDeleteOutlookItem.Enabled = True
        Else
            chkDeleteOutlookItem.Enabled = False
        End If
    End Sub

    Private Sub chkUploadAttachments_CheckedChanged(sender As Object, e As EventArgs) Handles chkUploadAttachments.CheckedChanged
        ' Delegates to the shared routine used by Load.
        Call chkUploadAttachments_Action()
    End Sub

    ''' <summary>
    ''' Removing attachments from the Outlook item can be changed only while uploading attachments
    ''' is ticked. A disabled box keeps its tick, and Save still writes it to
    ''' intRemoveAttachmentsFromOutlook. Load calls this directly because setting Checked to its
    ''' existing value raises no event.
    ''' </summary>
    Private Sub chkUploadAttachments_Action()
        If chkUploadAttachments.Checked Then
            chkRemoveAttachmentsFromOutlookItem.Enabled = True
        Else
            chkRemoveAttachmentsFromOutlookItem.Enabled = False
        End If
    End Sub
End Class
