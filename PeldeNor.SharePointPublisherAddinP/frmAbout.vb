Imports PeldeNor.SharePointPublisherHelperP

''' <summary>
''' Help > About: the product, its version and copyright, as the start-up form shows them.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
10:     On Error GoTo L0

20:     Me.Text = LANG_ABOUT
30:     cmdOK.Text = LANG_OK
40:     lblInfo.Text = My.Application.Info.ProductName & vbCrLf & String.Format("Version {0}", My.Application.Info.Version.ToString) & vbCrLf & My.Application.Info.Copyright

50:     Exit Sub
L0:
60:     Call subGlobalErrorHandler(Err, Erl(), "About.frmAbout_Load", "")
    End Sub

End Class
