Partial Class fMappings
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fMappings))
        Me.lblMapFieldsBetween = New System.Windows.Forms.Label
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.lblWarning = New System.Windows.Forms.Label
        Me.tlpMain = New System.Windows.Forms.TableLayoutPanel
        Me.FPS = New FarPoint.Win.Spread.FpSpread
        Me.FPS_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.cmdAutoCreateSPFields = New System.Windows.Forms.Button
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.lblOptional = New System.Windows.Forms.Label
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.lblCustomFields = New System.Windows.Forms.Label
        Me.lvTypes = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.tsCopyMappingFrom = New System.Windows.Forms.ToolStrip
        Me.menuMapping = New System.Windows.Forms.ToolStripSplitButton
        Me.cmdCopyFromCommon = New System.Windows.Forms.ToolStripMenuItem
        Me.cmdCopyFromFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.cmdCopyListAndMappingFromCommon = New System.Windows.Forms.ToolStripMenuItem
        Me.cmdCopyListAndMappingFromFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.panelCustom = New System.Windows.Forms.Panel
        Me.cmdRetrieve = New System.Windows.Forms.Button
        Me.txtMessageClass = New System.Windows.Forms.TextBox
        Me.lblCustomFormName = New System.Windows.Forms.Label
        Me.cboClass = New System.Windows.Forms.ComboBox
        Me.lblAvailableClass = New System.Windows.Forms.Label
        Me.lblCustomFormEg = New System.Windows.Forms.Label
        Me.lblSpecifyMessageClassForCustomForm = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.PanelDefault = New System.Windows.Forms.Panel
        Me.panelPostMail = New System.Windows.Forms.Panel
        Me.cmdLoadDefault = New System.Windows.Forms.Button
        Me.lblSelectMailorPost = New System.Windows.Forms.Label
        Me.cboPostMail = New System.Windows.Forms.ComboBox
        Me.lblDefaultClass = New System.Windows.Forms.Label
        Me.lblFormClass = New System.Windows.Forms.Label
        Me.optCustomForm = New System.Windows.Forms.RadioButton
        Me.optDefaultForm = New System.Windows.Forms.RadioButton
        Me.optRetrieveFirstItem = New System.Windows.Forms.RadioButton
        Me.lblFormCaption = New System.Windows.Forms.Label
        Me.txtCurrentFolder = New System.Windows.Forms.TextBox
        Me.lblForOutlookFolder = New System.Windows.Forms.Label
        Me.cmdClearApp = New System.Windows.Forms.Button
        Me.cmdSharePointListURL = New System.Windows.Forms.Button
        Me.txtSharePointListURL = New System.Windows.Forms.TextBox
        Me.lblSelectListPublish = New System.Windows.Forms.Label
        Me.ctxFields = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AllFieldsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ForTheFollowingFieldsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.tlpMain.SuspendLayout()
        CType(Me.FPS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FPS_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tsCopyMappingFrom.SuspendLayout()
        Me.panelCustom.SuspendLayout()
        Me.PanelDefault.SuspendLayout()
        Me.panelPostMail.SuspendLayout()
        Me.ctxFields.SuspendLayout()
        Me.SuspendLayout()
        'lblMapFieldsBetween
        Me.lblMapFieldsBetween.AutoSize = True
        Me.lblMapFieldsBetween.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMapFieldsBetween.Location = New System.Drawing.Point(6, 197)
        Me.lblMapFieldsBetween.Name = "lblMapFieldsBetween"
        Me.lblMapFieldsBetween.Size = New System.Drawing.Size(324, 13)
        Me.lblMapFieldsBetween.TabIndex = 0
        Me.lblMapFieldsBetween.Text = "Map fields between this items of this folder to SharePoint list fields"
        'cmdSave
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSave.Location = New System.Drawing.Point(3, 16)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(178, 28)
        Me.cmdSave.TabIndex = 2
        Me.cmdSave.Text = "&Save Mapping"
        Me.cmdSave.UseVisualStyleBackColor = True
        'cmdExit
        Me.cmdExit.Location = New System.Drawing.Point(187, 16)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(141, 28)
        Me.cmdExit.TabIndex = 3
        Me.cmdExit.Text = "&Cancel"
        Me.cmdExit.UseVisualStyleBackColor = True
        'lblWarning
        Me.lblWarning.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblWarning.Location = New System.Drawing.Point(3, 3)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(366, 54)
        Me.lblWarning.TabIndex = 4
        Me.lblWarning.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'tlpMain
        Me.tlpMain.ColumnCount = 1
        Me.tlpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpMain.Controls.Add(Me.FPS, 0, 1)
        Me.tlpMain.Controls.Add(Me.Panel1, 0, 2)
        Me.tlpMain.Controls.Add(Me.Panel2, 0, 0)
        Me.tlpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpMain.Location = New System.Drawing.Point(0, 0)
        Me.tlpMain.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpMain.Name = "tlpMain"
        Me.tlpMain.RowCount = 3
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 210.0!))
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.tlpMain.Size = New System.Drawing.Size(903, 718)
        Me.tlpMain.TabIndex = 7
        'FPS
        Me.FPS.AccessibleDescription = ""
        Me.FPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FPS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FPS.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.FPS.Location = New System.Drawing.Point(3, 213)
        Me.FPS.Name = "FPS"
        Me.FPS.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FPS_Sheet1})
        Me.FPS.Size = New System.Drawing.Size(897, 432)
        Me.FPS.TabIndex = 5
        Me.FPS.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        'FPS_Sheet1
        Me.FPS_Sheet1.Reset()
        Me.FPS_Sheet1.SheetName = "Sheet1"
        'Panel1
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.lblWarning)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 651)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(897, 64)
        Me.Panel1.TabIndex = 8
        'Panel3
        Me.Panel3.Controls.Add(Me.cmdExit)
        Me.Panel3.Controls.Add(Me.cmdSave)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(566, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(331, 64)
        Me.Panel3.TabIndex = 5
        'Panel2
        Me.Panel2.Controls.Add(Me.cmdAutoCreateSPFields)
        Me.Panel2.Controls.Add(Me.PictureBox2)
        Me.Panel2.Controls.Add(Me.lblOptional)
        Me.Panel2.Controls.Add(Me.PictureBox3)
        Me.Panel2.Controls.Add(Me.lblCustomFields)
        Me.Panel2.Controls.Add(Me.lvTypes)
        Me.Panel2.Controls.Add(Me.tsCopyMappingFrom)
        Me.Panel2.Controls.Add(Me.panelCustom)
        Me.Panel2.Controls.Add(Me.PanelDefault)
        Me.Panel2.Controls.Add(Me.optCustomForm)
        Me.Panel2.Controls.Add(Me.optDefaultForm)
        Me.Panel2.Controls.Add(Me.optRetrieveFirstItem)
        Me.Panel2.Controls.Add(Me.lblFormCaption)
        Me.Panel2.Controls.Add(Me.txtCurrentFolder)
        Me.Panel2.Controls.Add(Me.lblForOutlookFolder)
        Me.Panel2.Controls.Add(Me.cmdClearApp)
        Me.Panel2.Controls.Add(Me.cmdSharePointListURL)
        Me.Panel2.Controls.Add(Me.txtSharePointListURL)
        Me.Panel2.Controls.Add(Me.lblSelectListPublish)
        Me.Panel2.Controls.Add(Me.lblMapFieldsBetween)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(903, 210)
        Me.Panel2.TabIndex = 9
        'cmdAutoCreateSPFields
        Me.cmdAutoCreateSPFields.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAutoCreateSPFields.Image = CType(resources.GetObject("cmdAutoCreateSPFields.Image"), System.Drawing.Image)
        Me.cmdAutoCreateSPFields.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdAutoCreateSPFields.Location = New System.Drawing.Point(459, 172)
        Me.cmdAutoCreateSPFields.Name = "cmdAutoCreateSPFields"
        Me.cmdAutoCreateSPFields.Size = New System.Drawing.Size(286, 25)
        Me.cmdAutoCreateSPFields.TabIndex = 55
        Me.cmdAutoCreateSPFields.Text = "Auto Create && Map Fields..."
        Me.cmdAutoCreateSPFields.UseVisualStyleBackColor = True
        'PictureBox2
        Me.PictureBox2.BackColor = System.Drawing.Color.LemonChiffon
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox2.Location = New System.Drawing.Point(8, 172)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(20, 12)
        Me.PictureBox2.TabIndex = 47
        Me.PictureBox2.TabStop = False
        'lblOptional
        Me.lblOptional.AutoSize = True
        Me.lblOptional.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOptional.Location = New System.Drawing.Point(35, 172)
        Me.lblOptional.Name = "lblOptional"
        Me.lblOptional.Size = New System.Drawing.Size(76, 12)
        Me.lblOptional.TabIndex = 46
        Me.lblOptional.Text = "Predefined Fields"
        'PictureBox3
        Me.PictureBox3.BackColor = System.Drawing.Color.LightGreen
        Me.PictureBox3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox3.Location = New System.Drawing.Point(172, 172)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(20, 12)
        Me.PictureBox3.TabIndex = 45
        Me.PictureBox3.TabStop = False
        'lblCustomFields
        Me.lblCustomFields.AutoSize = True
        Me.lblCustomFields.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustomFields.Location = New System.Drawing.Point(199, 172)
        Me.lblCustomFields.Name = "lblCustomFields"
        Me.lblCustomFields.Size = New System.Drawing.Size(86, 12)
        Me.lblCustomFields.TabIndex = 44
        Me.lblCustomFields.Text = "User Defined Fields"
        'lvTypes
        Me.lvTypes.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvTypes.BackColor = System.Drawing.SystemColors.Control
        Me.lvTypes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvTypes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvTypes.FullRowSelect = True
        Me.lvTypes.HideSelection = False
        Me.lvTypes.LabelWrap = False
        Me.lvTypes.LargeImageList = Me.ImageList1
        Me.lvTypes.Location = New System.Drawing.Point(9, 62)
        Me.lvTypes.MultiSelect = False
        Me.lvTypes.Name = "lvTypes"
        Me.lvTypes.Scrollable = False
        Me.lvTypes.Size = New System.Drawing.Size(94, 73)
        Me.lvTypes.TabIndex = 34
        Me.lvTypes.UseCompatibleStateImageBehavior = False
        'ColumnHeader1
        Me.ColumnHeader1.Width = 211
        'ImageList1
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Mail")
        Me.ImageList1.Images.SetKeyName(1, "Appointment")
        Me.ImageList1.Images.SetKeyName(2, "Task")
        Me.ImageList1.Images.SetKeyName(3, "Journal")
        Me.ImageList1.Images.SetKeyName(4, "Contact")
        'tsCopyMappingFrom
        Me.tsCopyMappingFrom.Dock = System.Windows.Forms.DockStyle.None
        Me.tsCopyMappingFrom.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsCopyMappingFrom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuMapping})
        Me.tsCopyMappingFrom.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.tsCopyMappingFrom.Location = New System.Drawing.Point(607, 147)
        Me.tsCopyMappingFrom.Name = "tsCopyMappingFrom"
        Me.tsCopyMappingFrom.Size = New System.Drawing.Size(64, 22)
        Me.tsCopyMappingFrom.TabIndex = 33
        Me.tsCopyMappingFrom.Text = "ToolStrip1"
        Me.tsCopyMappingFrom.Visible = False
        'menuMapping
        Me.menuMapping.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.menuMapping.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdCopyFromCommon, Me.cmdCopyFromFolder, Me.ToolStripMenuItem1, Me.cmdCopyListAndMappingFromCommon, Me.cmdCopyListAndMappingFromFolder})
        Me.menuMapping.Image = CType(resources.GetObject("menuMapping.Image"), System.Drawing.Image)
        Me.menuMapping.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menuMapping.Name = "menuMapping"
        Me.menuMapping.Size = New System.Drawing.Size(63, 19)
        Me.menuMapping.Text = "Copy ..."
        'cmdCopyFromCommon
        Me.cmdCopyFromCommon.Name = "cmdCopyFromCommon"
        Me.cmdCopyFromCommon.Size = New System.Drawing.Size(341, 22)
        Me.cmdCopyFromCommon.Text = "Mappings Only from Common Pool"
        'cmdCopyFromFolder
        Me.cmdCopyFromFolder.Name = "cmdCopyFromFolder"
        Me.cmdCopyFromFolder.Size = New System.Drawing.Size(341, 22)
        Me.cmdCopyFromFolder.Text = "Mappings Only from Folder Pool"
        'ToolStripMenuItem1
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(338, 6)
        'cmdCopyListAndMappingFromCommon
        Me.cmdCopyListAndMappingFromCommon.Name = "cmdCopyListAndMappingFromCommon"
        Me.cmdCopyListAndMappingFromCommon.Size = New System.Drawing.Size(341, 22)
        Me.cmdCopyListAndMappingFromCommon.Text = "SharePoint List and Mappings from Common Pool"
        'cmdCopyListAndMappingFromFolder
        Me.cmdCopyListAndMappingFromFolder.Name = "cmdCopyListAndMappingFromFolder"
        Me.cmdCopyListAndMappingFromFolder.Size = New System.Drawing.Size(341, 22)
        Me.cmdCopyListAndMappingFromFolder.Text = "SharePoint List and Mappings from Folder Pool"
        'panelCustom
        Me.panelCustom.Controls.Add(Me.cmdRetrieve)
        Me.panelCustom.Controls.Add(Me.txtMessageClass)
        Me.panelCustom.Controls.Add(Me.lblCustomFormName)
        Me.panelCustom.Controls.Add(Me.cboClass)
        Me.panelCustom.Controls.Add(Me.lblAvailableClass)
        Me.panelCustom.Controls.Add(Me.lblCustomFormEg)
        Me.panelCustom.Controls.Add(Me.lblSpecifyMessageClassForCustomForm)
        Me.panelCustom.Controls.Add(Me.Label12)
        Me.panelCustom.Location = New System.Drawing.Point(302, 61)
        Me.panelCustom.Name = "panelCustom"
        Me.panelCustom.Size = New System.Drawing.Size(600, 68)
        Me.panelCustom.TabIndex = 29
        'cmdRetrieve
        Me.cmdRetrieve.Location = New System.Drawing.Point(338, 43)
        Me.cmdRetrieve.Name = "cmdRetrieve"
        Me.cmdRetrieve.Size = New System.Drawing.Size(104, 23)
        Me.cmdRetrieve.TabIndex = 31
        Me.cmdRetrieve.Text = "Load"
        Me.cmdRetrieve.UseVisualStyleBackColor = True
        'txtMessageClass
        Me.txtMessageClass.Location = New System.Drawing.Point(194, 44)
        Me.txtMessageClass.Name = "txtMessageClass"
        Me.txtMessageClass.Size = New System.Drawing.Size(141, 21)
        Me.txtMessageClass.TabIndex = 30
        'lblCustomFormName
        Me.lblCustomFormName.AutoSize = True
        Me.lblCustomFormName.Location = New System.Drawing.Point(190, 30)
        Me.lblCustomFormName.Name = "lblCustomFormName"
        Me.lblCustomFormName.Size = New System.Drawing.Size(97, 13)
        Me.lblCustomFormName.TabIndex = 28
        Me.lblCustomFormName.Text = "Custom form name"
        'cboClass
        Me.cboClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboClass.FormattingEnabled = True
        Me.cboClass.Location = New System.Drawing.Point(3, 44)
        Me.cboClass.Name = "cboClass"
        Me.cboClass.Size = New System.Drawing.Size(175, 21)
        Me.cboClass.TabIndex = 27
        'lblAvailableClass
        Me.lblAvailableClass.AutoSize = True
        Me.lblAvailableClass.Location = New System.Drawing.Point(10, 29)
        Me.lblAvailableClass.Name = "lblAvailableClass"
        Me.lblAvailableClass.Size = New System.Drawing.Size(78, 13)
        Me.lblAvailableClass.TabIndex = 26
        Me.lblAvailableClass.Text = "Available Class"
        'lblCustomFormEg
        Me.lblCustomFormEg.AutoSize = True
        Me.lblCustomFormEg.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustomFormEg.ForeColor = System.Drawing.Color.Red
        Me.lblCustomFormEg.Location = New System.Drawing.Point(448, 51)
        Me.lblCustomFormEg.Name = "lblCustomFormEg"
        Me.lblCustomFormEg.Size = New System.Drawing.Size(149, 13)
        Me.lblCustomFormEg.TabIndex = 25
        Me.lblCustomFormEg.Text = "Eg. IPM.Note.MyCustomForm"
        'lblSpecifyMessageClassForCustomForm
        Me.lblSpecifyMessageClassForCustomForm.AutoSize = True
        Me.lblSpecifyMessageClassForCustomForm.Location = New System.Drawing.Point(3, 8)
        Me.lblSpecifyMessageClassForCustomForm.Name = "lblSpecifyMessageClassForCustomForm"
        Me.lblSpecifyMessageClassForCustomForm.Size = New System.Drawing.Size(236, 13)
        Me.lblSpecifyMessageClassForCustomForm.TabIndex = 24
        Me.lblSpecifyMessageClassForCustomForm.Text = "Specify the message class for your custom form"
        'Label12
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(179, 39)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(21, 29)
        Me.Label12.TabIndex = 29
        Me.Label12.Text = "."
        'PanelDefault
        Me.PanelDefault.Controls.Add(Me.panelPostMail)
        Me.PanelDefault.Controls.Add(Me.lblDefaultClass)
        Me.PanelDefault.Controls.Add(Me.lblFormClass)
        Me.PanelDefault.Location = New System.Drawing.Point(302, 83)
        Me.PanelDefault.Name = "PanelDefault"
        Me.PanelDefault.Size = New System.Drawing.Size(393, 46)
        Me.PanelDefault.TabIndex = 28
        'panelPostMail
        Me.panelPostMail.Controls.Add(Me.cmdLoadDefault)
        Me.panelPostMail.Controls.Add(Me.lblSelectMailorPost)
        Me.panelPostMail.Controls.Add(Me.cboPostMail)
        Me.panelPostMail.Location = New System.Drawing.Point(9, 16)
        Me.panelPostMail.Name = "panelPostMail"
        Me.panelPostMail.Size = New System.Drawing.Size(374, 23)
        Me.panelPostMail.TabIndex = 28
        'cmdLoadDefault
        Me.cmdLoadDefault.Location = New System.Drawing.Point(313, 0)
        Me.cmdLoadDefault.Name = "cmdLoadDefault"
        Me.cmdLoadDefault.Size = New System.Drawing.Size(48, 23)
        Me.cmdLoadDefault.TabIndex = 27
        Me.cmdLoadDefault.Text = "Load"
        Me.cmdLoadDefault.UseVisualStyleBackColor = True
        'lblSelectMailorPost
        Me.lblSelectMailorPost.AutoSize = True
        Me.lblSelectMailorPost.Location = New System.Drawing.Point(3, 4)
        Me.lblSelectMailorPost.Name = "lblSelectMailorPost"
        Me.lblSelectMailorPost.Size = New System.Drawing.Size(130, 13)
        Me.lblSelectMailorPost.TabIndex = 25
        Me.lblSelectMailorPost.Text = "Select a mail or post item:"
        'cboPostMail
        Me.cboPostMail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPostMail.FormattingEnabled = True
        Me.cboPostMail.Location = New System.Drawing.Point(139, 1)
        Me.cboPostMail.Name = "cboPostMail"
        Me.cboPostMail.Size = New System.Drawing.Size(168, 21)
        Me.cboPostMail.TabIndex = 26
        'lblDefaultClass
        Me.lblDefaultClass.AutoSize = True
        Me.lblDefaultClass.ForeColor = System.Drawing.Color.Red
        Me.lblDefaultClass.Location = New System.Drawing.Point(145, -1)
        Me.lblDefaultClass.Name = "lblDefaultClass"
        Me.lblDefaultClass.Size = New System.Drawing.Size(52, 13)
        Me.lblDefaultClass.TabIndex = 24
        Me.lblDefaultClass.Text = "IPM.Note"
        'lblFormClass
        Me.lblFormClass.AutoSize = True
        Me.lblFormClass.Location = New System.Drawing.Point(3, 0)
        Me.lblFormClass.Name = "lblFormClass"
        Me.lblFormClass.Size = New System.Drawing.Size(63, 13)
        Me.lblFormClass.TabIndex = 23
        Me.lblFormClass.Text = "Form Class:"
        'optCustomForm
        Me.optCustomForm.AutoSize = True
        Me.optCustomForm.Location = New System.Drawing.Point(109, 110)
        Me.optCustomForm.Name = "optCustomForm"
        Me.optCustomForm.Size = New System.Drawing.Size(88, 17)
        Me.optCustomForm.TabIndex = 27
        Me.optCustomForm.TabStop = True
        Me.optCustomForm.Text = "Custom Form"
        Me.optCustomForm.UseVisualStyleBackColor = True
        'optDefaultForm
        Me.optDefaultForm.AutoSize = True
        Me.optDefaultForm.Location = New System.Drawing.Point(109, 84)
        Me.optDefaultForm.Name = "optDefaultForm"
        Me.optDefaultForm.Size = New System.Drawing.Size(85, 17)
        Me.optDefaultForm.TabIndex = 26
        Me.optDefaultForm.TabStop = True
        Me.optDefaultForm.Text = "Default form"
        Me.optDefaultForm.UseVisualStyleBackColor = True
        'optRetrieveFirstItem
        Me.optRetrieveFirstItem.AutoSize = True
        Me.optRetrieveFirstItem.Location = New System.Drawing.Point(109, 61)
        Me.optRetrieveFirstItem.Name = "optRetrieveFirstItem"
        Me.optRetrieveFirstItem.Size = New System.Drawing.Size(155, 17)
        Me.optRetrieveFirstItem.TabIndex = 25
        Me.optRetrieveFirstItem.TabStop = True
        Me.optRetrieveFirstItem.Text = "Retrieve from the first item"
        Me.optRetrieveFirstItem.UseVisualStyleBackColor = True
        'lblFormCaption
        Me.lblFormCaption.AutoSize = True
        Me.lblFormCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormCaption.Location = New System.Drawing.Point(3, 45)
        Me.lblFormCaption.Name = "lblFormCaption"
        Me.lblFormCaption.Size = New System.Drawing.Size(164, 13)
        Me.lblFormCaption.TabIndex = 24
        Me.lblFormCaption.Text = "Which Form do you want to use?"
        'txtCurrentFolder
        Me.txtCurrentFolder.BackColor = System.Drawing.Color.AliceBlue
        Me.txtCurrentFolder.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCurrentFolder.Location = New System.Drawing.Point(6, 21)
        Me.txtCurrentFolder.Name = "txtCurrentFolder"
        Me.txtCurrentFolder.ReadOnly = True
        Me.txtCurrentFolder.Size = New System.Drawing.Size(737, 21)
        Me.txtCurrentFolder.TabIndex = 23
        'lblForOutlookFolder
        Me.lblForOutlookFolder.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblForOutlookFolder.Location = New System.Drawing.Point(6, 0)
        Me.lblForOutlookFolder.Name = "lblForOutlookFolder"
        Me.lblForOutlookFolder.Size = New System.Drawing.Size(736, 20)
        Me.lblForOutlookFolder.TabIndex = 22
        Me.lblForOutlookFolder.Text = "For Outlook Folder:"
        Me.lblForOutlookFolder.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'cmdClearApp
        Me.cmdClearApp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClearApp.Location = New System.Drawing.Point(869, 148)
        Me.cmdClearApp.Name = "cmdClearApp"
        Me.cmdClearApp.Size = New System.Drawing.Size(105, 25)
        Me.cmdClearApp.TabIndex = 21
        Me.cmdClearApp.Text = "Clear"
        Me.cmdClearApp.UseVisualStyleBackColor = True
        Me.cmdClearApp.Visible = False
        'cmdSharePointListURL
        Me.cmdSharePointListURL.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSharePointListURL.Image = CType(resources.GetObject("cmdSharePointListURL.Image"), System.Drawing.Image)
        Me.cmdSharePointListURL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSharePointListURL.Location = New System.Drawing.Point(459, 146)
        Me.cmdSharePointListURL.Name = "cmdSharePointListURL"
        Me.cmdSharePointListURL.Size = New System.Drawing.Size(286, 25)
        Me.cmdSharePointListURL.TabIndex = 20
        Me.cmdSharePointListURL.Text = "Specify URL..."
        Me.cmdSharePointListURL.UseVisualStyleBackColor = True
        'txtSharePointListURL
        Me.txtSharePointListURL.BackColor = System.Drawing.Color.AliceBlue
        Me.txtSharePointListURL.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSharePointListURL.Location = New System.Drawing.Point(7, 148)
        Me.txtSharePointListURL.Name = "txtSharePointListURL"
        Me.txtSharePointListURL.ReadOnly = True
        Me.txtSharePointListURL.Size = New System.Drawing.Size(446, 21)
        Me.txtSharePointListURL.TabIndex = 19
        'lblSelectListPublish
        Me.lblSelectListPublish.AutoSize = True
        Me.lblSelectListPublish.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectListPublish.Location = New System.Drawing.Point(4, 132)
        Me.lblSelectListPublish.Name = "lblSelectListPublish"
        Me.lblSelectListPublish.Size = New System.Drawing.Size(329, 13)
        Me.lblSelectListPublish.TabIndex = 18
        Me.lblSelectListPublish.Text = "SharePoint list to which items from this folder would be published to"
        'ctxFields
        Me.ctxFields.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllFieldsToolStripMenuItem, Me.ForTheFollowingFieldsToolStripMenuItem})
        Me.ctxFields.Name = "ctxFields"
        Me.ctxFields.Size = New System.Drawing.Size(205, 48)
        'AllFieldsToolStripMenuItem
        Me.AllFieldsToolStripMenuItem.Name = "AllFieldsToolStripMenuItem"
        Me.AllFieldsToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.AllFieldsToolStripMenuItem.Text = "For all unmapped fields"
        'ForTheFollowingFieldsToolStripMenuItem
        Me.ForTheFollowingFieldsToolStripMenuItem.Name = "ForTheFollowingFieldsToolStripMenuItem"
        Me.ForTheFollowingFieldsToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.ForTheFollowingFieldsToolStripMenuItem.Text = "For the following fields..."
        'fMappings
        Me.AcceptButton = Me.cmdSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(903, 718)
        Me.Controls.Add(Me.tlpMain)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "fMappings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Fields Mapping - Outlook to SharePoint"
        Me.tlpMain.ResumeLayout(False)
        CType(Me.FPS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FPS_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tsCopyMappingFrom.ResumeLayout(False)
        Me.tsCopyMappingFrom.PerformLayout()
        Me.panelCustom.ResumeLayout(False)
        Me.panelCustom.PerformLayout()
        Me.PanelDefault.ResumeLayout(False)
        Me.PanelDefault.PerformLayout()
        Me.panelPostMail.ResumeLayout(False)
        Me.panelPostMail.PerformLayout()
        Me.ctxFields.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
