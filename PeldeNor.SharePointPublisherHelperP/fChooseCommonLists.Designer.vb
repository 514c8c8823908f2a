<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class fChooseCommonLists
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fChooseCommonLists))
        Me.cmdDeleteLink = New System.Windows.Forms.Button()
        Me.ilSP = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdEditLink = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lvLists = New System.Windows.Forms.ListView()
        Me.colList = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colSite = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colMessageClass = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.optExisting = New System.Windows.Forms.RadioButton()
        Me.optNew = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbTypes = New System.Windows.Forms.ComboBox()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.lvTypes = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdNewLink = New System.Windows.Forms.Button()
        Me.lblExistingLists = New System.Windows.Forms.Label()
        Me.ls = New System.Windows.Forms.PictureBox()
        CType(Me.ls, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdDeleteLink
        '
        Me.cmdDeleteLink.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdDeleteLink.ImageKey = "LinkedListDelete"
        Me.cmdDeleteLink.ImageList = Me.ilSP
        Me.cmdDeleteLink.Location = New System.Drawing.Point(648, 110)
        Me.cmdDeleteLink.Name = "cmdDeleteLink"
        Me.cmdDeleteLink.Size = New System.Drawing.Size(235, 32)
        Me.cmdDeleteLink.TabIndex = 5
        Me.cmdDeleteLink.Text = "Delete SharePoint Link"
        Me.cmdDeleteLink.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdDeleteLink.UseVisualStyleBackColor = True
        '
        'ilSP
        '
        Me.ilSP.ImageStream = CType(resources.GetObject("ilSP.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilSP.TransparentColor = System.Drawing.Color.Transparent
        Me.ilSP.Images.SetKeyName(0, "list")
        Me.ilSP.Images.SetKeyName(1, "LinkedListAdd")
        Me.ilSP.Images.SetKeyName(2, "LinkedListDelete")
        Me.ilSP.Images.SetKeyName(3, "LinkedListEdit")
        '
        'cmdEditLink
        '
        Me.cmdEditLink.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdEditLink.ImageKey = "LinkedListEdit"
        Me.cmdEditLink.ImageList = Me.ilSP
        Me.cmdEditLink.Location = New System.Drawing.Point(648, 68)
        Me.cmdEditLink.Name = "cmdEditLink"
        Me.cmdEditLink.Size = New System.Drawing.Size(235, 32)
        Me.cmdEditLink.TabIndex = 4
        Me.cmdEditLink.Text = "Edit SharePoint Link..."
        Me.cmdEditLink.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdEditLink.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdCancel.Location = New System.Drawing.Point(648, 407)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(235, 32)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "E&xit"
        Me.cmdCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lvLists
        '
        Me.lvLists.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colList, Me.colSite, Me.colMessageClass})
        Me.lvLists.FullRowSelect = True
        Me.lvLists.HideSelection = False
        Me.lvLists.Location = New System.Drawing.Point(101, 26)
        Me.lvLists.MultiSelect = False
        Me.lvLists.Name = "lvLists"
        Me.lvLists.Size = New System.Drawing.Size(541, 425)
        Me.lvLists.SmallImageList = Me.ilSP
        Me.lvLists.TabIndex = 2
        Me.lvLists.UseCompatibleStateImageBehavior = False
        Me.lvLists.View = System.Windows.Forms.View.Details
        '
        'colList
        '
        Me.colList.Text = "List Name"
        Me.colList.Width = 148
        '
        'colSite
        '
        Me.colSite.Text = "SharePoint Site"
        Me.colSite.Width = 247
        '
        'colMessageClass
        '
        Me.colMessageClass.Text = "Form"
        Me.colMessageClass.Width = 134
        '
        'optExisting
        '
        Me.optExisting.AutoSize = True
        Me.optExisting.Checked = True
        Me.optExisting.Location = New System.Drawing.Point(141, 546)
        Me.optExisting.Name = "optExisting"
        Me.optExisting.Size = New System.Drawing.Size(331, 17)
        Me.optExisting.TabIndex = 9
        Me.optExisting.TabStop = True
        Me.optExisting.Text = "Existing SharePoint Lists that are already mapped and configured"
        Me.optExisting.UseVisualStyleBackColor = True
        '
        'optNew
        '
        Me.optNew.AutoSize = True
        Me.optNew.Location = New System.Drawing.Point(141, 523)
        Me.optNew.Name = "optNew"
        Me.optNew.Size = New System.Drawing.Size(196, 17)
        Me.optNew.TabIndex = 8
        Me.optNew.Text = "Add New SharePoint List && Mapping"
        Me.optNew.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(140, 577)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "For Outlook Item Type"
        '
        'cbTypes
        '
        Me.cbTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTypes.FormattingEnabled = True
        Me.cbTypes.Location = New System.Drawing.Point(141, 596)
        Me.cbTypes.Name = "cbTypes"
        Me.cbTypes.Size = New System.Drawing.Size(300, 21)
        Me.cbTypes.TabIndex = 11
        '
        'lblWarning
        '
        Me.lblWarning.ForeColor = System.Drawing.Color.Red
        Me.lblWarning.Location = New System.Drawing.Point(648, 166)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(232, 225)
        Me.lblWarning.TabIndex = 6
        Me.lblWarning.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lvTypes
        '
        Me.lvTypes.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvTypes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvTypes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvTypes.Dock = System.Windows.Forms.DockStyle.Left
        Me.lvTypes.FullRowSelect = True
        Me.lvTypes.HideSelection = False
        Me.lvTypes.LabelWrap = False
        Me.lvTypes.LargeImageList = Me.ImageList1
        Me.lvTypes.Location = New System.Drawing.Point(0, 0)
        Me.lvTypes.MultiSelect = False
        Me.lvTypes.Name = "lvTypes"
        Me.lvTypes.Scrollable = False
        Me.lvTypes.Size = New System.Drawing.Size(85, 460)
        Me.lvTypes.TabIndex = 0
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
        'cmdNewLink
        '
        Me.cmdNewLink.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdNewLink.ImageKey = "LinkedListAdd"
        Me.cmdNewLink.ImageList = Me.ilSP
        Me.cmdNewLink.Location = New System.Drawing.Point(648, 27)
        Me.cmdNewLink.Name = "cmdNewLink"
        Me.cmdNewLink.Size = New System.Drawing.Size(235, 32)
        Me.cmdNewLink.TabIndex = 3
        Me.cmdNewLink.Text = "New SharePoint Link..."
        Me.cmdNewLink.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdNewLink.UseVisualStyleBackColor = True
        '
        'lblExistingLists
        '
        Me.lblExistingLists.Location = New System.Drawing.Point(98, 6)
        Me.lblExistingLists.Name = "lblExistingLists"
        Me.lblExistingLists.Size = New System.Drawing.Size(539, 18)
        Me.lblExistingLists.TabIndex = 1
        Me.lblExistingLists.Text = "Existing SharePoint Lists that are already mapped and configured"
        Me.lblExistingLists.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ls
        '
        Me.ls.Image = CType(resources.GetObject("ls.Image"), System.Drawing.Image)
        Me.ls.Location = New System.Drawing.Point(85, 20)
        Me.ls.Name = "ls"
        Me.ls.Size = New System.Drawing.Size(13, 26)
        Me.ls.TabIndex = 21
        Me.ls.TabStop = False
        '
        'fChooseCommonLists
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(892, 460)
        Me.Controls.Add(Me.ls)
        Me.Controls.Add(Me.lblExistingLists)
        Me.Controls.Add(Me.cmdNewLink)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.cbTypes)
        Me.Controls.Add(Me.cmdDeleteLink)
        Me.Controls.Add(Me.cmdEditLink)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lvLists)
        Me.Controls.Add(Me.optExisting)
        Me.Controls.Add(Me.optNew)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lvTypes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fChooseCommonLists"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configure Common SharePoint Lists"
        CType(Me.ls, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdDeleteLink As Button
    Friend WithEvents cmdEditLink As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents lvLists As ListView
    Friend WithEvents colList As ColumnHeader
    Friend WithEvents colSite As ColumnHeader
    Friend WithEvents optExisting As RadioButton
    Friend WithEvents optNew As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents cbTypes As ComboBox
    Friend WithEvents lblWarning As Label
    Friend WithEvents lvTypes As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents cmdNewLink As Button
    Friend WithEvents lblExistingLists As Label
    Friend WithEvents ilSP As ImageList
    Friend WithEvents ls As PictureBox
    Friend WithEvents colMessageClass As ColumnHeader
End Class
