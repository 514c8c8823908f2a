''' <summary>
''' Shown without a modal loop by showProgressDialog while the processor works, and closed by
''' EndProgressDialog.
''' </summary>
Public Class frmProgressDialog

    Private Sub frmProgressDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = LANG_PLEASE_WAIT_PROCESSING
    End Sub

End Class
