' Shows an error report that the user can dismiss or pass to subOpenEmail.
Option Explicit On
Public Class frmErrorReport

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    Private Sub cmdOpenEmail_Click(sender As Object, e As EventArgs) Handles cmdOpenEmail.Click
        ' A hidden form keeps its controls, so txtReport is still readable after hiding.
        Me.Hide()
        subOpenEmail(Me.txtReport.Text)
    End Sub


    Private Sub frmErrorReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblTitle.Text = "PeldeNor SharePoint Publisher Helper (Personal)"
    End Sub
End Class
