<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSettings))
        Me.tabMy = New System.Windows.Forms.TabControl
        Me.tpGeneral = New System.Windows.Forms.TabPage
        Me.chkAutoUpdate = New System.Windows.Forms.CheckBox
        Me.chkRetainEmbeddedImages = New System.Windows.Forms.CheckBox
        Me.chkUploadAttachments = New System.Windows.Forms.CheckBox
        Me.ckhUploadEmails = New System.Windows.Forms.CheckBox
        Me.lblAttachments = New System.Windows.Forms.Label
        Me.chkRemoveAttachmentsFromOutlookItem = New System.Windows.Forms.CheckBox
        Me.chkPromptFolderPublish = New System.Windows.Forms.CheckBox
        Me.chkHideProgressDialog = New System.Windows.Forms.CheckBox
        Me.chkOpenItemAfterSuccessfulPublish = New System.Windows.Forms.CheckBox
        Me.chkAllowMultipleItems = New System.Windows.Forms.CheckBox
        Me.lblMultipleItemsWarning = New System.Windows.Forms.Label
        Me.tpAutomations = New System.Windows.Forms.TabPage
        Me.chkEmbedPublishedIDToOutlookItemSubject = New System.Windows.Forms.CheckBox
        Me.chkNotAllowRePublish = New System.Windows.Forms.CheckBox
        Me.chkMarkCompleteToPublishedOutlookItem = New System.Windows.Forms.CheckBox
        Me.chkUpdateExistingSharePointItem = New System.Windows.Forms.CheckBox
        Me.chkDeleteSharePointCase = New System.Windows.Forms.CheckBox
        Me.chkDeleteOutlookItem = New System.Windows.Forms.CheckBox
        Me.chkEmbedCaseURL = New System.Windows.Forms.CheckBox
        Me.tpUI = New System.Windows.Forms.TabPage
        Me.cboLangs = New System.Windows.Forms.ComboBox
        Me.lblSelectLang = New System.Windows.Forms.Label
        Me.lblRibbonRestartRequired = New System.Windows.Forms.Label
        Me.tpOthers = New System.Windows.Forms.TabPage
        Me.optCopyToThisFolder = New System.Windows.Forms.RadioButton
        Me.optCopyToSubfolder = New System.Windows.Forms.RadioButton
        Me.lblContactItems = New System.Windows.Forms.Label
        Me.cmdBrowseContact = New System.Windows.Forms.Button
        Me.txtOwnFolderContact = New System.Windows.Forms.TextBox
        Me.lblJournalItems = New System.Windows.Forms.Label
        Me.cmdBrowseJournal = New System.Windows.Forms.Button
        Me.txtOwnFolderJournal = New System.Windows.Forms.TextBox
        Me.lblForTaskItems = New System.Windows.Forms.Label
        Me.cmdBrowseTask = New System.Windows.Forms.Button
        Me.txtOwnFolderTask = New System.Windows.Forms.TextBox
        Me.lblForAppointmentItems = New System.Windows.Forms.Label
        Me.lblProcessedEmailsDesc = New System.Windows.Forms.Label
        Me.cmdBrowseAppointment = New System.Windows.Forms.Button
        Me.txtOwnFolderAppointment = New System.Windows.Forms.TextBox
        Me.optMoveToNone = New System.Windows.Forms.RadioButton
        Me.lblForMailItems = New System.Windows.Forms.Label
        Me.optMoveToSubfolder = New System.Windows.Forms.RadioButton
        Me.cmdBrowseMail = New System.Windows.Forms.Button
        Me.optMoveToThisFolder = New System.Windows.Forms.RadioButton
        Me.txtOwnFolderMail = New System.Windows.Forms.TextBox
        Me.tpNotifications = New System.Windows.Forms.TabPage
        Me.chkDisplayEmailBeforeSending = New System.Windows.Forms.CheckBox
        Me.cmdNotifyUsersOnNewContactPublished = New System.Windows.Forms.Button
        Me.txtNotifyUsersOnNewContactPublished = New System.Windows.Forms.TextBox
        Me.chkNotifyUsersOnNewContactPublished = New System.Windows.Forms.CheckBox
        Me.cmdNotifyUsersOnNewJournalPublished = New System.Windows.Forms.Button
        Me.txtNotifyUsersOnNewJournalPublished = New System.Windows.Forms.TextBox
        Me.chkNotifyUsersOnNewJournalPublished = New System.Windows.Forms.CheckBox
        Me.cmdNotifyUsersOnNewTaskPublished = New System.Windows.Forms.Button
        Me.txtNotifyUsersOnNewTaskPublished = New System.Windows.Forms.TextBox
        Me.chkNotifyUsersOnNewTaskPublished = New System.Windows.Forms.CheckBox
        Me.cmdNotifyUsersOnNewAppointmentPublished = New System.Windows.Forms.Button
        Me.txtNotifyUsersOnNewAppointmentPublished = New System.Windows.Forms.TextBox
        Me.chkNotifyUsersOnNewAppointmentPublished = New System.Windows.Forms.CheckBox
        Me.cmdNotifyUsersOnNewMailPublished = New System.Windows.Forms.Button
        Me.txtNotifyUsersOnNewMailPublished = New System.Windows.Forms.TextBox
        Me.chkNotifyUsersOnNewMailPublished = New System.Windows.Forms.CheckBox
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.tabMy.SuspendLayout()
        Me.tpGeneral.SuspendLayout()
        Me.tpAutomations.SuspendLayout()
        Me.tpUI.SuspendLayout()
        Me.tpOthers.SuspendLayout()
        Me.tpNotifications.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabMy
        '
        Me.tabMy.Controls.Add(Me.tpGeneral)
        Me.tabMy.Controls.Add(Me.tpAutomations)
        Me.tabMy.Controls.Add(Me.tpUI)
        Me.tabMy.Controls.Add(Me.tpOthers)
        Me.tabMy.Controls.Add(Me.tpNotifications)
        Me.tabMy.Location = New System.Drawing.Point(12, 12)
        Me.tabMy.Name = "tabMy"
        Me.tabMy.SelectedIndex = 0
        Me.tabMy.Size = New System.Drawing.Size(666, 440)
        Me.tabMy.TabIndex = 0
        '
        'tpGeneral
        '
        Me.tpGeneral.Controls.Add(Me.chkAutoUpdate)
        Me.tpGeneral.Controls.Add(Me.chkRetainEmbeddedImages)
        Me.tpGeneral.Controls.Add(Me.chkUploadAttachments)
        Me.tpGeneral.Controls.Add(Me.ckhUploadEmails)
        Me.tpGeneral.Controls.Add(Me.lblAttachments)
        Me.tpGeneral.Controls.Add(Me.chkRemoveAttachmentsFromOutlookItem)
        Me.tpGeneral.Controls.Add(Me.chkPromptFolderPublish)
        Me.tpGeneral.Controls.Add(Me.chkHideProgressDialog)
        Me.tpGeneral.Controls.Add(Me.chkOpenItemAfterSuccessfulPublish)
        Me.tpGeneral.Controls.Add(Me.chkAllowMultipleItems)
        Me.tpGeneral.Controls.Add(Me.lblMultipleItemsWarning)
        Me.tpGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tpGeneral.Name = "tpGeneral"
        Me.tpGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.tpGeneral.Size = New System.Drawing.Size(658, 414)
        Me.tpGeneral.TabIndex = 0
        Me.tpGeneral.Text = "General"
        Me.tpGeneral.UseVisualStyleBackColor = True
        '
        'chkAutoUpdate
        '
        Me.chkAutoUpdate.Location = New System.Drawing.Point(7, 137)
        Me.chkAutoUpdate.Name = "chkAutoUpdate"
        Me.chkAutoUpdate.Size = New System.Drawing.Size(614, 18)
        Me.chkAutoUpdate.TabIndex = 5
        Me.chkAutoUpdate.Text = "Auto-check of new version from www.peldenor.com and offer to install if a new" & _
            " version is available"
        Me.chkAutoUpdate.UseVisualStyleBackColor = True
        '
        'chkRetainEmbeddedImages
        '
        Me.chkRetainEmbeddedImages.AutoSize = True
        Me.chkRetainEmbeddedImages.Location = New System.Drawing.Point(10, 289)
        Me.chkRetainEmbeddedImages.Name = "chkRetainEmbeddedImages"
        Me.chkRetainEmbeddedImages.Size = New System.Drawing.Size(234, 17)
        Me.chkRetainEmbeddedImages.TabIndex = 10
        Me.chkRetainEmbeddedImages.Text = "Retain embedded images in SharePoint item"
        Me.chkRetainEmbeddedImages.UseVisualStyleBackColor = True
        '
        'chkUploadAttachments
        '
        Me.chkUploadAttachments.AutoSize = True
        Me.chkUploadAttachments.Location = New System.Drawing.Point(11, 220)
        Me.chkUploadAttachments.Name = "chkUploadAttachments"
        Me.chkUploadAttachments.Size = New System.Drawing.Size(207, 17)
        Me.chkUploadAttachments.TabIndex = 7
        Me.chkUploadAttachments.Text = "Retain attachments in SharePoint Item"
        Me.chkUploadAttachments.UseVisualStyleBackColor = True
        '
        'ckhUploadEmails
        '
        Me.ckhUploadEmails.AutoSize = True
        Me.ckhUploadEmails.Location = New System.Drawing.Point(10, 266)
        Me.ckhUploadEmails.Name = "ckhUploadEmails"
        Me.ckhUploadEmails.Size = New System.Drawing.Size(235, 17)
        Me.ckhUploadEmails.TabIndex = 9
        Me.ckhUploadEmails.Text = "Upload Outlook item as MSG file attachment"
        Me.ckhUploadEmails.UseVisualStyleBackColor = True
        '
        'lblAttachments
        '
        Me.lblAttachments.AutoSize = True
        Me.lblAttachments.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAttachments.Location = New System.Drawing.Point(6, 193)
        Me.lblAttachments.Name = "lblAttachments"
        Me.lblAttachments.Size = New System.Drawing.Size(66, 13)
        Me.lblAttachments.TabIndex = 6
        Me.lblAttachments.Text = "Attachments"
        '
        'chkRemoveAttachmentsFromOutlookItem
        '
        Me.chkRemoveAttachmentsFromOutlookItem.AutoSize = True
        Me.chkRemoveAttachmentsFromOutlookItem.Location = New System.Drawing.Point(34, 243)
        Me.chkRemoveAttachmentsFromOutlookItem.Name = "chkRemoveAttachmentsFromOutlookItem"
        Me.chkRemoveAttachmentsFromOutlookItem.Size = New System.Drawing.Size(264, 17)
        Me.chkRemoveAttachmentsFromOutlookItem.TabIndex = 8
        Me.chkRemoveAttachmentsFromOutlookItem.Text = "Remove attachments from processed Outlook item"
        Me.chkRemoveAttachmentsFromOutlookItem.UseVisualStyleBackColor = True
        '
        'chkPromptFolderPublish
        '
        Me.chkPromptFolderPublish.Location = New System.Drawing.Point(7, 113)
        Me.chkPromptFolderPublish.Name = "chkPromptFolderPublish"
        Me.chkPromptFolderPublish.Size = New System.Drawing.Size(645, 18)
        Me.chkPromptFolderPublish.TabIndex = 4
        Me.chkPromptFolderPublish.Text = "When publishing the whole contents of a folder, prompt me for confirmation to go " & _
            "ahead"
        Me.chkPromptFolderPublish.UseVisualStyleBackColor = True
        '
        'chkHideProgressDialog
        '
        Me.chkHideProgressDialog.Location = New System.Drawing.Point(6, 6)
        Me.chkHideProgressDialog.Name = "chkHideProgressDialog"
        Me.chkHideProgressDialog.Size = New System.Drawing.Size(646, 18)
        Me.chkHideProgressDialog.TabIndex = 0
        Me.chkHideProgressDialog.Text = "Hide progress dialog shown in SharePoint Upload"
        Me.chkHideProgressDialog.UseVisualStyleBackColor = True
        '
        'chkOpenItemAfterSuccessfulPublish
        '
        Me.chkOpenItemAfterSuccessfulPublish.Location = New System.Drawing.Point(6, 30)
        Me.chkOpenItemAfterSuccessfulPublish.Name = "chkOpenItemAfterSuccessfulPublish"
        Me.chkOpenItemAfterSuccessfulPublish.Size = New System.Drawing.Size(646, 18)
        Me.chkOpenItemAfterSuccessfulPublish.TabIndex = 1
        Me.chkOpenItemAfterSuccessfulPublish.Text = "Open the newly published SharePoint item in a web browser"
        Me.chkOpenItemAfterSuccessfulPublish.UseVisualStyleBackColor = True
        '
        'chkAllowMultipleItems
        '
        Me.chkAllowMultipleItems.Location = New System.Drawing.Point(7, 53)
        Me.chkAllowMultipleItems.Name = "chkAllowMultipleItems"
        Me.chkAllowMultipleItems.Size = New System.Drawing.Size(645, 18)
        Me.chkAllowMultipleItems.TabIndex = 2
        Me.chkAllowMultipleItems.Text = "Don't allow multiple Outlook items for publishing"
        Me.chkAllowMultipleItems.UseVisualStyleBackColor = True
        '
        'lblMultipleItemsWarning
        '
        Me.lblMultipleItemsWarning.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMultipleItemsWarning.Location = New System.Drawing.Point(28, 74)
        Me.lblMultipleItemsWarning.Name = "lblMultipleItemsWarning"
        Me.lblMultipleItemsWarning.Size = New System.Drawing.Size(624, 36)
        Me.lblMultipleItemsWarning.TabIndex = 3
        Me.lblMultipleItemsWarning.Text = "If unchecked, only the first item of the multiple selected Outlook item would be " & _
            "published to SharePoint"
        '
        'tpAutomations
        '
        Me.tpAutomations.Controls.Add(Me.chkEmbedPublishedIDToOutlookItemSubject)
        Me.tpAutomations.Controls.Add(Me.chkNotAllowRePublish)
        Me.tpAutomations.Controls.Add(Me.chkMarkCompleteToPublishedOutlookItem)
        Me.tpAutomations.Controls.Add(Me.chkUpdateExistingSharePointItem)
        Me.tpAutomations.Controls.Add(Me.chkDeleteSharePointCase)
        Me.tpAutomations.Controls.Add(Me.chkDeleteOutlookItem)
        Me.tpAutomations.Controls.Add(Me.chkEmbedCaseURL)
        Me.tpAutomations.Location = New System.Drawing.Point(4, 22)
        Me.tpAutomations.Name = "tpAutomations"
        Me.tpAutomations.Padding = New System.Windows.Forms.Padding(3)
        Me.tpAutomations.Size = New System.Drawing.Size(658, 414)
        Me.tpAutomations.TabIndex = 5
        Me.tpAutomations.Text = "Automation"
        Me.tpAutomations.UseVisualStyleBackColor = True
        '
        'chkEmbedPublishedIDToOutlookItemSubject
        '
        Me.chkEmbedPublishedIDToOutlookItemSubject.AutoSize = True
        Me.chkEmbedPublishedIDToOutlookItemSubject.Location = New System.Drawing.Point(6, 52)
        Me.chkEmbedPublishedIDToOutlookItemSubject.Name = "chkEmbedPublishedIDToOutlookItemSubject"
        Me.chkEmbedPublishedIDToOutlookItemSubject.Size = New System.Drawing.Size(444, 17)
        Me.chkEmbedPublishedIDToOutlookItemSubject.TabIndex = 2
        Me.chkEmbedPublishedIDToOutlookItemSubject.Text = "Embed the published SharePoint item ID in the corresponding subject of the Outlook" & _
            " item"
        Me.chkEmbedPublishedIDToOutlookItemSubject.UseVisualStyleBackColor = True
        '
        'chkNotAllowRePublish
        '
        Me.chkNotAllowRePublish.AutoSize = True
        Me.chkNotAllowRePublish.Location = New System.Drawing.Point(6, 98)
        Me.chkNotAllowRePublish.Name = "chkNotAllowRePublish"
        Me.chkNotAllowRePublish.Size = New System.Drawing.Size(312, 17)
        Me.chkNotAllowRePublish.TabIndex = 4
        Me.chkNotAllowRePublish.Text = "Do not allow re-publishing of already published Outlook Items"
        Me.chkNotAllowRePublish.UseVisualStyleBackColor = True
        '
        'chkMarkCompleteToPublishedOutlookItem
        '
        Me.chkMarkCompleteToPublishedOutlookItem.AutoSize = True
        Me.chkMarkCompleteToPublishedOutlookItem.Location = New System.Drawing.Point(6, 75)
        Me.chkMarkCompleteToPublishedOutlookItem.Name = "chkMarkCompleteToPublishedOutlookItem"
        Me.chkMarkCompleteToPublishedOutlookItem.Size = New System.Drawing.Size(241, 17)
        Me.chkMarkCompleteToPublishedOutlookItem.TabIndex = 3
        Me.chkMarkCompleteToPublishedOutlookItem.Text = "Mark Complete to published Outlook mail Item"
        Me.chkMarkCompleteToPublishedOutlookItem.UseVisualStyleBackColor = True
        '
        'chkUpdateExistingSharePointItem
        '
        Me.chkUpdateExistingSharePointItem.AutoSize = True
        Me.chkUpdateExistingSharePointItem.Location = New System.Drawing.Point(6, 6)
        Me.chkUpdateExistingSharePointItem.Name = "chkUpdateExistingSharePointItem"
        Me.chkUpdateExistingSharePointItem.Size = New System.Drawing.Size(264, 17)
        Me.chkUpdateExistingSharePointItem.TabIndex = 0
        Me.chkUpdateExistingSharePointItem.Text = "Allow update to existing/published SharePoint item"
        Me.chkUpdateExistingSharePointItem.UseVisualStyleBackColor = True
        '
        'chkDeleteSharePointCase
        '
        Me.chkDeleteSharePointCase.AutoSize = True
        Me.chkDeleteSharePointCase.Location = New System.Drawing.Point(6, 123)
        Me.chkDeleteSharePointCase.Name = "chkDeleteSharePointCase"
        Me.chkDeleteSharePointCase.Size = New System.Drawing.Size(300, 17)
        Me.chkDeleteSharePointCase.TabIndex = 5
        Me.chkDeleteSharePointCase.Text = "Allow removal of published SharePoint list item via Outlook"
        Me.chkDeleteSharePointCase.UseVisualStyleBackColor = True
        '
        'chkDeleteOutlookItem
        '
        Me.chkDeleteOutlookItem.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkDeleteOutlookItem.Location = New System.Drawing.Point(29, 146)
        Me.chkDeleteOutlookItem.Name = "chkDeleteOutlookItem"
        Me.chkDeleteOutlookItem.Size = New System.Drawing.Size(612, 41)
        Me.chkDeleteOutlookItem.TabIndex = 6
        Me.chkDeleteOutlookItem.Text = "Delete the Outlook item after successful removal of the published SharePoint item" & _
            ""
        Me.chkDeleteOutlookItem.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkDeleteOutlookItem.UseVisualStyleBackColor = True
        '
        'chkEmbedCaseURL
        '
        Me.chkEmbedCaseURL.AutoSize = True
        Me.chkEmbedCaseURL.Location = New System.Drawing.Point(6, 29)
        Me.chkEmbedCaseURL.Name = "chkEmbedCaseURL"
        Me.chkEmbedCaseURL.Size = New System.Drawing.Size(384, 17)
        Me.chkEmbedCaseURL.TabIndex = 1
        Me.chkEmbedCaseURL.Text = "Embed shortcut to the SharePoint item URL into the processed Outlook item"
        Me.chkEmbedCaseURL.UseVisualStyleBackColor = True
        '
        'tpUI
        '
        Me.tpUI.Controls.Add(Me.cboLangs)
        Me.tpUI.Controls.Add(Me.lblSelectLang)
        Me.tpUI.Controls.Add(Me.lblRibbonRestartRequired)
        Me.tpUI.Location = New System.Drawing.Point(4, 22)
        Me.tpUI.Name = "tpUI"
        Me.tpUI.Padding = New System.Windows.Forms.Padding(3)
        Me.tpUI.Size = New System.Drawing.Size(658, 414)
        Me.tpUI.TabIndex = 2
        Me.tpUI.Text = "User Interface"
        Me.tpUI.UseVisualStyleBackColor = True
        '
        'cboLangs
        '
        Me.cboLangs.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboLangs.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboLangs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLangs.FormattingEnabled = True
        Me.cboLangs.Location = New System.Drawing.Point(9, 35)
        Me.cboLangs.Name = "cboLangs"
        Me.cboLangs.Size = New System.Drawing.Size(239, 21)
        Me.cboLangs.TabIndex = 1
        '
        'lblSelectLang
        '
        Me.lblSelectLang.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectLang.Location = New System.Drawing.Point(6, 14)
        Me.lblSelectLang.Name = "lblSelectLang"
        Me.lblSelectLang.Size = New System.Drawing.Size(621, 18)
        Me.lblSelectLang.TabIndex = 0
        Me.lblSelectLang.Text = "Select a Language"
        Me.lblSelectLang.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRibbonRestartRequired
        '
        Me.lblRibbonRestartRequired.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRibbonRestartRequired.Location = New System.Drawing.Point(15, 134)
        Me.lblRibbonRestartRequired.Name = "lblRibbonRestartRequired"
        Me.lblRibbonRestartRequired.Size = New System.Drawing.Size(623, 88)
        Me.lblRibbonRestartRequired.TabIndex = 2
        Me.lblRibbonRestartRequired.Text = "Please note that changes in these ribbon settings would be applied only after Out" & _
            "look restart"
        Me.lblRibbonRestartRequired.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tpOthers
        '
        Me.tpOthers.Controls.Add(Me.optCopyToThisFolder)
        Me.tpOthers.Controls.Add(Me.optCopyToSubfolder)
        Me.tpOthers.Controls.Add(Me.lblContactItems)
        Me.tpOthers.Controls.Add(Me.cmdBrowseContact)
        Me.tpOthers.Controls.Add(Me.txtOwnFolderContact)
        Me.tpOthers.Controls.Add(Me.lblJournalItems)
        Me.tpOthers.Controls.Add(Me.cmdBrowseJournal)
        Me.tpOthers.Controls.Add(Me.txtOwnFolderJournal)
        Me.tpOthers.Controls.Add(Me.lblForTaskItems)
        Me.tpOthers.Controls.Add(Me.cmdBrowseTask)
        Me.tpOthers.Controls.Add(Me.txtOwnFolderTask)
        Me.tpOthers.Controls.Add(Me.lblForAppointmentItems)
        Me.tpOthers.Controls.Add(Me.lblProcessedEmailsDesc)
        Me.tpOthers.Controls.Add(Me.cmdBrowseAppointment)
        Me.tpOthers.Controls.Add(Me.txtOwnFolderAppointment)
        Me.tpOthers.Controls.Add(Me.optMoveToNone)
        Me.tpOthers.Controls.Add(Me.lblForMailItems)
        Me.tpOthers.Controls.Add(Me.optMoveToSubfolder)
        Me.tpOthers.Controls.Add(Me.cmdBrowseMail)
        Me.tpOthers.Controls.Add(Me.optMoveToThisFolder)
        Me.tpOthers.Controls.Add(Me.txtOwnFolderMail)
        Me.tpOthers.Location = New System.Drawing.Point(4, 22)
        Me.tpOthers.Name = "tpOthers"
        Me.tpOthers.Padding = New System.Windows.Forms.Padding(3)
        Me.tpOthers.Size = New System.Drawing.Size(658, 414)
        Me.tpOthers.TabIndex = 3
        Me.tpOthers.Text = "Post-Processing"
        Me.tpOthers.UseVisualStyleBackColor = True
        '
        'optCopyToThisFolder
        '
        Me.optCopyToThisFolder.AutoSize = True
        Me.optCopyToThisFolder.Location = New System.Drawing.Point(9, 100)
        Me.optCopyToThisFolder.Name = "optCopyToThisFolder"
        Me.optCopyToThisFolder.Size = New System.Drawing.Size(195, 17)
        Me.optCopyToThisFolder.TabIndex = 4
        Me.optCopyToThisFolder.Text = "Copy to the following Outlook folder "
        Me.optCopyToThisFolder.UseVisualStyleBackColor = True
        '
        'optCopyToSubfolder
        '
        Me.optCopyToSubfolder.AutoSize = True
        Me.optCopyToSubfolder.Location = New System.Drawing.Point(9, 54)
        Me.optCopyToSubfolder.Name = "optCopyToSubfolder"
        Me.optCopyToSubfolder.Size = New System.Drawing.Size(270, 17)
        Me.optCopyToSubfolder.TabIndex = 2
        Me.optCopyToSubfolder.Text = "Copy to 'Published' subfolder within the parent folder"
        Me.optCopyToSubfolder.UseVisualStyleBackColor = True
        '
        'lblContactItems
        '
        Me.lblContactItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContactItems.Location = New System.Drawing.Point(35, 334)
        Me.lblContactItems.Name = "lblContactItems"
        Me.lblContactItems.Size = New System.Drawing.Size(464, 19)
        Me.lblContactItems.TabIndex = 18
        Me.lblContactItems.Text = "For Contact Items"
        Me.lblContactItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdBrowseContact
        '
        Me.cmdBrowseContact.Image = CType(resources.GetObject("cmdBrowseContact.Image"), System.Drawing.Image)
        Me.cmdBrowseContact.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdBrowseContact.Location = New System.Drawing.Point(505, 352)
        Me.cmdBrowseContact.Name = "cmdBrowseContact"
        Me.cmdBrowseContact.Size = New System.Drawing.Size(147, 26)
        Me.cmdBrowseContact.TabIndex = 20
        Me.cmdBrowseContact.Text = "Browse..."
        Me.cmdBrowseContact.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdBrowseContact.UseVisualStyleBackColor = True
        '
        'txtOwnFolderContact
        '
        Me.txtOwnFolderContact.BackColor = System.Drawing.Color.AliceBlue
        Me.txtOwnFolderContact.Location = New System.Drawing.Point(38, 356)
        Me.txtOwnFolderContact.Name = "txtOwnFolderContact"
        Me.txtOwnFolderContact.ReadOnly = True
        Me.txtOwnFolderContact.Size = New System.Drawing.Size(461, 20)
        Me.txtOwnFolderContact.TabIndex = 19
        '
        'lblJournalItems
        '
        Me.lblJournalItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJournalItems.Location = New System.Drawing.Point(35, 280)
        Me.lblJournalItems.Name = "lblJournalItems"
        Me.lblJournalItems.Size = New System.Drawing.Size(464, 19)
        Me.lblJournalItems.TabIndex = 15
        Me.lblJournalItems.Text = "For Jounal Items"
        Me.lblJournalItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdBrowseJournal
        '
        Me.cmdBrowseJournal.Image = CType(resources.GetObject("cmdBrowseJournal.Image"), System.Drawing.Image)
        Me.cmdBrowseJournal.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdBrowseJournal.Location = New System.Drawing.Point(505, 298)
        Me.cmdBrowseJournal.Name = "cmdBrowseJournal"
        Me.cmdBrowseJournal.Size = New System.Drawing.Size(147, 26)
        Me.cmdBrowseJournal.TabIndex = 17
        Me.cmdBrowseJournal.Text = "Browse..."
        Me.cmdBrowseJournal.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdBrowseJournal.UseVisualStyleBackColor = True
        '
        'txtOwnFolderJournal
        '
        Me.txtOwnFolderJournal.BackColor = System.Drawing.Color.AliceBlue
        Me.txtOwnFolderJournal.Location = New System.Drawing.Point(38, 302)
        Me.txtOwnFolderJournal.Name = "txtOwnFolderJournal"
        Me.txtOwnFolderJournal.ReadOnly = True
        Me.txtOwnFolderJournal.Size = New System.Drawing.Size(461, 20)
        Me.txtOwnFolderJournal.TabIndex = 16
        '
        'lblForTaskItems
        '
        Me.lblForTaskItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblForTaskItems.Location = New System.Drawing.Point(35, 227)
        Me.lblForTaskItems.Name = "lblForTaskItems"
        Me.lblForTaskItems.Size = New System.Drawing.Size(464, 19)
        Me.lblForTaskItems.TabIndex = 12
        Me.lblForTaskItems.Text = "For Task Items"
        Me.lblForTaskItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdBrowseTask
        '
        Me.cmdBrowseTask.Image = CType(resources.GetObject("cmdBrowseTask.Image"), System.Drawing.Image)
        Me.cmdBrowseTask.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdBrowseTask.Location = New System.Drawing.Point(505, 245)
        Me.cmdBrowseTask.Name = "cmdBrowseTask"
        Me.cmdBrowseTask.Size = New System.Drawing.Size(147, 26)
        Me.cmdBrowseTask.TabIndex = 14
        Me.cmdBrowseTask.Text = "Browse..."
        Me.cmdBrowseTask.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdBrowseTask.UseVisualStyleBackColor = True
        '
        'txtOwnFolderTask
        '
        Me.txtOwnFolderTask.BackColor = System.Drawing.Color.AliceBlue
        Me.txtOwnFolderTask.Location = New System.Drawing.Point(35, 249)
        Me.txtOwnFolderTask.Name = "txtOwnFolderTask"
        Me.txtOwnFolderTask.ReadOnly = True
        Me.txtOwnFolderTask.Size = New System.Drawing.Size(464, 20)
        Me.txtOwnFolderTask.TabIndex = 13
        '
        'lblForAppointmentItems
        '
        Me.lblForAppointmentItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblForAppointmentItems.Location = New System.Drawing.Point(35, 177)
        Me.lblForAppointmentItems.Name = "lblForAppointmentItems"
        Me.lblForAppointmentItems.Size = New System.Drawing.Size(464, 19)
        Me.lblForAppointmentItems.TabIndex = 9
        Me.lblForAppointmentItems.Text = "For Appointment Items"
        Me.lblForAppointmentItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProcessedEmailsDesc
        '
        Me.lblProcessedEmailsDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProcessedEmailsDesc.Location = New System.Drawing.Point(6, 12)
        Me.lblProcessedEmailsDesc.Name = "lblProcessedEmailsDesc"
        Me.lblProcessedEmailsDesc.Size = New System.Drawing.Size(646, 16)
        Me.lblProcessedEmailsDesc.TabIndex = 0
        Me.lblProcessedEmailsDesc.Text = "What do you want to do with the processed Outlook items?"
        '
        'cmdBrowseAppointment
        '
        Me.cmdBrowseAppointment.Image = CType(resources.GetObject("cmdBrowseAppointment.Image"), System.Drawing.Image)
        Me.cmdBrowseAppointment.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdBrowseAppointment.Location = New System.Drawing.Point(505, 195)
        Me.cmdBrowseAppointment.Name = "cmdBrowseAppointment"
        Me.cmdBrowseAppointment.Size = New System.Drawing.Size(147, 26)
        Me.cmdBrowseAppointment.TabIndex = 11
        Me.cmdBrowseAppointment.Text = "Browse..."
        Me.cmdBrowseAppointment.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdBrowseAppointment.UseVisualStyleBackColor = True
        '
        'txtOwnFolderAppointment
        '
        Me.txtOwnFolderAppointment.BackColor = System.Drawing.Color.AliceBlue
        Me.txtOwnFolderAppointment.Location = New System.Drawing.Point(35, 199)
        Me.txtOwnFolderAppointment.Name = "txtOwnFolderAppointment"
        Me.txtOwnFolderAppointment.ReadOnly = True
        Me.txtOwnFolderAppointment.Size = New System.Drawing.Size(464, 20)
        Me.txtOwnFolderAppointment.TabIndex = 10
        '
        'optMoveToNone
        '
        Me.optMoveToNone.AutoSize = True
        Me.optMoveToNone.Checked = True
        Me.optMoveToNone.Location = New System.Drawing.Point(9, 31)
        Me.optMoveToNone.Name = "optMoveToNone"
        Me.optMoveToNone.Size = New System.Drawing.Size(234, 17)
        Me.optMoveToNone.TabIndex = 1
        Me.optMoveToNone.TabStop = True
        Me.optMoveToNone.Text = "Nothing (leave it intact in its original location)"
        Me.optMoveToNone.UseVisualStyleBackColor = True
        '
        'lblForMailItems
        '
        Me.lblForMailItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblForMailItems.Location = New System.Drawing.Point(32, 126)
        Me.lblForMailItems.Name = "lblForMailItems"
        Me.lblForMailItems.Size = New System.Drawing.Size(467, 19)
        Me.lblForMailItems.TabIndex = 6
        Me.lblForMailItems.Text = "For Mail Items"
        Me.lblForMailItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'optMoveToSubfolder
        '
        Me.optMoveToSubfolder.AutoSize = True
        Me.optMoveToSubfolder.Location = New System.Drawing.Point(9, 77)
        Me.optMoveToSubfolder.Name = "optMoveToSubfolder"
        Me.optMoveToSubfolder.Size = New System.Drawing.Size(273, 17)
        Me.optMoveToSubfolder.TabIndex = 3
        Me.optMoveToSubfolder.Text = "Move to 'Published' subfolder within the parent folder"
        Me.optMoveToSubfolder.UseVisualStyleBackColor = True
        '
        'cmdBrowseMail
        '
        Me.cmdBrowseMail.Image = CType(resources.GetObject("cmdBrowseMail.Image"), System.Drawing.Image)
        Me.cmdBrowseMail.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdBrowseMail.Location = New System.Drawing.Point(505, 144)
        Me.cmdBrowseMail.Name = "cmdBrowseMail"
        Me.cmdBrowseMail.Size = New System.Drawing.Size(147, 26)
        Me.cmdBrowseMail.TabIndex = 8
        Me.cmdBrowseMail.Text = "Browse..."
        Me.cmdBrowseMail.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdBrowseMail.UseVisualStyleBackColor = True
        '
        'optMoveToThisFolder
        '
        Me.optMoveToThisFolder.AutoSize = True
        Me.optMoveToThisFolder.Location = New System.Drawing.Point(321, 100)
        Me.optMoveToThisFolder.Name = "optMoveToThisFolder"
        Me.optMoveToThisFolder.Size = New System.Drawing.Size(198, 17)
        Me.optMoveToThisFolder.TabIndex = 5
        Me.optMoveToThisFolder.Text = "Move to the following Outlook folder "
        Me.optMoveToThisFolder.UseVisualStyleBackColor = True
        '
        'txtOwnFolderMail
        '
        Me.txtOwnFolderMail.BackColor = System.Drawing.Color.AliceBlue
        Me.txtOwnFolderMail.Location = New System.Drawing.Point(35, 148)
        Me.txtOwnFolderMail.Name = "txtOwnFolderMail"
        Me.txtOwnFolderMail.ReadOnly = True
        Me.txtOwnFolderMail.Size = New System.Drawing.Size(464, 20)
        Me.txtOwnFolderMail.TabIndex = 7
        '
        'tpNotifications
        '
        Me.tpNotifications.Controls.Add(Me.chkDisplayEmailBeforeSending)
        Me.tpNotifications.Controls.Add(Me.cmdNotifyUsersOnNewContactPublished)
        Me.tpNotifications.Controls.Add(Me.txtNotifyUsersOnNewContactPublished)
        Me.tpNotifications.Controls.Add(Me.chkNotifyUsersOnNewContactPublished)
        Me.tpNotifications.Controls.Add(Me.cmdNotifyUsersOnNewJournalPublished)
        Me.tpNotifications.Controls.Add(Me.txtNotifyUsersOnNewJournalPublished)
        Me.tpNotifications.Controls.Add(Me.chkNotifyUsersOnNewJournalPublished)
        Me.tpNotifications.Controls.Add(Me.cmdNotifyUsersOnNewTaskPublished)
        Me.tpNotifications.Controls.Add(Me.txtNotifyUsersOnNewTaskPublished)
        Me.tpNotifications.Controls.Add(Me.chkNotifyUsersOnNewTaskPublished)
        Me.tpNotifications.Controls.Add(Me.cmdNotifyUsersOnNewAppointmentPublished)
        Me.tpNotifications.Controls.Add(Me.txtNotifyUsersOnNewAppointmentPublished)
        Me.tpNotifications.Controls.Add(Me.chkNotifyUsersOnNewAppointmentPublished)
        Me.tpNotifications.Controls.Add(Me.cmdNotifyUsersOnNewMailPublished)
        Me.tpNotifications.Controls.Add(Me.txtNotifyUsersOnNewMailPublished)
        Me.tpNotifications.Controls.Add(Me.chkNotifyUsersOnNewMailPublished)
        Me.tpNotifications.Location = New System.Drawing.Point(4, 22)
        Me.tpNotifications.Name = "tpNotifications"
        Me.tpNotifications.Padding = New System.Windows.Forms.Padding(3)
        Me.tpNotifications.Size = New System.Drawing.Size(658, 414)
        Me.tpNotifications.TabIndex = 4
        Me.tpNotifications.Text = "Notifications"
        Me.tpNotifications.UseVisualStyleBackColor = True
        '
        'chkDisplayEmailBeforeSending
        '
        Me.chkDisplayEmailBeforeSending.AutoSize = True
        Me.chkDisplayEmailBeforeSending.Location = New System.Drawing.Point(0, 391)
        Me.chkDisplayEmailBeforeSending.Name = "chkDisplayEmailBeforeSending"
        Me.chkDisplayEmailBeforeSending.Size = New System.Drawing.Size(232, 17)
        Me.chkDisplayEmailBeforeSending.TabIndex = 15
        Me.chkDisplayEmailBeforeSending.Text = "Display the notification email before sending"
        Me.chkDisplayEmailBeforeSending.UseVisualStyleBackColor = True
        '
        'cmdNotifyUsersOnNewContactPublished
        '
        Me.cmdNotifyUsersOnNewContactPublished.Image = CType(resources.GetObject("cmdNotifyUsersOnNewContactPublished.Image"), System.Drawing.Image)
        Me.cmdNotifyUsersOnNewContactPublished.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdNotifyUsersOnNewContactPublished.Location = New System.Drawing.Point(515, 332)
        Me.cmdNotifyUsersOnNewContactPublished.Name = "cmdNotifyUsersOnNewContactPublished"
        Me.cmdNotifyUsersOnNewContactPublished.Size = New System.Drawing.Size(137, 25)
        Me.cmdNotifyUsersOnNewContactPublished.TabIndex = 14
        Me.cmdNotifyUsersOnNewContactPublished.Text = "Choose..."
        Me.cmdNotifyUsersOnNewContactPublished.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdNotifyUsersOnNewContactPublished.UseVisualStyleBackColor = True
        '
        'txtNotifyUsersOnNewContactPublished
        '
        Me.txtNotifyUsersOnNewContactPublished.Location = New System.Drawing.Point(21, 332)
        Me.txtNotifyUsersOnNewContactPublished.Multiline = True
        Me.txtNotifyUsersOnNewContactPublished.Name = "txtNotifyUsersOnNewContactPublished"
        Me.txtNotifyUsersOnNewContactPublished.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotifyUsersOnNewContactPublished.Size = New System.Drawing.Size(488, 43)
        Me.txtNotifyUsersOnNewContactPublished.TabIndex = 13
        '
        'chkNotifyUsersOnNewContactPublished
        '
        Me.chkNotifyUsersOnNewContactPublished.AutoSize = True
        Me.chkNotifyUsersOnNewContactPublished.Location = New System.Drawing.Point(6, 315)
        Me.chkNotifyUsersOnNewContactPublished.Name = "chkNotifyUsersOnNewContactPublished"
        Me.chkNotifyUsersOnNewContactPublished.Size = New System.Drawing.Size(430, 17)
        Me.chkNotifyUsersOnNewContactPublished.TabIndex = 12
        Me.chkNotifyUsersOnNewContactPublished.Text = "Notify the following users when a new Outlook contact item is published to SharePo" & _
            "int"
        Me.chkNotifyUsersOnNewContactPublished.UseVisualStyleBackColor = True
        '
        'cmdNotifyUsersOnNewJournalPublished
        '
        Me.cmdNotifyUsersOnNewJournalPublished.Image = CType(resources.GetObject("cmdNotifyUsersOnNewJournalPublished.Image"), System.Drawing.Image)
        Me.cmdNotifyUsersOnNewJournalPublished.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdNotifyUsersOnNewJournalPublished.Location = New System.Drawing.Point(515, 255)
        Me.cmdNotifyUsersOnNewJournalPublished.Name = "cmdNotifyUsersOnNewJournalPublished"
        Me.cmdNotifyUsersOnNewJournalPublished.Size = New System.Drawing.Size(137, 25)
        Me.cmdNotifyUsersOnNewJournalPublished.TabIndex = 11
        Me.cmdNotifyUsersOnNewJournalPublished.Text = "Choose..."
        Me.cmdNotifyUsersOnNewJournalPublished.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdNotifyUsersOnNewJournalPublished.UseVisualStyleBackColor = True
        '
        'txtNotifyUsersOnNewJournalPublished
        '
        Me.txtNotifyUsersOnNewJournalPublished.Location = New System.Drawing.Point(21, 255)
        Me.txtNotifyUsersOnNewJournalPublished.Multiline = True
        Me.txtNotifyUsersOnNewJournalPublished.Name = "txtNotifyUsersOnNewJournalPublished"
        Me.txtNotifyUsersOnNewJournalPublished.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotifyUsersOnNewJournalPublished.Size = New System.Drawing.Size(488, 43)
        Me.txtNotifyUsersOnNewJournalPublished.TabIndex = 10
        '
        'chkNotifyUsersOnNewJournalPublished
        '
        Me.chkNotifyUsersOnNewJournalPublished.AutoSize = True
        Me.chkNotifyUsersOnNewJournalPublished.Location = New System.Drawing.Point(6, 237)
        Me.chkNotifyUsersOnNewJournalPublished.Name = "chkNotifyUsersOnNewJournalPublished"
        Me.chkNotifyUsersOnNewJournalPublished.Size = New System.Drawing.Size(425, 17)
        Me.chkNotifyUsersOnNewJournalPublished.TabIndex = 9
        Me.chkNotifyUsersOnNewJournalPublished.Text = "Notify the following users when a new Outlook journal item is published to SharePo" & _
            "int"
        Me.chkNotifyUsersOnNewJournalPublished.UseVisualStyleBackColor = True
        '
        'cmdNotifyUsersOnNewTaskPublished
        '
        Me.cmdNotifyUsersOnNewTaskPublished.Image = CType(resources.GetObject("cmdNotifyUsersOnNewTaskPublished.Image"), System.Drawing.Image)
        Me.cmdNotifyUsersOnNewTaskPublished.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdNotifyUsersOnNewTaskPublished.Location = New System.Drawing.Point(515, 180)
        Me.cmdNotifyUsersOnNewTaskPublished.Name = "cmdNotifyUsersOnNewTaskPublished"
        Me.cmdNotifyUsersOnNewTaskPublished.Size = New System.Drawing.Size(137, 25)
        Me.cmdNotifyUsersOnNewTaskPublished.TabIndex = 8
        Me.cmdNotifyUsersOnNewTaskPublished.Text = "Choose..."
        Me.cmdNotifyUsersOnNewTaskPublished.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdNotifyUsersOnNewTaskPublished.UseVisualStyleBackColor = True
        '
        'txtNotifyUsersOnNewTaskPublished
        '
        Me.txtNotifyUsersOnNewTaskPublished.Location = New System.Drawing.Point(21, 180)
        Me.txtNotifyUsersOnNewTaskPublished.Multiline = True
        Me.txtNotifyUsersOnNewTaskPublished.Name = "txtNotifyUsersOnNewTaskPublished"
        Me.txtNotifyUsersOnNewTaskPublished.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotifyUsersOnNewTaskPublished.Size = New System.Drawing.Size(488, 43)
        Me.txtNotifyUsersOnNewTaskPublished.TabIndex = 7
        '
        'chkNotifyUsersOnNewTaskPublished
        '
        Me.chkNotifyUsersOnNewTaskPublished.AutoSize = True
        Me.chkNotifyUsersOnNewTaskPublished.Location = New System.Drawing.Point(6, 161)
        Me.chkNotifyUsersOnNewTaskPublished.Name = "chkNotifyUsersOnNewTaskPublished"
        Me.chkNotifyUsersOnNewTaskPublished.Size = New System.Drawing.Size(414, 17)
        Me.chkNotifyUsersOnNewTaskPublished.TabIndex = 6
        Me.chkNotifyUsersOnNewTaskPublished.Text = "Notify the following users when a new Outlook task item is published to SharePoint" & _
            ""
        Me.chkNotifyUsersOnNewTaskPublished.UseVisualStyleBackColor = True
        '
        'cmdNotifyUsersOnNewAppointmentPublished
        '
        Me.cmdNotifyUsersOnNewAppointmentPublished.Image = CType(resources.GetObject("cmdNotifyUsersOnNewAppointmentPublished.Image"), System.Drawing.Image)
        Me.cmdNotifyUsersOnNewAppointmentPublished.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdNotifyUsersOnNewAppointmentPublished.Location = New System.Drawing.Point(515, 103)
        Me.cmdNotifyUsersOnNewAppointmentPublished.Name = "cmdNotifyUsersOnNewAppointmentPublished"
        Me.cmdNotifyUsersOnNewAppointmentPublished.Size = New System.Drawing.Size(137, 25)
        Me.cmdNotifyUsersOnNewAppointmentPublished.TabIndex = 5
        Me.cmdNotifyUsersOnNewAppointmentPublished.Text = "Choose..."
        Me.cmdNotifyUsersOnNewAppointmentPublished.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdNotifyUsersOnNewAppointmentPublished.UseVisualStyleBackColor = True
        '
        'txtNotifyUsersOnNewAppointmentPublished
        '
        Me.txtNotifyUsersOnNewAppointmentPublished.Location = New System.Drawing.Point(21, 103)
        Me.txtNotifyUsersOnNewAppointmentPublished.Multiline = True
        Me.txtNotifyUsersOnNewAppointmentPublished.Name = "txtNotifyUsersOnNewAppointmentPublished"
        Me.txtNotifyUsersOnNewAppointmentPublished.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotifyUsersOnNewAppointmentPublished.Size = New System.Drawing.Size(488, 43)
        Me.txtNotifyUsersOnNewAppointmentPublished.TabIndex = 4
        '
        'chkNotifyUsersOnNewAppointmentPublished
        '
        Me.chkNotifyUsersOnNewAppointmentPublished.AutoSize = True
        Me.chkNotifyUsersOnNewAppointmentPublished.Location = New System.Drawing.Point(6, 85)
        Me.chkNotifyUsersOnNewAppointmentPublished.Name = "chkNotifyUsersOnNewAppointmentPublished"
        Me.chkNotifyUsersOnNewAppointmentPublished.Size = New System.Drawing.Size(452, 17)
        Me.chkNotifyUsersOnNewAppointmentPublished.TabIndex = 3
        Me.chkNotifyUsersOnNewAppointmentPublished.Text = "Notify the following users when a new Outlook appointment item is published to Sha" & _
            "rePoint"
        Me.chkNotifyUsersOnNewAppointmentPublished.UseVisualStyleBackColor = True
        '
        'cmdNotifyUsersOnNewMailPublished
        '
        Me.cmdNotifyUsersOnNewMailPublished.Image = CType(resources.GetObject("cmdNotifyUsersOnNewMailPublished.Image"), System.Drawing.Image)
        Me.cmdNotifyUsersOnNewMailPublished.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdNotifyUsersOnNewMailPublished.Location = New System.Drawing.Point(515, 30)
        Me.cmdNotifyUsersOnNewMailPublished.Name = "cmdNotifyUsersOnNewMailPublished"
        Me.cmdNotifyUsersOnNewMailPublished.Size = New System.Drawing.Size(137, 25)
        Me.cmdNotifyUsersOnNewMailPublished.TabIndex = 2
        Me.cmdNotifyUsersOnNewMailPublished.Text = "Choose..."
        Me.cmdNotifyUsersOnNewMailPublished.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdNotifyUsersOnNewMailPublished.UseVisualStyleBackColor = True
        '
        'txtNotifyUsersOnNewMailPublished
        '
        Me.txtNotifyUsersOnNewMailPublished.Location = New System.Drawing.Point(21, 30)
        Me.txtNotifyUsersOnNewMailPublished.Multiline = True
        Me.txtNotifyUsersOnNewMailPublished.Name = "txtNotifyUsersOnNewMailPublished"
        Me.txtNotifyUsersOnNewMailPublished.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotifyUsersOnNewMailPublished.Size = New System.Drawing.Size(488, 43)
        Me.txtNotifyUsersOnNewMailPublished.TabIndex = 1
        '
        'chkNotifyUsersOnNewMailPublished
        '
        Me.chkNotifyUsersOnNewMailPublished.AutoSize = True
        Me.chkNotifyUsersOnNewMailPublished.Location = New System.Drawing.Point(6, 11)
        Me.chkNotifyUsersOnNewMailPublished.Name = "chkNotifyUsersOnNewMailPublished"
        Me.chkNotifyUsersOnNewMailPublished.Size = New System.Drawing.Size(412, 17)
        Me.chkNotifyUsersOnNewMailPublished.TabIndex = 0
        Me.chkNotifyUsersOnNewMailPublished.Text = "Notify the following users when a new Outlook mail item is published to SharePoint"
        Me.chkNotifyUsersOnNewMailPublished.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdSave.Location = New System.Drawing.Point(439, 458)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(114, 28)
        Me.cmdSave.TabIndex = 1
        Me.cmdSave.Text = "&Save"
        Me.cmdSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCancel.Location = New System.Drawing.Point(559, 458)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(115, 28)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(687, 496)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.tabMy)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Personal Settings"
        Me.tabMy.ResumeLayout(False)
        Me.tpGeneral.ResumeLayout(False)
        Me.tpGeneral.PerformLayout()
        Me.tpAutomations.ResumeLayout(False)
        Me.tpAutomations.PerformLayout()
        Me.tpUI.ResumeLayout(False)
        Me.tpOthers.ResumeLayout(False)
        Me.tpOthers.PerformLayout()
        Me.tpNotifications.ResumeLayout(False)
        Me.tpNotifications.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabMy As System.Windows.Forms.TabControl
    Friend WithEvents tpGeneral As System.Windows.Forms.TabPage
    Friend WithEvents chkHideProgressDialog As System.Windows.Forms.CheckBox
    Friend WithEvents chkOpenItemAfterSuccessfulPublish As System.Windows.Forms.CheckBox
    Friend WithEvents cmdBrowseMail As System.Windows.Forms.Button
    Friend WithEvents txtOwnFolderMail As System.Windows.Forms.TextBox
    Friend WithEvents optMoveToThisFolder As System.Windows.Forms.RadioButton
    Friend WithEvents optMoveToSubfolder As System.Windows.Forms.RadioButton
    Friend WithEvents optMoveToNone As System.Windows.Forms.RadioButton
    Friend WithEvents chkAllowMultipleItems As System.Windows.Forms.CheckBox
    Friend WithEvents lblProcessedEmailsDesc As System.Windows.Forms.Label
    Friend WithEvents lblMultipleItemsWarning As System.Windows.Forms.Label
    Friend WithEvents tpUI As System.Windows.Forms.TabPage
    Friend WithEvents lblRibbonRestartRequired As System.Windows.Forms.Label
    Friend WithEvents tpOthers As System.Windows.Forms.TabPage
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblContactItems As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseContact As System.Windows.Forms.Button
    Friend WithEvents txtOwnFolderContact As System.Windows.Forms.TextBox
    Friend WithEvents lblJournalItems As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseJournal As System.Windows.Forms.Button
    Friend WithEvents txtOwnFolderJournal As System.Windows.Forms.TextBox
    Friend WithEvents lblForTaskItems As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseTask As System.Windows.Forms.Button
    Friend WithEvents txtOwnFolderTask As System.Windows.Forms.TextBox
    Friend WithEvents lblForAppointmentItems As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseAppointment As System.Windows.Forms.Button
    Friend WithEvents txtOwnFolderAppointment As System.Windows.Forms.TextBox
    Friend WithEvents lblForMailItems As System.Windows.Forms.Label
    Friend WithEvents optCopyToThisFolder As System.Windows.Forms.RadioButton
    Friend WithEvents optCopyToSubfolder As System.Windows.Forms.RadioButton
    Friend WithEvents tpNotifications As System.Windows.Forms.TabPage
    Friend WithEvents cmdNotifyUsersOnNewContactPublished As System.Windows.Forms.Button
    Friend WithEvents txtNotifyUsersOnNewContactPublished As System.Windows.Forms.TextBox
    Friend WithEvents chkNotifyUsersOnNewContactPublished As System.Windows.Forms.CheckBox
    Friend WithEvents cmdNotifyUsersOnNewJournalPublished As System.Windows.Forms.Button
    Friend WithEvents txtNotifyUsersOnNewJournalPublished As System.Windows.Forms.TextBox
    Friend WithEvents chkNotifyUsersOnNewJournalPublished As System.Windows.Forms.CheckBox
    Friend WithEvents cmdNotifyUsersOnNewTaskPublished As System.Windows.Forms.Button
    Friend WithEvents txtNotifyUsersOnNewTaskPublished As System.Windows.Forms.TextBox
    Friend WithEvents chkNotifyUsersOnNewTaskPublished As System.Windows.Forms.CheckBox
    Friend WithEvents cmdNotifyUsersOnNewAppointmentPublished As System.Windows.Forms.Button
    Friend WithEvents txtNotifyUsersOnNewAppointmentPublished As System.Windows.Forms.TextBox
    Friend WithEvents chkNotifyUsersOnNewAppointmentPublished As System.Windows.Forms.CheckBox
    Friend WithEvents cmdNotifyUsersOnNewMailPublished As System.Windows.Forms.Button
    Friend WithEvents txtNotifyUsersOnNewMailPublished As System.Windows.Forms.TextBox
    Friend WithEvents chkNotifyUsersOnNewMailPublished As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisplayEmailBeforeSending As System.Windows.Forms.CheckBox
    Friend WithEvents chkPromptFolderPublish As System.Windows.Forms.CheckBox
    Friend WithEvents cboLangs As System.Windows.Forms.ComboBox
    Friend WithEvents lblSelectLang As System.Windows.Forms.Label
    Friend WithEvents chkRetainEmbeddedImages As System.Windows.Forms.CheckBox
    Friend WithEvents chkUploadAttachments As System.Windows.Forms.CheckBox
    Friend WithEvents ckhUploadEmails As System.Windows.Forms.CheckBox
    Friend WithEvents lblAttachments As System.Windows.Forms.Label
    Friend WithEvents chkRemoveAttachmentsFromOutlookItem As System.Windows.Forms.CheckBox
    Friend WithEvents tpAutomations As System.Windows.Forms.TabPage
    Friend WithEvents chkEmbedPublishedIDToOutlookItemSubject As System.Windows.Forms.CheckBox
    Friend WithEvents chkNotAllowRePublish As System.Windows.Forms.CheckBox
    Friend WithEvents chkMarkCompleteToPublishedOutlookItem As System.Windows.Forms.CheckBox
    Friend WithEvents chkUpdateExistingSharePointItem As System.Windows.Forms.CheckBox
    Friend WithEvents chkDeleteSharePointCase As System.Windows.Forms.CheckBox
    Friend WithEvents chkDeleteOutlookItem As System.Windows.Forms.CheckBox
    Friend WithEvents chkEmbedCaseURL As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoUpdate As System.Windows.Forms.CheckBox
End Class
