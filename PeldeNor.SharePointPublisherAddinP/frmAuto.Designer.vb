<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAuto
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSelectAnOption = New System.Windows.Forms.Label()
        Me.lblSelectedMailbox = New System.Windows.Forms.Label()
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.cmdPickFolder = New System.Windows.Forms.Button()
        Me.lblSharePointList = New System.Windows.Forms.Label()
        Me.cboList = New System.Windows.Forms.ComboBox()
        Me.cmdAddFolder = New System.Windows.Forms.Button()
        Me.lblMonitoredFoldersList = New System.Windows.Forms.Label()
        Me.lvwFolders = New System.Windows.Forms.ListView()
        Me.cmdActivateAll = New System.Windows.Forms.Button()
        Me.cmdDeactivateAll = New System.Windows.Forms.Button()
        Me.cmdRemove = New System.Windows.Forms.Button()
        Me.cmdRemoveAll = New System.Windows.Forms.Button()
        Me.chkPublishUnprocessedItemsAtStartup = New System.Windows.Forms.CheckBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.colActive = New System.Windows.Forms.ColumnHeader()
        Me.colFolder = New System.Windows.Forms.ColumnHeader()
        Me.colList = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'lblSelectAnOption
        '
        Me.lblSelectAnOption.Location = New System.Drawing.Point(12, 12)
        Me.lblSelectAnOption.Name = "lblSelectAnOption"
        Me.lblSelectAnOption.Size = New System.Drawing.Size(608, 13)
        Me.lblSelectAnOption.TabIndex = 0
        Me.lblSelectAnOption.Text = "Specify an Outlook Folder for automatic publishing to a SharePoint List"
        '
        'lblSelectedMailbox
        '
        Me.lblSelectedMailbox.Location = New System.Drawing.Point(12, 37)
        Me.lblSelectedMailbox.Name = "lblSelectedMailbox"
        Me.lblSelectedMailbox.Size = New System.Drawing.Size(132, 13)
        Me.lblSelectedMailbox.TabIndex = 1
        Me.lblSelectedMailbox.Text = "New Selected mailbox/folder"
        '
        'txtFolder
        '
        Me.txtFolder.ReadOnly = True
        Me.txtFolder.Location = New System.Drawing.Point(150, 34)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.Size = New System.Drawing.Size(330, 20)
        Me.txtFolder.TabIndex = 2
        '
        'cmdPickFolder
        '
        Me.cmdPickFolder.UseVisualStyleBackColor = True
        Me.cmdPickFolder.Location = New System.Drawing.Point(490, 31)
        Me.cmdPickFolder.Name = "cmdPickFolder"
        Me.cmdPickFolder.Size = New System.Drawing.Size(130, 26)
        Me.cmdPickFolder.TabIndex = 3
        Me.cmdPickFolder.Text = "Select Folder..."
        '
        'lblSharePointList
        '
        Me.lblSharePointList.Location = New System.Drawing.Point(12, 67)
        Me.lblSharePointList.Name = "lblSharePointList"
        Me.lblSharePointList.Size = New System.Drawing.Size(132, 13)
        Me.lblSharePointList.TabIndex = 4
        Me.lblSharePointList.Text = "SharePoint List"
        '
        'cboList
        '
        Me.cboList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboList.Location = New System.Drawing.Point(150, 64)
        Me.cboList.Name = "cboList"
        Me.cboList.Size = New System.Drawing.Size(330, 21)
        Me.cboList.TabIndex = 5
        '
        'cmdAddFolder
        '
        Me.cmdAddFolder.UseVisualStyleBackColor = True
        Me.cmdAddFolder.Location = New System.Drawing.Point(490, 61)
        Me.cmdAddFolder.Name = "cmdAddFolder"
        Me.cmdAddFolder.Size = New System.Drawing.Size(130, 26)
        Me.cmdAddFolder.TabIndex = 6
        Me.cmdAddFolder.Text = "Confirm && Add"
        '
        'lblMonitoredFoldersList
        '
        Me.lblMonitoredFoldersList.Location = New System.Drawing.Point(12, 100)
        Me.lblMonitoredFoldersList.Name = "lblMonitoredFoldersList"
        Me.lblMonitoredFoldersList.Size = New System.Drawing.Size(468, 13)
        Me.lblMonitoredFoldersList.TabIndex = 7
        Me.lblMonitoredFoldersList.Text = "Monitored Folders list"
        '
        'lvwFolders
        '
        Me.lvwFolders.CheckBoxes = True
        Me.lvwFolders.FullRowSelect = True
        Me.lvwFolders.HideSelection = False
        Me.lvwFolders.View = System.Windows.Forms.View.Details
        Me.lvwFolders.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colActive, Me.colFolder, Me.colList})
        Me.lvwFolders.Location = New System.Drawing.Point(12, 118)
        Me.lvwFolders.Name = "lvwFolders"
        Me.lvwFolders.Size = New System.Drawing.Size(468, 200)
        Me.lvwFolders.TabIndex = 8
        '
        'cmdActivateAll
        '
        Me.cmdActivateAll.UseVisualStyleBackColor = True
        Me.cmdActivateAll.Location = New System.Drawing.Point(490, 118)
        Me.cmdActivateAll.Name = "cmdActivateAll"
        Me.cmdActivateAll.Size = New System.Drawing.Size(130, 26)
        Me.cmdActivateAll.TabIndex = 9
        Me.cmdActivateAll.Text = "Activate All"
        '
        'cmdDeactivateAll
        '
        Me.cmdDeactivateAll.UseVisualStyleBackColor = True
        Me.cmdDeactivateAll.Location = New System.Drawing.Point(490, 150)
        Me.cmdDeactivateAll.Name = "cmdDeactivateAll"
        Me.cmdDeactivateAll.Size = New System.Drawing.Size(130, 26)
        Me.cmdDeactivateAll.TabIndex = 10
        Me.cmdDeactivateAll.Text = "De-activate All"
        '
        'cmdRemove
        '
        Me.cmdRemove.UseVisualStyleBackColor = True
        Me.cmdRemove.Location = New System.Drawing.Point(490, 182)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(130, 26)
        Me.cmdRemove.TabIndex = 11
        Me.cmdRemove.Text = "Remove"
        '
        'cmdRemoveAll
        '
        Me.cmdRemoveAll.UseVisualStyleBackColor = True
        Me.cmdRemoveAll.Location = New System.Drawing.Point(490, 214)
        Me.cmdRemoveAll.Name = "cmdRemoveAll"
        Me.cmdRemoveAll.Size = New System.Drawing.Size(130, 26)
        Me.cmdRemoveAll.TabIndex = 12
        Me.cmdRemoveAll.Text = "Remove All"
        '
        'chkPublishUnprocessedItemsAtStartup
        '
        Me.chkPublishUnprocessedItemsAtStartup.UseVisualStyleBackColor = True
        Me.chkPublishUnprocessedItemsAtStartup.Location = New System.Drawing.Point(12, 326)
        Me.chkPublishUnprocessedItemsAtStartup.Name = "chkPublishUnprocessedItemsAtStartup"
        Me.chkPublishUnprocessedItemsAtStartup.Size = New System.Drawing.Size(608, 20)
        Me.chkPublishUnprocessedItemsAtStartup.TabIndex = 13
        Me.chkPublishUnprocessedItemsAtStartup.Text = "Publish un-processed items from these monitored folders to SharePoint at Outlook Startup."
        '
        'cmdSave
        '
        Me.cmdSave.UseVisualStyleBackColor = True
        Me.cmdSave.Location = New System.Drawing.Point(370, 356)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(120, 26)
        Me.cmdSave.TabIndex = 14
        Me.cmdSave.Text = "Save"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.UseVisualStyleBackColor = True
        Me.cmdCancel.Location = New System.Drawing.Point(500, 356)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(120, 26)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "Cancel"
        '
        'colActive
        '
        Me.colActive.Text = "Active"
        Me.colActive.Width = 50
        '
        'colFolder
        '
        Me.colFolder.Text = "Folder"
        Me.colFolder.Width = 220
        '
        'colList
        '
        Me.colList.Text = "SharePoint List"
        Me.colList.Width = 190
        '
        'frmAuto
        '
        Me.AcceptButton = Me.cmdSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(634, 394)
        Me.Controls.Add(Me.lblSelectAnOption)
        Me.Controls.Add(Me.lblSelectedMailbox)
        Me.Controls.Add(Me.txtFolder)
        Me.Controls.Add(Me.cmdPickFolder)
        Me.Controls.Add(Me.lblSharePointList)
        Me.Controls.Add(Me.cboList)
        Me.Controls.Add(Me.cmdAddFolder)
        Me.Controls.Add(Me.lblMonitoredFoldersList)
        Me.Controls.Add(Me.lvwFolders)
        Me.Controls.Add(Me.cmdActivateAll)
        Me.Controls.Add(Me.cmdDeactivateAll)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdRemoveAll)
        Me.Controls.Add(Me.chkPublishUnprocessedItemsAtStartup)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAuto"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Automatic Real-time publishing"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSelectAnOption As System.Windows.Forms.Label
    Friend WithEvents lblSelectedMailbox As System.Windows.Forms.Label
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    Friend WithEvents cmdPickFolder As System.Windows.Forms.Button
    Friend WithEvents lblSharePointList As System.Windows.Forms.Label
    Friend WithEvents cboList As System.Windows.Forms.ComboBox
    Friend WithEvents cmdAddFolder As System.Windows.Forms.Button
    Friend WithEvents lblMonitoredFoldersList As System.Windows.Forms.Label
    Friend WithEvents lvwFolders As System.Windows.Forms.ListView
    Friend WithEvents cmdActivateAll As System.Windows.Forms.Button
    Friend WithEvents cmdDeactivateAll As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents cmdRemoveAll As System.Windows.Forms.Button
    Friend WithEvents chkPublishUnprocessedItemsAtStartup As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents colActive As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFolder As System.Windows.Forms.ColumnHeader
    Friend WithEvents colList As System.Windows.Forms.ColumnHeader
End Class
