' Partial form code that reacts to message-class and post/mail choices by updating preview labels
' and saved settings, names Outlook item types, and opens the menus that start automatic
' SharePoint field creation. Each error-trapped handler jumps to its own label and passes Err and
' Erl to subGlobalErrorHandler with a handler name for context.
Imports Microsoft.Identity.Client
Imports System.Windows.Forms.ListViewItem
Imports System.Windows.Forms


Partial Public Class fMappings
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the preview from the combo text plus the trimmed custom suffix, e.g. "IPM.Post" and "
    ''' Invoice " give "IPM.Post.Invoice", while a blank or all-space suffix shows the combo text
    ''' alone; the selected index is then stored in ConfigureListSetting.strMailPostType.
    ''' </summary>
    Private Sub cboClass_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboClass.SelectedIndexChanged
10:     On Error GoTo cboClass_Click_Error
20:     If Trim(txtMessageClass.Text) <> "" Then
30:         lblCustomFormEg.Text = cboClass.Text + "." + Trim(txtMessageClass.Text)
40:     Else
50:         lblCustomFormEg.Text = cboClass.Text
60:     End If
70:     ConfigureListSetting.strMailPostType = cboClass.SelectedIndex
80:     Exit Sub
' Erl reports the numeric label (10 to 90) of the failing statement, so the handler can only
' locate the fault while those labels stay in place.
cboClass_Click_Error:

90:     Call subGlobalErrorHandler(Err, Erl, "fMappings.cboClass_Click", "")
    End Sub

    ''' <summary>
    ''' IPM.Note is shown only when the first (mail) entry is selected; otherwise IPM.Post is shown. LoadDefault
    ''' runs only when blnJustLoaded is False.
    ''' </summary>
    Private Sub cboPostMail_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPostMail.SelectedIndexChanged
10:     On Error GoTo cboPostMail_Click_Error
20:     If cboPostMail.SelectedIndex = 0 Then
30:         lblDefaultClass.Text = "IPM.Note"
40:     Else
50:         lblDefaultClass.Text = "IPM.Post"
60:     End If
70:     If blnJustLoaded = False Then LoadDefault()
80:     Exit Sub
cboPostMail_Click_Error:

90:     Call subGlobalErrorHandler(Err, Erl, "fMappings.cboPostMail_Click", "")
    End Sub

    ''' <summary>
    ''' Mail and post items share one name, and any item type not listed here returns the empty
    ''' string that strReturn starts with.
    ''' </summary>
    Private Function GetDefaultItemTypeName(ByVal intType As Microsoft.Office.Interop.Outlook.OlItemType) As String
        Dim strReturn As String = ""
        Select Case intType
            Case Microsoft.Office.Interop.Outlook.OlItemType.olAppointmentItem
                strReturn = "Appointment"
            Case Microsoft.Office.Interop.Outlook.OlItemType.olContactItem
                strReturn = "Contact"
            Case Microsoft.Office.Interop.Outlook.OlItemType.olJournalItem
                strReturn = "Journal"
            Case Microsoft.Office.Interop.Outlook.OlItemType.olMailItem, Microsoft.Office.Interop.Outlook.OlItemType.olPostItem
                strReturn = "Mail or Post"
            Case Microsoft.Office.Interop.Outlook.OlItemType.olTaskItem
                strReturn = "Task"
        End Select
        ' Assigning to the function name sets the value returned.
        GetDefaultItemTypeName = strReturn
    End Function

    Private Sub cmdCopyFromFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopyFromFolder.Click
    End Sub

#Region "Drop down list for options"
    ''' <summary>
    ''' Drop down list for the context menu
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub menuMapping_ButtonClick(sender As Object, e As EventArgs) Handles menuMapping.ButtonClick
        ' Clicking the main part of the button opens the same drop-down as its arrow, so both
        ' parts lead to the options.
        menuMapping.ShowDropDown()
    End Sub
#End Region


    Private Sub cmdAutoCreateSPFields_Click(sender As Object, e As EventArgs) Handles cmdAutoCreateSPFields.Click
        ' ctxFields holds the two creation choices that the handlers below respond to.
        ShowPopUpMenuButton(ctxFields, cmdAutoCreateSPFields)
    End Sub

    Private Sub AllFieldsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AllFieldsToolStripMenuItem.Click
        ' Only the all-fields path asks for confirmation, and AutoCreateFields runs only on a Yes
        ' answer.
        Dim intAnswer As MsgBoxResult
10:     On Error GoTo AllFieldsToolStripMenuItem_Click_Error
20:     intAnswer = MsgBox(LANG_CONFIRMATION_NEW_FIELDS_AUTO_CREATED_IN_SHAREPOINT, vbYesNo, "PeldeNor SharePoint Publisher Helper (Personal)")
30:     If intAnswer = vbYes Then
40:         AutoCreateFields(AutoCreateFieldsMode.All)
50:     End If
AllFieldsToolStripMenuItem_Click_Exit:
60:     Exit Sub
' Resuming at the exit label clears the error state and leaves through Exit Sub instead of falling
' off the handler.
AllFieldsToolStripMenuItem_Click_Error:

70:     Call subGlobalErrorHandler(Err, Erl, "fMappings.AllFieldsToolStripMenuItem_Click", "")
80:     Resume AllFieldsToolStripMenuItem_Click_Exit
    End Sub

    ''' <summary>
    ''' Unlike the all-fields choice, this one calls AutoCreateFields at once, with no confirmation.
    ''' </summary>
    Private Sub ForTheFollowingFieldsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ForTheFollowingFieldsToolStripMenuItem.Click
10:     On Error GoTo ForTheFollowingFieldsToolStripMenuItem_Click_Error
20:     AutoCreateFields(AutoCreateFieldsMode.UserChosenFields)
ForTheFollowingFieldsToolStripMenuItem_Click_Exit:
30:     Exit Sub
ForTheFollowingFieldsToolStripMenuItem_Click_Error:

40:     Call subGlobalErrorHandler(Err, Erl, "fMappings.ForTheFollowingFieldsToolStripMenuItem_Click", "")
50:     Resume ForTheFollowingFieldsToolStripMenuItem_Click_Exit
    End Sub

End Class
