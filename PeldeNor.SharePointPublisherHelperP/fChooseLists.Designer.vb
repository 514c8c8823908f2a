<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fChooseLists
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fChooseLists))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.optNew = New System.Windows.Forms.RadioButton()
        Me.optExisting = New System.Windows.Forms.RadioButton()
        Me.lvLists = New System.Windows.Forms.ListView()
        Me.colList = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colSite = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colMessageClass = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ilSP = New System.Windows.Forms.ImageList(Me.components)
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lvTypes = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblExistingLists = New System.Windows.Forms.Label()
        Me.cmdNewLink = New System.Windows.Forms.Button()
        Me.cmdDeleteLink = New System.Windows.Forms.Button()
        Me.cmdEditLink = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.ls = New System.Windows.Forms.PictureBox()
        CType(Me.ls, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(220, 525)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(258, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Which SharePoint List Mapping do you want to load?"
        '
        'optNew
        '
        Me.optNew.AutoSize = True
        Me.optNew.Location = New System.Drawing.Point(223, 550)
        Me.optNew.Name = "optNew"
        Me.optNew.Size = New System.Drawing.Size(196, 17)
        Me.optNew.TabIndex = 9
        Me.optNew.Text = "Add New SharePoint List && Mapping"
        Me.optNew.UseVisualStyleBackColor = True
        '
        'optExisting
        '
        Me.optExisting.AutoSize = True
        Me.optExisting.Checked = True
        Me.optExisting.Location = New System.Drawing.Point(223, 573)
        Me.optExisting.Name = "optExisting"
        Me.optExisting.Size = New System.Drawing.Size(331, 17)
        Me.optExisting.TabIndex = 10
        Me.optExisting.TabStop = True
        Me.optExisting.Text = "Existing SharePoint Lists that are already mapped and configured"
        Me.optExisting.UseVisualStyleBackColor = True
        '
        'lvLists
        '
        Me.lvLists.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colList, Me.colSite, Me.colMessageClass})
        Me.lvLists.FullRowSelect = True
        Me.lvLists.HideSelection = False
        Me.lvLists.Location = New System.Drawing.Point(103, 22)
        Me.lvLists.MultiSelect = False
        Me.lvLists.Name = "lvLists"
        Me.lvLists.Size = New System.Drawing.Size(511, 368)
        Me.lvLists.SmallImageList = Me.ilSP
        Me.lvLists.TabIndex = 2
        Me.lvLists.UseCompatibleStateImageBehavior = False
        Me.lvLists.View = System.Windows.Forms.View.Details
        '
        'colList
        '
        Me.colList.Text = "List Name"
        Me.colList.Width = 161
        '
        'colSite
        '
        Me.colSite.Text = "SharePoint Site"
        Me.colSite.Width = 257
        '
        'colMessageClass
        '
        Me.colMessageClass.Text = "Form"
        Me.colMessageClass.Width = 82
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
        'lblWarning
        '
        Me.lblWarning.ForeColor = System.Drawing.Color.Red
        Me.lblWarning.Location = New System.Drawing.Point(620, 144)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(233, 193)
        Me.lblWarning.TabIndex = 6
        Me.lblWarning.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.lvTypes.Size = New System.Drawing.Size(85, 399)
        Me.lvTypes.TabIndex = 0
        Me.lvTypes.UseCompatibleStateImageBehavior = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 211
        '
        'lblExistingLists
        '
        Me.lblExistingLists.Location = New System.Drawing.Point(100, 1)
        Me.lblExistingLists.Name = "lblExistingLists"
        Me.lblExistingLists.Size = New System.Drawing.Size(664, 18)
        Me.lblExistingLists.TabIndex = 1
        Me.lblExistingLists.Text = "Existing SharePoint Lists that are already mapped and configured"
        Me.lblExistingLists.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdNewLink
        '
        Me.cmdNewLink.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdNewLink.ImageKey = "LinkedListAdd"
        Me.cmdNewLink.ImageList = Me.ilSP
        Me.cmdNewLink.Location = New System.Drawing.Point(620, 22)
        Me.cmdNewLink.Name = "cmdNewLink"
        Me.cmdNewLink.Size = New System.Drawing.Size(233, 32)
        Me.cmdNewLink.TabIndex = 3
        Me.cmdNewLink.Text = "New SharePoint Link"
        Me.cmdNewLink.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdNewLink.UseVisualStyleBackColor = True
        '
        'cmdDeleteLink
        '
        Me.cmdDeleteLink.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdDeleteLink.ImageKey = "LinkedListDelete"
        Me.cmdDeleteLink.ImageList = Me.ilSP
        Me.cmdDeleteLink.Location = New System.Drawing.Point(620, 98)
        Me.cmdDeleteLink.Name = "cmdDeleteLink"
        Me.cmdDeleteLink.Size = New System.Drawing.Size(233, 32)
        Me.cmdDeleteLink.TabIndex = 5
        Me.cmdDeleteLink.Text = "Delete SharePoint Link"
        Me.cmdDeleteLink.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdDeleteLink.UseVisualStyleBackColor = True
        '
        'cmdEditLink
        '
        Me.cmdEditLink.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdEditLink.ImageKey = "LinkedListEdit"
        Me.cmdEditLink.ImageList = Me.ilSP
        Me.cmdEditLink.Location = New System.Drawing.Point(620, 60)
        Me.cmdEditLink.Name = "cmdEditLink"
        Me.cmdEditLink.Size = New System.Drawing.Size(233, 32)
        Me.cmdEditLink.TabIndex = 4
        Me.cmdEditLink.Text = "Edit SharePoint Link..."
        Me.cmdEditLink.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdEditLink.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdCancel.Location = New System.Drawing.Point(620, 346)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(233, 32)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "E&xit"
        Me.cmdCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'ls
        '
        Me.ls.Image = CType(resources.GetObject("ls.Image"), System.Drawing.Image)
        Me.ls.Location = New System.Drawing.Point(85, 20)
        Me.ls.Name = "ls"
        Me.ls.Size = New System.Drawing.Size(13, 26)
        Me.ls.TabIndex = 26
        Me.ls.TabStop = False
        '
        'fChooseLists
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(865, 399)
        Me.Controls.Add(Me.ls)
        Me.Controls.Add(Me.cmdNewLink)
        Me.Controls.Add(Me.cmdDeleteLink)
        Me.Controls.Add(Me.cmdEditLink)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblExistingLists)
        Me.Controls.Add(Me.lvTypes)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.lvLists)
        Me.Controls.Add(Me.optExisting)
        Me.Controls.Add(Me.optNew)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fChooseLists"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configure SharePoint Lists for this Folder"
        Me.TopMost = True
        CType(Me.ls, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optNew As System.Windows.Forms.RadioButton
    Friend WithEvents optExisting As System.Windows.Forms.RadioButton
    Friend WithEvents lvLists As System.Windows.Forms.ListView
    Friend WithEvents colSite As System.Windows.Forms.ColumnHeader
    Friend WithEvents colList As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents lvTypes As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblExistingLists As System.Windows.Forms.Label
    Friend WithEvents cmdNewLink As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteLink As System.Windows.Forms.Button
    Friend WithEvents cmdEditLink As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents ilSP As System.Windows.Forms.ImageList
    Friend WithEvents ls As System.Windows.Forms.PictureBox
    Friend WithEvents colMessageClass As System.Windows.Forms.ColumnHeader
End Class
