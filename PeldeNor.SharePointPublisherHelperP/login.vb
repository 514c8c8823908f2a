''' <summary>
''' Asks for the credentials of the site in lblConnectingTo. Closing it with OK leaves them in
''' UserName, Password, Domain and AuthenticationMode and clears Cancelled; closing it any other way
''' sets Cancelled and changes nothing.
''' </summary>
Public Class login

    Private Sub login_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
10:     On Error GoTo L0
20:     lblUserName.Text = LANG_USER_NAME
30:     lblPassword.Text = LANG_PASSWORD
40:     lblDomain.Text = LANG_DOMAIN
50:     lblAuthenticationMode.Text = LANG_LOGIN_AUTHENTICATION_MODE
60:     cmdOK.Text = LANG_OK
70:     cmdCancel.Text = LANG_CANCEL
80:     cboAuthenticationMode.Items.AddRange([Enum].GetNames(GetType(SPAuthenticationMode)))
90:     cboAuthenticationMode.SelectedIndex = AuthenticationMode
100:    txtUserName.Text = UserName
110:    txtDomain.Text = Domain
120:    Exit Sub
L0:
130:    subGlobalErrorHandler(Err, Erl, "login.login_Load", "")
    End Sub

    Private Sub login_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
10:     On Error GoTo L0
20:     Cancelled = DialogResult <> DialogResult.OK
30:     If Not Cancelled Then
40:         UserName = Trim(txtUserName.Text)
50:         Password = txtPassword.Text
60:         Domain = Trim(txtDomain.Text)
70:         AuthenticationMode = cboAuthenticationMode.SelectedIndex
80:     End If
90:     Exit Sub
L0:
100:    subGlobalErrorHandler(Err, Erl, "login.login_FormClosing", "")
    End Sub

End Class
