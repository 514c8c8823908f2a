Imports PeldeNor.SharePointPublisherHelperP

Public Class frmSilent
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.SetDesktopLocation(My.Computer.Screen.WorkingArea.Width - Me.Width, My.Computer.Screen.WorkingArea.Height - Me.Height)

    End Sub

    ''' <summary>
    ''' Switching the timer off first makes this tick act once, so subMain runs a single time.
    ''' </summary>
    Private Sub timerSplash_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timerStartup.Tick

        timerStartup.Enabled = False
        subMain()

    End Sub

    Private Sub frmSilent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

10:     On Error GoTo L0

20:     Dim s As String = ""

30:     s = String.Format("Version {0}", My.Application.Info.Version.ToString)
40:     s &= vbCrLf & My.Application.Info.ProductName
50:     s &= vbCrLf & My.Application.Info.Copyright


60:     lblInfo.Text = s

70:     PipeServer.pipeName = "PeldeNor.DPOS"
80:     PipeServer.owner = Me


90:     Dim ts As New System.Threading.ThreadStart(AddressOf PipeServer.createPipeServer)

100:    Dim t As New System.Threading.Thread(ts)
110:    t.SetApartmentState(Threading.ApartmentState.STA)

120:    t.IsBackground = True
130:    t.Start()

140:    Exit Sub


' Erl() passes the numbered label of the failing line, so an error from t.Start() reports 130.
L0:
150:    subGlobalErrorHandler(Err, Erl(), "Main.frmSilentClient_Load", "")

    End Sub

    Private Sub timerUpdateCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerUpdateCheck.Tick
        timerUpdateCheck.Enabled = False
        subCheckUpgrade(True)
    End Sub
End Class
