Imports PeldeNor.SharePointPublisherHelperP

''' <summary>
''' State the add-in keeps while Outlook runs, its notification window and its web pages.
''' </summary>
Public Module mAddinGlobals

    ''' <summary>
    ''' Title of the add-in's notices and messages.
    ''' </summary>
    Friend Const ADDIN_TITLE As String = "PeldeNor SharePoint Publisher (Personal) Addin"

    Public objAddinInstance As AddinModule
    ''' <summary>
    ''' cMonitorFolder objects keyed by folder path; Nothing while no folder is monitored.
    ''' </summary>
    Public colFolderMonitors As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Name of the current folder's view, which ticks the entry of the views menu.
    ''' </summary>
    Public SelectedViewID As String = ""
    ''' <summary>
    ''' False once the trial has ended without a licence (registry value intSessionToken); folder
    ''' monitoring needs it.
    ''' </summary>
    Public blnValidSession As Boolean

    Private m_fSilentForm As frmSilent

    ''' <summary>
    ''' The splash form that hosts the pipe listener and the timers. It is made on first use, so it
    ''' exists when AddinStartupComplete shows it, and again for an add-in started after a shutdown.
    ''' </summary>
    Public Property fSilentForm As frmSilent
        Get
            If m_fSilentForm Is Nothing OrElse m_fSilentForm.IsDisposed Then m_fSilentForm = New frmSilent
            Return m_fSilentForm
        End Get
        Set(value As frmSilent)
            m_fSilentForm = value
        End Set
    End Property

    ''' <summary>
    ''' Shows a notice in the small window at the bottom right without waiting for the user.
    ''' </summary>
    Public Sub PopupMessage(ByVal strMessage As String, ByVal strTitle As String)
10:     On Error GoTo ErrorHandler
20:     If fPopupMessage Is Nothing OrElse fPopupMessage.IsDisposed Then fPopupMessage = New frmPopupMessage
30:     With fPopupMessage
40:         .Text = strTitle
50:         .lblMessage.Text = strMessage
60:         .Show()
70:         .tmrHide.Stop()
80:         .tmrHide.Start()
90:     End With
100:    Exit Sub
ErrorHandler:
110:    Call subGlobalErrorHandler(Err, Erl, "mAddinGlobals.PopupMessage", "")
    End Sub

    ''' <summary>
    ''' Opens the maker's home page in the web browser and returns its address.
    ''' </summary>
    Public Function ProductUrl() As String
        ProductUrl = fncProductSite()
        Call ExecuteShell(ProductUrl)
    End Function

    ''' <summary>
    ''' The code names no separate shop page, so buying a licence starts from the home page too.
    ''' </summary>
    Public Function PurchaseUrl() As String
        Return ProductUrl()
    End Function

End Module
