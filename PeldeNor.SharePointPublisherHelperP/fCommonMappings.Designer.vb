<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCommonMappings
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fCommonMappings))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.FPS = New FarPoint.Win.Spread.FpSpread()
        Me.FPS_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cmdAutoCreateSPFields = New System.Windows.Forms.Button()
        Me.PanelDefault = New System.Windows.Forms.Panel()
        Me.panelPostMail = New System.Windows.Forms.Panel()
        Me.cmdLoadDefault = New System.Windows.Forms.Button()
        Me.lblSelectMailorPost = New System.Windows.Forms.Label()
        Me.cboPostMail = New System.Windows.Forms.ComboBox()
        Me.lblDefaultClass = New System.Windows.Forms.Label()
        Me.lblFormClass = New System.Windows.Forms.Label()
        Me.panelCustom = New System.Windows.Forms.Panel()
        Me.cmdRetrieve = New System.Windows.Forms.Button()
        Me.txtMessageClass = New System.Windows.Forms.TextBox()
        Me.lblCustomFormName = New System.Windows.Forms.Label()
        Me.cboClass = New System.Windows.Forms.ComboBox()
        Me.lblAvailableClass = New System.Windows.Forms.Label()
        Me.lblCustomFormEg = New System.Windows.Forms.Label()
        Me.lblSpecifyMessageClassForCustomForm = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.optCustomForm = New System.Windows.Forms.RadioButton()
        Me.optDefaultForm = New System.Windows.Forms.RadioButton()
        Me.lblFormCaption = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.lblOptional = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.lblCustomFields = New System.Windows.Forms.Label()
        Me.lvTypes = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdClearApp = New System.Windows.Forms.Button()
        Me.cmdSharePointListURL = New System.Windows.Forms.Button()
        Me.txtSharePointListURL = New System.Windows.Forms.TextBox()
        Me.lblSelectListPublish = New System.Windows.Forms.Label()
        Me.lblMapFieldsBetween = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.ctxFields = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AllFieldsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForTheFollowingFieldsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.FPS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FPS_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.PanelDefault.SuspendLayout()
        Me.panelPostMail.SuspendLayout()
        Me.panelCustom.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.ctxFields.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.FPS, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 170.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(833, 743)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'FPS
        '
        Me.FPS.AccessibleDescription = ""
        Me.FPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FPS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FPS.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.FPS.Location = New System.Drawing.Point(3, 173)
        Me.FPS.Name = "FPS"
        Me.FPS.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FPS_Sheet1})
        Me.FPS.Size = New System.Drawing.Size(827, 497)
        Me.FPS.TabIndex = 8
        Me.FPS.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'FPS_Sheet1
        '
        Me.FPS_Sheet1.Reset()
        Me.FPS_Sheet1.SheetName = "Sheet1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmdAutoCreateSPFields)
        Me.Panel1.Controls.Add(Me.PanelDefault)
        Me.Panel1.Controls.Add(Me.panelCustom)
        Me.Panel1.Controls.Add(Me.optCustomForm)
        Me.Panel1.Controls.Add(Me.optDefaultForm)
        Me.Panel1.Controls.Add(Me.lblFormCaption)
        Me.Panel1.Controls.Add(Me.PictureBox2)
        Me.Panel1.Controls.Add(Me.lblOptional)
        Me.Panel1.Controls.Add(Me.PictureBox3)
        Me.Panel1.Controls.Add(Me.lblCustomFields)
        Me.Panel1.Controls.Add(Me.lvTypes)
        Me.Panel1.Controls.Add(Me.cmdClearApp)
        Me.Panel1.Controls.Add(Me.cmdSharePointListURL)
        Me.Panel1.Controls.Add(Me.txtSharePointListURL)
        Me.Panel1.Controls.Add(Me.lblSelectListPublish)
        Me.Panel1.Controls.Add(Me.lblMapFieldsBetween)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(833, 170)
        Me.Panel1.TabIndex = 0
        '
        'cmdAutoCreateSPFields
        '
        Me.cmdAutoCreateSPFields.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAutoCreateSPFields.Image = CType(resources.GetObject("cmdAutoCreateSPFields.Image"), System.Drawing.Image)
        Me.cmdAutoCreateSPFields.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdAutoCreateSPFields.Location = New System.Drawing.Point(435, 129)
        Me.cmdAutoCreateSPFields.Name = "cmdAutoCreateSPFields"
        Me.cmdAutoCreateSPFields.Size = New System.Drawing.Size(271, 25)
        Me.cmdAutoCreateSPFields.TabIndex = 54
        Me.cmdAutoCreateSPFields.Text = "Auto Create && Map Fields..."
        Me.cmdAutoCreateSPFields.UseVisualStyleBackColor = True
        '
        'PanelDefault
        '
        Me.PanelDefault.Controls.Add(Me.panelPostMail)
        Me.PanelDefault.Controls.Add(Me.lblDefaultClass)
        Me.PanelDefault.Controls.Add(Me.lblFormClass)
        Me.PanelDefault.Location = New System.Drawing.Point(728, 113)
        Me.PanelDefault.Name = "PanelDefault"
        Me.PanelDefault.Size = New System.Drawing.Size(393, 46)
        Me.PanelDefault.TabIndex = 50
        '
        'panelPostMail
        '
        Me.panelPostMail.Controls.Add(Me.cmdLoadDefault)
        Me.panelPostMail.Controls.Add(Me.lblSelectMailorPost)
        Me.panelPostMail.Controls.Add(Me.cboPostMail)
        Me.panelPostMail.Location = New System.Drawing.Point(9, 16)
        Me.panelPostMail.Name = "panelPostMail"
        Me.panelPostMail.Size = New System.Drawing.Size(374, 23)
        Me.panelPostMail.TabIndex = 28
        '
        'cmdLoadDefault
        '
        Me.cmdLoadDefault.Location = New System.Drawing.Point(313, 0)
        Me.cmdLoadDefault.Name = "cmdLoadDefault"
        Me.cmdLoadDefault.Size = New System.Drawing.Size(48, 23)
        Me.cmdLoadDefault.TabIndex = 27
        Me.cmdLoadDefault.Text = "Load"
        Me.cmdLoadDefault.UseVisualStyleBackColor = True
        '
        'lblSelectMailorPost
        '
        Me.lblSelectMailorPost.AutoSize = True
        Me.lblSelectMailorPost.Location = New System.Drawing.Point(3, 4)
        Me.lblSelectMailorPost.Name = "lblSelectMailorPost"
        Me.lblSelectMailorPost.Size = New System.Drawing.Size(127, 13)
        Me.lblSelectMailorPost.TabIndex = 25
        Me.lblSelectMailorPost.Text = "Select a mail or post item:"
        '
        'cboPostMail
        '
        Me.cboPostMail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPostMail.FormattingEnabled = True
        Me.cboPostMail.Location = New System.Drawing.Point(139, 1)
        Me.cboPostMail.Name = "cboPostMail"
        Me.cboPostMail.Size = New System.Drawing.Size(168, 21)
        Me.cboPostMail.TabIndex = 26
        '
        'lblDefaultClass
        '
        Me.lblDefaultClass.AutoSize = True
        Me.lblDefaultClass.ForeColor = System.Drawing.Color.Red
        Me.lblDefaultClass.Location = New System.Drawing.Point(145, 0)
        Me.lblDefaultClass.Name = "lblDefaultClass"
        Me.lblDefaultClass.Size = New System.Drawing.Size(52, 13)
        Me.lblDefaultClass.TabIndex = 24
        Me.lblDefaultClass.Text = "IPM.Note"
        '
        'lblFormClass
        '
        Me.lblFormClass.AutoSize = True
        Me.lblFormClass.Location = New System.Drawing.Point(3, 0)
        Me.lblFormClass.Name = "lblFormClass"
        Me.lblFormClass.Size = New System.Drawing.Size(61, 13)
        Me.lblFormClass.TabIndex = 23
        Me.lblFormClass.Text = "Form Class:"
        '
        'panelCustom
        '
        Me.panelCustom.Controls.Add(Me.cmdRetrieve)
        Me.panelCustom.Controls.Add(Me.txtMessageClass)
        Me.panelCustom.Controls.Add(Me.lblCustomFormName)
        Me.panelCustom.Controls.Add(Me.cboClass)
        Me.panelCustom.Controls.Add(Me.lblAvailableClass)
        Me.panelCustom.Controls.Add(Me.lblCustomFormEg)
        Me.panelCustom.Controls.Add(Me.lblSpecifyMessageClassForCustomForm)
        Me.panelCustom.Controls.Add(Me.Label12)
        Me.panelCustom.Location = New System.Drawing.Point(224, 19)
        Me.panelCustom.Name = "panelCustom"
        Me.panelCustom.Size = New System.Drawing.Size(643, 65)
        Me.panelCustom.TabIndex = 49
        '
        'cmdRetrieve
        '
        Me.cmdRetrieve.Location = New System.Drawing.Point(341, 42)
        Me.cmdRetrieve.Name = "cmdRetrieve"
        Me.cmdRetrieve.Size = New System.Drawing.Size(56, 23)
        Me.cmdRetrieve.TabIndex = 31
        Me.cmdRetrieve.Text = "Load"
        Me.cmdRetrieve.UseVisualStyleBackColor = True
        '
        'txtMessageClass
        '
        Me.txtMessageClass.Location = New System.Drawing.Point(187, 43)
        Me.txtMessageClass.Name = "txtMessageClass"
        Me.txtMessageClass.Size = New System.Drawing.Size(148, 20)
        Me.txtMessageClass.TabIndex = 30
        '
        'lblCustomFormName
        '
        Me.lblCustomFormName.AutoSize = True
        Me.lblCustomFormName.Location = New System.Drawing.Point(183, 26)
        Me.lblCustomFormName.Name = "lblCustomFormName"
        Me.lblCustomFormName.Size = New System.Drawing.Size(94, 13)
        Me.lblCustomFormName.TabIndex = 28
        Me.lblCustomFormName.Text = "Custom form name"
        '
        'cboClass
        '
        Me.cboClass.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboClass.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboClass.FormattingEnabled = True
        Me.cboClass.Location = New System.Drawing.Point(0, 42)
        Me.cboClass.Name = "cboClass"
        Me.cboClass.Size = New System.Drawing.Size(175, 21)
        Me.cboClass.TabIndex = 27
        '
        'lblAvailableClass
        '
        Me.lblAvailableClass.AutoSize = True
        Me.lblAvailableClass.Location = New System.Drawing.Point(3, 26)
        Me.lblAvailableClass.Name = "lblAvailableClass"
        Me.lblAvailableClass.Size = New System.Drawing.Size(78, 13)
        Me.lblAvailableClass.TabIndex = 26
        Me.lblAvailableClass.Text = "Available Class"
        '
        'lblCustomFormEg
        '
        Me.lblCustomFormEg.AutoSize = True
        Me.lblCustomFormEg.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustomFormEg.ForeColor = System.Drawing.Color.Red
        Me.lblCustomFormEg.Location = New System.Drawing.Point(403, 47)
        Me.lblCustomFormEg.Name = "lblCustomFormEg"
        Me.lblCustomFormEg.Size = New System.Drawing.Size(149, 13)
        Me.lblCustomFormEg.TabIndex = 25
        Me.lblCustomFormEg.Text = "Eg. IPM.Note.MyCustomForm"
        '
        'lblSpecifyMessageClassForCustomForm
        '
        Me.lblSpecifyMessageClassForCustomForm.AutoSize = True
        Me.lblSpecifyMessageClassForCustomForm.Location = New System.Drawing.Point(2, 3)
        Me.lblSpecifyMessageClassForCustomForm.Name = "lblSpecifyMessageClassForCustomForm"
        Me.lblSpecifyMessageClassForCustomForm.Size = New System.Drawing.Size(230, 13)
        Me.lblSpecifyMessageClassForCustomForm.TabIndex = 24
        Me.lblSpecifyMessageClassForCustomForm.Text = "Specify the message class for your custom form"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(172, 35)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(21, 29)
        Me.Label12.TabIndex = 29
        Me.Label12.Text = "."
        '
        'optCustomForm
        '
        Me.optCustomForm.AutoSize = True
        Me.optCustomForm.Location = New System.Drawing.Point(94, 58)
        Me.optCustomForm.Name = "optCustomForm"
        Me.optCustomForm.Size = New System.Drawing.Size(86, 17)
        Me.optCustomForm.TabIndex = 48
        Me.optCustomForm.TabStop = True
        Me.optCustomForm.Text = "Custom Form"
        Me.optCustomForm.UseVisualStyleBackColor = True
        '
        'optDefaultForm
        '
        Me.optDefaultForm.AutoSize = True
        Me.optDefaultForm.Location = New System.Drawing.Point(94, 24)
        Me.optDefaultForm.Name = "optDefaultForm"
        Me.optDefaultForm.Size = New System.Drawing.Size(82, 17)
        Me.optDefaultForm.TabIndex = 47
        Me.optDefaultForm.TabStop = True
        Me.optDefaultForm.Text = "Default form"
        Me.optDefaultForm.UseVisualStyleBackColor = True
        '
        'lblFormCaption
        '
        Me.lblFormCaption.AutoSize = True
        Me.lblFormCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormCaption.Location = New System.Drawing.Point(91, 2)
        Me.lblFormCaption.Name = "lblFormCaption"
        Me.lblFormCaption.Size = New System.Drawing.Size(164, 13)
        Me.lblFormCaption.TabIndex = 45
        Me.lblFormCaption.Text = "Which Form do you want to use?"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.LemonChiffon
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox2.Location = New System.Drawing.Point(9, 127)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(20, 12)
        Me.PictureBox2.TabIndex = 43
        Me.PictureBox2.TabStop = False
        '
        'lblOptional
        '
        Me.lblOptional.AutoSize = True
        Me.lblOptional.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOptional.Location = New System.Drawing.Point(35, 127)
        Me.lblOptional.Name = "lblOptional"
        Me.lblOptional.Size = New System.Drawing.Size(76, 12)
        Me.lblOptional.TabIndex = 42
        Me.lblOptional.Text = "Predefined Fields"
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.LightGreen
        Me.PictureBox3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox3.Location = New System.Drawing.Point(175, 127)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(20, 12)
        Me.PictureBox3.TabIndex = 41
        Me.PictureBox3.TabStop = False
        '
        'lblCustomFields
        '
        Me.lblCustomFields.AutoSize = True
        Me.lblCustomFields.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustomFields.Location = New System.Drawing.Point(201, 127)
        Me.lblCustomFields.Name = "lblCustomFields"
        Me.lblCustomFields.Size = New System.Drawing.Size(86, 12)
        Me.lblCustomFields.TabIndex = 40
        Me.lblCustomFields.Text = "User Defined Fields"
        '
        'lvTypes
        '
        Me.lvTypes.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvTypes.BackColor = System.Drawing.SystemColors.Control
        Me.lvTypes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvTypes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvTypes.FullRowSelect = True
        Me.lvTypes.HideSelection = False
        Me.lvTypes.LabelWrap = False
        Me.lvTypes.LargeImageList = Me.ImageList1
        Me.lvTypes.Location = New System.Drawing.Point(3, 2)
        Me.lvTypes.MultiSelect = False
        Me.lvTypes.Name = "lvTypes"
        Me.lvTypes.Scrollable = False
        Me.lvTypes.Size = New System.Drawing.Size(82, 73)
        Me.lvTypes.TabIndex = 31
        Me.lvTypes.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 211
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Mail")
        Me.ImageList1.Images.SetKeyName(1, "Appointment")
        Me.ImageList1.Images.SetKeyName(2, "Task")
        Me.ImageList1.Images.SetKeyName(3, "Journal")
        Me.ImageList1.Images.SetKeyName(4, "Contact")
        '
        'cmdClearApp
        '
        Me.cmdClearApp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClearApp.Location = New System.Drawing.Point(987, 75)
        Me.cmdClearApp.Name = "cmdClearApp"
        Me.cmdClearApp.Size = New System.Drawing.Size(88, 25)
        Me.cmdClearApp.TabIndex = 30
        Me.cmdClearApp.Text = "Clear"
        Me.cmdClearApp.UseVisualStyleBackColor = True
        Me.cmdClearApp.Visible = False
        '
        'cmdSharePointListURL
        '
        Me.cmdSharePointListURL.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSharePointListURL.Image = CType(resources.GetObject("cmdSharePointListURL.Image"), System.Drawing.Image)
        Me.cmdSharePointListURL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSharePointListURL.Location = New System.Drawing.Point(435, 102)
        Me.cmdSharePointListURL.Name = "cmdSharePointListURL"
        Me.cmdSharePointListURL.Size = New System.Drawing.Size(271, 25)
        Me.cmdSharePointListURL.TabIndex = 29
        Me.cmdSharePointListURL.Text = "Specify URL..."
        Me.cmdSharePointListURL.UseVisualStyleBackColor = True
        '
        'txtSharePointListURL
        '
        Me.txtSharePointListURL.BackColor = System.Drawing.Color.AliceBlue
        Me.txtSharePointListURL.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSharePointListURL.Location = New System.Drawing.Point(8, 103)
        Me.txtSharePointListURL.Name = "txtSharePointListURL"
        Me.txtSharePointListURL.ReadOnly = True
        Me.txtSharePointListURL.Size = New System.Drawing.Size(421, 21)
        Me.txtSharePointListURL.TabIndex = 28
        '
        'lblSelectListPublish
        '
        Me.lblSelectListPublish.AutoSize = True
        Me.lblSelectListPublish.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectListPublish.Location = New System.Drawing.Point(8, 87)
        Me.lblSelectListPublish.Name = "lblSelectListPublish"
        Me.lblSelectListPublish.Size = New System.Drawing.Size(329, 13)
        Me.lblSelectListPublish.TabIndex = 27
        Me.lblSelectListPublish.Text = "SharePoint list to which items from this folder would be published to"
        '
        'lblMapFieldsBetween
        '
        Me.lblMapFieldsBetween.AutoSize = True
        Me.lblMapFieldsBetween.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMapFieldsBetween.Location = New System.Drawing.Point(5, 155)
        Me.lblMapFieldsBetween.Name = "lblMapFieldsBetween"
        Me.lblMapFieldsBetween.Size = New System.Drawing.Size(246, 13)
        Me.lblMapFieldsBetween.TabIndex = 26
        Me.lblMapFieldsBetween.Text = "Mapping of fields between Mail and SharePoint list"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.lblWarning)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 676)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(827, 64)
        Me.Panel2.TabIndex = 2
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cmdSave)
        Me.Panel3.Controls.Add(Me.cmdExit)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(589, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(238, 64)
        Me.Panel3.TabIndex = 8
        '
        'cmdSave
        '
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdSave.Location = New System.Drawing.Point(5, 4)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(131, 28)
        Me.cmdSave.TabIndex = 5
        Me.cmdSave.Text = "&Save Mapping"
        Me.cmdSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.Location = New System.Drawing.Point(142, 4)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(93, 28)
        Me.cmdExit.TabIndex = 6
        Me.cmdExit.Text = "&Cancel"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'lblWarning
        '
        Me.lblWarning.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblWarning.Location = New System.Drawing.Point(3, 4)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(431, 54)
        Me.lblWarning.TabIndex = 7
        Me.lblWarning.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ctxFields
        '
        Me.ctxFields.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllFieldsToolStripMenuItem, Me.ForTheFollowingFieldsToolStripMenuItem})
        Me.ctxFields.Name = "ctxFields"
        Me.ctxFields.Size = New System.Drawing.Size(205, 48)
        '
        'AllFieldsToolStripMenuItem
        '
        Me.AllFieldsToolStripMenuItem.Name = "AllFieldsToolStripMenuItem"
        Me.AllFieldsToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.AllFieldsToolStripMenuItem.Text = "For all unmapped fields"
        '
        'ForTheFollowingFieldsToolStripMenuItem
        '
        Me.ForTheFollowingFieldsToolStripMenuItem.Name = "ForTheFollowingFieldsToolStripMenuItem"
        Me.ForTheFollowingFieldsToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.ForTheFollowingFieldsToolStripMenuItem.Text = "For the following fields..."
        '
        'fCommonMappings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(833, 743)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fCommonMappings"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Common Fields Mapping - Outlook to SharePoint"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.FPS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FPS_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.PanelDefault.ResumeLayout(False)
        Me.PanelDefault.PerformLayout()
        Me.panelPostMail.ResumeLayout(False)
        Me.panelPostMail.PerformLayout()
        Me.panelCustom.ResumeLayout(False)
        Me.panelCustom.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ctxFields.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdClearApp As System.Windows.Forms.Button
    Friend WithEvents cmdSharePointListURL As System.Windows.Forms.Button
    Friend WithEvents txtSharePointListURL As System.Windows.Forms.TextBox
    Friend WithEvents lblSelectListPublish As System.Windows.Forms.Label
    Friend WithEvents lblMapFieldsBetween As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents FPS As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FPS_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblOptional As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents lblCustomFields As System.Windows.Forms.Label
    Friend WithEvents lvTypes As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents optCustomForm As System.Windows.Forms.RadioButton
    Friend WithEvents optDefaultForm As System.Windows.Forms.RadioButton
    Friend WithEvents lblFormCaption As System.Windows.Forms.Label
    Friend WithEvents panelCustom As System.Windows.Forms.Panel
    Friend WithEvents cmdRetrieve As System.Windows.Forms.Button
    Friend WithEvents txtMessageClass As System.Windows.Forms.TextBox
    Friend WithEvents lblCustomFormName As System.Windows.Forms.Label
    Friend WithEvents cboClass As System.Windows.Forms.ComboBox
    Friend WithEvents lblAvailableClass As System.Windows.Forms.Label
    Friend WithEvents lblCustomFormEg As System.Windows.Forms.Label
    Friend WithEvents lblSpecifyMessageClassForCustomForm As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PanelDefault As System.Windows.Forms.Panel
    Friend WithEvents panelPostMail As System.Windows.Forms.Panel
    Friend WithEvents cmdLoadDefault As System.Windows.Forms.Button
    Friend WithEvents lblSelectMailorPost As System.Windows.Forms.Label
    Friend WithEvents cboPostMail As System.Windows.Forms.ComboBox
    Friend WithEvents lblDefaultClass As System.Windows.Forms.Label
    Friend WithEvents lblFormClass As System.Windows.Forms.Label
    Friend WithEvents ctxFields As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AllFieldsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ForTheFollowingFieldsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdAutoCreateSPFields As System.Windows.Forms.Button
End Class
