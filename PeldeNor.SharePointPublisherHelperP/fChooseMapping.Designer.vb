<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fChooseMapping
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fChooseMapping))
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lvLists = New System.Windows.Forms.ListView()
        Me.colList = New System.Windows.Forms.ColumnHeader()
        Me.colSite = New System.Windows.Forms.ColumnHeader()
        Me.lblChoose = New System.Windows.Forms.Label()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.lblCurrentFolder = New System.Windows.Forms.Label()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(501, 59)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(192, 28)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "Copy and Confirm"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(501, 93)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(192, 28)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "E&xit"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lvLists
        '
        Me.lvLists.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colList, Me.colSite})
        Me.lvLists.FullRowSelect = True
        Me.lvLists.Location = New System.Drawing.Point(12, 57)
        Me.lvLists.MultiSelect = False
        Me.lvLists.Name = "lvLists"
        Me.lvLists.Size = New System.Drawing.Size(483, 222)
        Me.lvLists.TabIndex = 6
        Me.lvLists.UseCompatibleStateImageBehavior = False
        Me.lvLists.View = System.Windows.Forms.View.Details
        '
        'colList
        '
        Me.colList.Text = "List Name"
        Me.colList.Width = 172
        '
        'colSite
        '
        Me.colSite.Text = "SharePoint Site"
        Me.colSite.Width = 287
        '
        'lblChoose
        '
        Me.lblChoose.AutoSize = True
        Me.lblChoose.Location = New System.Drawing.Point(12, 37)
        Me.lblChoose.Name = "lblChoose"
        Me.lblChoose.Size = New System.Drawing.Size(333, 13)
        Me.lblChoose.TabIndex = 9
        Me.lblChoose.Text = "Choose an existing mapping done for the following SharePoint lists on"
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = True
        Me.lblFrom.Location = New System.Drawing.Point(12, 9)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(105, 13)
        Me.lblFrom.TabIndex = 10
        Me.lblFrom.Text = "From Outlook Folder:"
        '
        'lblCurrentFolder
        '
        Me.lblCurrentFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentFolder.Location = New System.Drawing.Point(123, 9)
        Me.lblCurrentFolder.Name = "lblCurrentFolder"
        Me.lblCurrentFolder.Size = New System.Drawing.Size(372, 21)
        Me.lblCurrentFolder.TabIndex = 11
        '
        'lblWarning
        '
        Me.lblWarning.ForeColor = System.Drawing.Color.Red
        Me.lblWarning.Location = New System.Drawing.Point(12, 282)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(481, 19)
        Me.lblWarning.TabIndex = 12
        '
        'fChooseMapping
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(702, 305)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.lblCurrentFolder)
        Me.Controls.Add(Me.lblFrom)
        Me.Controls.Add(Me.lblChoose)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lvLists)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fChooseMapping"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Existing Mappings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lvLists As System.Windows.Forms.ListView
    Friend WithEvents colList As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSite As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblChoose As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblCurrentFolder As System.Windows.Forms.Label
    Friend WithEvents lblWarning As System.Windows.Forms.Label
End Class
