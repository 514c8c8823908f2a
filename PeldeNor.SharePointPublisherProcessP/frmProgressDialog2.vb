''' <summary>
''' Shows how far publishing a whole folder has come: pb counts the folder's items and lblProgress
''' says which one is being checked or published.
''' </summary>
Public Class frmProgressDialog2

    Private Sub frmProgressDialog2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = PeldeNor.SharePointPublisherHelperP.LANG_PLEASE_WAIT_PROCESSING
    End Sub

End Class
