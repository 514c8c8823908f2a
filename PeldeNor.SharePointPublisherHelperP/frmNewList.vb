''' <summary>
''' Asks for the title, description and type of a new list. Like frmNewSite it is hidden, not
''' closed, so the caller reads tbTitle, tbDescription and ChosenListType afterwards.
''' </summary>
Public Class frmNewList

    ''' <summary>
    ''' The list types in the order of cmbTemplate's entries.
    ''' </summary>
    Private ReadOnly arrListTypes() As enCreateListType = {enCreateListType.GenericList, enCreateListType.IssueTracking,
        enCreateListType.Announcements, enCreateListType.Contacts, enCreateListType.Events, enCreateListType.Tasks}

    Public ReadOnly Property ChosenListType As enCreateListType
        Get
            Return arrListTypes(cmbTemplate.SelectedIndex)
        End Get
    End Property

    ''' <summary>
    ''' Call once per instance: each call adds the types to cmbTemplate again. intListType is the
    ''' type chosen at first.
    ''' </summary>
    Public Sub LoadListInfo(ChosenSiteParentURL As String, intListType As enCreateListType)
10:     On Error GoTo L0

20:     Me.Text = LANG_ENTER_LIST_INFO
30:     lblNewList.Text = LANG_LIST & " " & LANG_TO_BE_CREATED_UNDER
40:     lblParentSite.Text = mCommonCodes.fncClearEndSlash(ChosenSiteParentURL) & "/"
50:     lblTitle.Text = LANG_TITLE
60:     lblDescription.Text = LANG_DESCRIPTION
70:     lblTemplate.Text = LANG_TEMPLATE
80:     cmdCreate.Text = LANG_CREATE
90:     cmdCancel.Text = LANG_CANCEL
100:    cmbTemplate.Items.AddRange(New Object() {"Custom List", "Issue Tracking", "Announcements", "Contacts", "Calendar", "Tasks"})
110:    cmbTemplate.SelectedIndex = Array.IndexOf(arrListTypes, intListType)

120:    Exit Sub
' Any error skips the remaining steps, yet the form can still be shown.
L0:
130:    modErrorHandling.subGlobalErrorHandler(Err, Erl(), "frmNewList.LoadListInfo", "")
140:    Err.Clear()
    End Sub

    Private Sub cmdCreate_Click(sender As Object, e As EventArgs) Handles cmdCreate.Click
        If Trim(tbTitle.Text) = "" Then
            lblWarning.Text = "Title for the list is required!"
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub

End Class
