''' <summary>
''' Small notification window at the bottom right of the screen. It hides itself after a while and
''' is shown again by the next PopupMessage.
''' </summary>
Public Class frmPopupMessage

    Sub New()
        InitializeComponent()
        Me.SetDesktopLocation(My.Computer.Screen.WorkingArea.Right - Me.Width, My.Computer.Screen.WorkingArea.Bottom - Me.Height)
    End Sub

    Private Sub tmrHide_Tick(sender As Object, e As EventArgs) Handles tmrHide.Tick
        tmrHide.Stop()
        Me.Hide()
    End Sub

End Class
