Imports System.Threading.Tasks

Imports Microsoft.SharePoint.Client

Imports Microsoft.Identity.Client 'MSAL.


Module mAccessToken
    Public Const LANG_ACCESS_TOKEN As String = "actk"

    ' The Application (client) ID that the Microsoft Entra admin center - App registrations experience assigned to your app.
    Private Const ClientId As String = "YOUR_CLIENT_ID"

    ' Alternatively, use "organizations" or "common" for the organizations or common endpoints.
    Dim TenantId As String

    Dim Scopes As String()

    ' Store the access token for the duration of our run.
    Dim _accessToken As String

    ' Client kept for the run so its in-memory token cache holds the signed-in account.
    Dim _app As IPublicClientApplication
    Dim _appTenantId As String

    Public blnTriedAccessToken As Boolean = False

    ''' <summary>
    ''' Office 365 sites are those in SharePoint Online's own domain; they sign in through MSAL.
    ''' </summary>
    Public Function IsOffice365Site(ByVal strSiteURL As String) As Boolean
        On Error Resume Next
        Return LCase(New Uri(strSiteURL).Host).EndsWith(".sharepoint.com")
    End Function

    Public Function GetAccessTokenFromSharePointServer(ByVal localUserEmail As String, SharePointSiteUrl As String) As ClientContext

        Dim strKey As String
        Dim blnError As Boolean
        Dim objContext As Microsoft.SharePoint.Client.ClientContext = Nothing
        Dim strRootSiteUrl As String

        strKey = ""
        blnError = False

        strRootSiteUrl = GetRootSiteURL(SharePointSiteUrl)
        strRootSiteUrl = Trim(EncodeFolderPath(strRootSiteUrl))
        ' TenantId and Scopes are module fields read by GetAccessTokenAsync, so they must be set
        ' before it runs.
        TenantId = ExtractDomainFromEmail(localUserEmail)
        Scopes = {fncClearEndSlash(SharePointSiteUrl) & "/.default"}

        ' The token is stored under the encoded root site URL, so all sites under one root read
        ' and overwrite the same value.
        strKey = ReadSettingFromRegistry(strRootSiteUrl, LANG_ACCESS_TOKEN, "")

        If strKey <> "" Then
            Try
                objContext = GetClientContext(New Uri(SharePointSiteUrl), strKey)
                If objContext Is Nothing = False Then
                    ' Set as soon as a context is built from a stored token, before the query
                    ' below checks that token.
                    blnTriedAccessToken = True
                    blnError = False
                End If
            Catch ex As Exception
                blnError = True
            End Try
        End If

        ' A stored token may have expired; the Title query forces a round trip to prove it works,
        ' and on failure the stored value is cleared so it is not reused on the next run.
        If objContext Is Nothing = False Then
            Try
                Dim objWeb As Web = Nothing
                objWeb = objContext.Web
                objContext.Load(objWeb, Function(w) w.Title)
                objContext.ExecuteQuery()

                blnError = False
            Catch ex As Exception
                blnError = True
                objContext = Nothing
                WriteSettingToRegistry(strRootSiteUrl, LANG_ACCESS_TOKEN, "")
            End Try
        End If

        ' Fallback order: a silent request with a cached account first, and interactive sign-in
        ' only if the silent call throws.
        If objContext Is Nothing = True Or blnError = True Then
            ' Wait blocks the caller until both attempts finish, so this function stays
            ' synchronous.
            Task.Run(Async Function()
                         Try
                             strKey = Await GetAccessTokenAsync(False)
                             blnError = False
                         Catch ex As Exception
                             blnError = True
                         End Try

                         If blnError = True Then
                             'Either work with Azure AD App or Departmental App Registration.
                             Try
                                 strKey = Await GetAccessTokenAsync(True)
                             Catch ex As Exception
                                 Return
                             End Try
                         End If

                         Try
                             objContext = GetClientContext(New Uri(SharePointSiteUrl), strKey)
                             ' Only a non-empty token is saved for reuse on later runs.
                             If strKey <> "" Then
                                 WriteSettingToRegistry(strRootSiteUrl, LANG_ACCESS_TOKEN, strKey)
                             End If
                         Catch ex As Exception
                             MsgBox(String.Format("An error occurred 2: {0}", ex.Message))
                         End Try
                     End Function).Wait()
        End If

        Return objContext

    End Function

    ''' <summary>
    ''' Acquire an access token for the SharePoint scopes, either silently
    ''' from a cached account or through an interactive sign-in.
    ''' </summary>
    ''' <param name="blnInteractive">True to show the interactive sign-in</param>
    Public Async Function GetAccessTokenAsync(Optional blnInteractive As Boolean = False) As Task(Of String)
        ' FirstOrDefault gives Nothing when the cache has no account; the silent call then throws,
        ' which sends the caller to interactive sign-in.
        If _app Is Nothing OrElse _appTenantId <> TenantId Then
            _app = PublicClientApplicationBuilder.Create(ClientId).WithAuthority(AzureCloudInstance.AzurePublic, TenantId, True).WithDefaultRedirectUri().Build()
            _appTenantId = TenantId
        End If
        Dim app As IPublicClientApplication = _app
        Dim accounts As IEnumerable(Of IAccount) = Await app.GetAccountsAsync()
        Dim result As AuthenticationResult

        If Not blnInteractive Then
            result = Await app.AcquireTokenSilent(Scopes, accounts.FirstOrDefault()).ExecuteAsync()
        Else
            result = Await app.AcquireTokenInteractive(Scopes).ExecuteAsync()
        End If

        Return result.AccessToken
    End Function

    ''' <summary>
    ''' Get a ClientContext object for specified Web URL, utilizing the
    ''' access token obtained via MSAL
    ''' </summary>
    ''' <param name="webUri">Web Url of the SharePoint site to connect to</param>
    ''' <param name="accessToken">Access token for webUri SharePoint site obtained via MSAL</param>
    Public Function GetClientContext(webUri As Uri, accessToken As String) As ClientContext
        Dim context = New ClientContext(webUri)
        AddHandler context.ExecutingWebRequest,
            AddressOf Context_ExecutingWebRequest
        ' The token lives in this module field rather than in the context, so every context made
        ' here sends the token from the latest call to this function.
        _accessToken = accessToken
        Return context
    End Function

    ''' <summary>
    ''' Event handler that fires whenever a request is sent to the SharePoint
    ''' server. We use this to add the Authorization HTTP header to the request
    ''' sent to the SharePoint server.
    ''' </summary>
    Private Sub Context_ExecutingWebRequest(sender As Object, e As WebRequestEventArgs)
        ' Insert the access token in the request.
        e.WebRequestExecutor.RequestHeaders("Authorization") =
            "Bearer " + _accessToken
    End Sub

End Module
