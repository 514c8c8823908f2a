' Wraps the SharePoint client object model for one site: Authenticate stores the address in Url
' and has AuthenticateCredential build the shared ClientContext, which every later member needs,
' because context starts as Nothing. Most list and item members then run one retry loop: queue the
' work, call ReadCredential on the first pass, run ExecuteQuery, and on failure classify the error
' with GetErrorType. A ListDontExist error ends the loop; other errors let ExecuteActionAgain
' prompt and rebuild the context with AuthenticateCredential(, False). After a prompted retry
' succeeds, SaveCredential keeps the credentials and SaveCurrentUserInfoToRegistry records the
' user. Most members log errors through subGlobalErrorHandler instead of raising them.
Imports System
Imports System.IO
Imports System.Linq.Expressions
Imports Microsoft.VisualBasic
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Client
Imports System.Web
Imports System.Net
Imports Microsoft.SharePoint.Client.Utilities
Imports System.Windows.Forms
Imports System.Security
Imports System.Linq

Public Class cCSOM
    ''' <summary>
    ''' Stays Nothing until AuthenticateCredential builds it. It is rebuilt when it is Nothing, when a
    ''' retry brings the credentials just entered, or when AuthenticationMode differs from
    ''' PreviousAuthenticationMode.
    ''' </summary>
    Private context As ClientContext = Nothing
    ''' <summary>
    ''' Site address set by Authenticate, even when empty. AuthenticateCredential falls back to it
    ''' when no SiteURL is given, and the retry loops pass it to ReadCredential, SaveCredential and
    ''' the login dialog.
    ''' </summary>
    Private Url As String
    ''' <summary>
    ''' Set True after a successful query and False when a failure goes to the credential prompt, in
    ''' the retry loops that touch it.
    ''' </summary>
    Private blnValidContext As Boolean = False
    ''' <summary>
    ''' Re-pointed to context.Web at the start of each attempt in most retry loops, so a retry
    ''' queues its work on the rebuilt context. QueueWebSite and the attachment lambdas read it
    ''' right after ExecuteQueryAgainUntilDone has set it.
    ''' </summary>
    Private web As Client.Web = Nothing

    ''' <summary>
    ''' Returns True once AuthenticateCredential raises no error, which does not prove the site is
    ''' reachable. For an Office 365 site with a blank UserName, or an AuthenticationMode that none
    ''' of its branches handle, no new context is built. An empty strSPSiteURL returns False without
    ''' trying. The first pass reads stored credentials; after the user accepts the login prompt,
    ''' later passes use the entered values, and those are saved only when one of them succeeds.
    ''' </summary>
    Public Function Authenticate(ByVal strSPSiteURL As String) As Boolean

10:     On Error GoTo ERROR_HANDLER
20:     Dim RtrnValue As Boolean = True
30:     Dim intErrNumber As Integer = 0
40:     Dim blnReadCredential As Boolean = True
50:     Dim errObject As ErrObject = Nothing
        ' Assigned before the empty check, so even an empty argument replaces the address the
        ' other members use.
        Url = strSPSiteURL
60:     If Url <> "" Then
            ' Each pass is one attempt. It ends in success, in a False result that carries no
            ' error object, or in the user declining to retry.
            While True
70:             RtrnValue = AuthenticateCredential(, blnReadCredential, errObject, intErrNumber)
80:             If RtrnValue = True Then
                    ' On success, control skips the cleanup below and reaches the tail, which
                    ' calls SaveCredential only when an accepted prompt turned blnReadCredential
                    ' off.
                    GoTo 230
90:             ElseIf errObject Is Nothing Then
                    ' AuthenticateCredential leaves errObject Nothing when its own handler logged
                    ' the error, so there is nothing to classify and the loop is left with False.
                    GoTo 190
                End If
                ' Joins the error text with the Erl value that AuthenticateCredential reported
                ' through strLineNumber.
                Dim strErrDesc As String
100:            strErrDesc = errObject.Description & " (AuthenticateCredential = " & intErrNumber & ")"
                ' blnRepeatAction is not passed, so ExecuteActionAgain treats this as a first
                ' failure: a non-empty description clears the dialog's warning, and when
                ' blnTriedAccessToken is set it empties the stored token and asks for a retry
                ' without showing the dialog.
                Dim CSOMErrorType As CSOMErrorType
110:            CSOMErrorType = GetErrorType(errObject)
120:            If ExecuteActionAgain(CSOMErrorType, strErrDesc) Then
130:                blnReadCredential = False
                Else
                    ' Reached when the user cancelled, the network check failed or the error type
                    ' needs no prompt; RtrnValue is still False from the last attempt.
                    Exit While
                End If
140:            Err.Clear()
150:            errObject = Nothing
160:        End While
190:        errObject = Nothing
200:        Err.Clear()

210:        GoTo 320
230:        On Error GoTo ERROR_HANDLER
280:        If Not blnReadCredential Then
290:            SaveCredential(Url)
300:        End If
320:        errObject = Nothing
330:    Else
340:        RtrnValue = False
350:    End If
360:    Return RtrnValue
' Logs the error and returns False.
ERROR_HANDLER:
380:    subGlobalErrorHandler(Err, Erl, "SharePointObject.Authenticate", "")

    End Function
    ''' <summary>
    ''' Does nothing and returns True if a context exists, blnReadCredential is set and the
    ''' authentication mode is unchanged. Otherwise it builds a new ClientContext for SiteURL, or for
    ''' Url when SiteURL is empty; a retry passes False to use the credentials just entered.
    ''' </summary>
    Private Function AuthenticateCredential(Optional ByVal SiteURL As String = "", Optional ByVal blnReadCredential As Boolean = True, Optional ByRef errObject As ErrObject = Nothing _
    , Optional ByRef strLineNumber As Integer = 0) As Boolean
10:     On Error GoTo ERROR_HANDLER
20:     Dim strSPSiteURL As String = ""
30:     Dim Rtrn As Boolean = True
40:     blnTriedAccessToken = False

50:     If context Is Nothing Or Not blnReadCredential Or AuthenticationMode <> PreviousAuthenticationMode Then
60:         ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls
70:         If SiteURL = "" Then
80:             strSPSiteURL = Url
90:         Else
100:            strSPSiteURL = SiteURL
110:        End If
120:        If blnReadCredential Then
130:            ReadCredential(strSPSiteURL)
140:        End If
150:        PreviousAuthenticationMode = AuthenticationMode

160:        On Error Resume Next
170:        If IsOffice365Site(strSPSiteURL) Or AuthenticationMode = SPAuthenticationMode.Office365 Then
180:            If Trim(UserName) <> "" Then
190:                context = GetAccessTokenFromSharePointServer(UserName, strSPSiteURL)
200:            End If
210:        Else
220:            If AuthenticationMode = SPAuthenticationMode.DefaultCredentials Then
230:                context = New ClientContext(strSPSiteURL)
240:                context.Credentials = CredentialCache.DefaultCredentials
250:            ElseIf AuthenticationMode = SPAuthenticationMode.Forms Then
260:                context = New ClientContext(strSPSiteURL)
270:                ServicePointManager.Expect100Continue = False
280:                context.AuthenticationMode = ClientAuthenticationMode.FormsAuthentication
290:                context.FormsAuthenticationLoginInfo = New FormsAuthenticationLoginInfo(UserName, Password)
300:            ElseIf AuthenticationMode = SPAuthenticationMode.NTLM Then
310:                If Trim(UserName) = "" Then
320:                    context = New ClientContext(strSPSiteURL)
330:                    context.Credentials = CredentialCache.DefaultCredentials
340:                Else
350:                    context = New ClientContext(strSPSiteURL)
360:                    context.Credentials = New NetworkCredential(UserName, Password, Domain)
370:                End If
380:            Else
390:            End If
400:        End If
410:        If Err.Number <> 0 Then
420:            strLineNumber = Erl()
430:            errObject = Err()
440:            Rtrn = False
450:        End If
460:    End If
470:    Return Rtrn
480:    Exit Function
' Errors inside the Resume Next section are collected into errObject and never come here, so this
' handler sees only earlier ones, such as those from ReadCredential. The result is then False with
' errObject left Nothing.
ERROR_HANDLER:
490:    subGlobalErrorHandler(Err, Erl, "cCSOM.AuthenticateCredential", "strSPSiteURL=" & strSPSiteURL)

    End Function
    ''' <summary>
    ''' Signs in to the site's forms-authentication web service at context.Url plus
    ''' "/_vti_bin/authentication.asmx", using the global UserName and Password. It returns the
    ''' cookie whose name the LoginResult reports, read from the cookies stored for the site
    ''' address. Any error code other than NoError, or a failure reading the cookie, returns
    ''' Nothing. Exceptions from the service call itself, or from a Nothing context, reach the
    ''' caller, because no On Error is set.
    ''' </summary>
    Private Function AuthenticateFBASite() As Cookie
10:     Dim strSPSiteURL As String
        strSPSiteURL = context.Url
20:     Dim cookieFBA As Cookie
        cookieFBA = Nothing
30:     Using authSvc As New FormAuthenticationService.Authentication()
40:         authSvc.Url = fncClearEndSlash(strSPSiteURL) & "/_vti_bin/authentication.asmx"
50:         authSvc.CookieContainer = New CookieContainer()
60:         Dim lr As FormAuthenticationService.LoginResult = authSvc.Login(UserName, Password)
70:         If lr.ErrorCode = FormAuthenticationService.LoginErrorCode.NoError Then
80:             Try
90:                 Dim authCookies As CookieCollection = authSvc.CookieContainer.GetCookies(New Uri(strSPSiteURL))
100:                cookieFBA = authCookies(lr.CookieName)
110:                Return cookieFBA
120:            Catch ex As Exception
130:                Return cookieFBA
140:            End Try
150:        ElseIf lr.ErrorCode = FormAuthenticationService.LoginErrorCode.PasswordNotMatch Then
160:            Return cookieFBA
170:        Else
180:            Return cookieFBA
190:        End If
200:    End Using
    End Function

    ''' <summary>
    ''' Decides whether a failed call should be tried again. None and ListDontExist return False at
    ''' once. A WrongUserNamePassword with "/" or "\" in UserName is retried without a prompt when
    ''' fncGetOnlyUserNameFromLoginBox returns something. An unreachable network returns False and
    ''' shows its message box only while blnDisconnectedNetworkMessageDisplayed is still False. On a
    ''' first failure after a token attempt, the root site's stored "actk" value is emptied and True
    ''' is returned. Otherwise the login dialog is shown modally, and the result is True unless
    ''' Cancelled is set when it closes.
    ''' </summary>
    Public Function ExecuteActionAgain(ByVal ErrorType As CSOMErrorType, Optional ByVal errDesc As String = "", Optional ByVal blnRepeatAction As Boolean = False) As Boolean
10:     On Error GoTo ERROR_HANDLER
20:     Dim rtrn As Boolean = False
30:     If ErrorType <> CSOMErrorType.None And ErrorType <> CSOMErrorType.ListDontExist Then
40:         If ErrorType = CSOMErrorType.WrongUserNamePassword Then
50:             If InStr(UserName, "/") > 0 Or InStr(UserName, "\") > 0 Then
60:                 UserName = fncGetOnlyUserNameFromLoginBox(UserName)
70:                 If UserName <> "" Then
80:                     rtrn = True
90:                     Return rtrn
100:                End If
120:            End If
130:        End If
140:        If Not IsOutsideNetworkAvailable() Then
150:            If Not blnDisconnectedNetworkMessageDisplayed Then
160:                blnDisconnectedNetworkMessageDisplayed = True
170:                MsgBox("It seems either the system is disconnected from the network or the site '" & LCase(Url) & "' is unavailable!" _
                    & vbNewLine & vbNewLine & "Review your network connectivity and try back again later.", vbCritical, "PeldeNor SharePoint Publisher Helper (Personal)")
180:            End If
190:            rtrn = False
200:            Return rtrn
220:        End If
            '==== If we have tried updating the access token before with the sharepoint server (On-prem) without success, and it failed  ===
230:        If Not blnRepeatAction And blnTriedAccessToken Then
240:            Dim strParentURL As String = GetRootSiteURL(Url)
250:            strParentURL = Trim(EncodeFolderPath(strParentURL))
260:            WriteSettingToRegistry(strParentURL, "actk", "")
270:            Cancelled = False
280:            Return True
290:        End If
300:        Dim strErrMessage As String = ""
310:        Dim frmlogin As login = New login
320:        frmlogin.Text = LANG_CONNECT_TO & " '" & TrimServerDisplayName(Url) & "'."
330:        frmlogin.lblConnectingTo.Text = Url
340:        frmlogin.lblConnectingTo.Tag = Url
350:        If UserName <> "" Then
360:            strErrMessage = LANG_INVALID_USERNAME_PASSWORD
370:        Else
380:            strErrMessage = ""
390:        End If
400:        If errDesc <> "" Then
410:            If blnRepeatAction Then
420:                strErrMessage = errDesc
430:            Else
440:                strErrMessage = ""
450:            End If
460:        End If
470:        frmlogin.lblwarning.Text = strErrMessage
480:        frmlogin.ShowDialog()
490:        If Not Cancelled Then
500:            rtrn = True
510:            Return rtrn
530:        End If
540:        rtrn = False
560:    ElseIf ErrorType = CSOMErrorType.None Then
570:    Else
580:    End If

590:    Return rtrn
600:    Exit Function

' Logs the error and returns False, so the caller stops retrying.
ERROR_HANDLER:
610:    subGlobalErrorHandler(Err, Erl, "SharePointObject.ExecuteActionAgain1", "")

    End Function
    ''' <summary>
    ''' Copies the user's Id, LoginName, Email and Title into the CurrentUser globals and writes
    ''' each non-empty value to the registry under an empty site key. Callers pass web.CurrentUser
    ''' after the ExecuteQuery that loaded it.
    ''' </summary>
    Private Sub SaveCurrentUserInfoToRegistry(ByVal objSPUser As User)
10:     On Error GoTo ERROR_HANDLER
20:     If Not objSPUser Is Nothing Then
30:         CurrentUserID = objSPUser.Id
40:         CurrentUserLoginName = objSPUser.LoginName
50:         CurrentUserEmailAddress = objSPUser.Email
60:         CurrrentUserDisplayName = objSPUser.Title
70:         If CurrentUserID <> "" Then
80:             WriteSettingToRegistry("", CurrentUserIDRegName, CurrentUserID)
90:         End If
100:        If CurrentUserLoginName <> "" Then
110:            WriteSettingToRegistry("", CurrentUserLoginNameRegName, CurrentUserLoginName)
120:        End If
130:        If CurrentUserEmailAddress <> "" Then
140:            WriteSettingToRegistry("", CurrentUserEmailRegName, CurrentUserEmailAddress)
150:        End If
160:        If CurrrentUserDisplayName <> "" Then
170:            WriteSettingToRegistry("", CurrentUserDisplayNameRegName, CurrrentUserDisplayName)
180:        End If
190:    End If
200:    objSPUser = Nothing
210:    Exit Sub

' Error 5 is cleared without logging; every other error goes to the global handler. In both cases,
' values already written stay.
ERROR_HANDLER:
220:    If Err.Number = 5 Then
230:        Err.Clear()
240:    Else
260:        subGlobalErrorHandler(Err, Erl, "cCSOM.SaveCurrentUserInfoToRegistry", "")
270:    End If

    End Sub

    ''' <summary>
    ''' Keys each sub-site by the address GetValidRootURL builds from Url and the sub-site's
    ''' ServerRelativeUrl, and stores its Title and that address in a cField. web.Webs must already
    ''' be loaded, which QueueWebSite does.
    ''' </summary>
    Private Sub LoadSubSitesToDictionary(ByVal objWebs As WebCollection, ByRef dicSubSites As Dictionary(Of String, cField))
        '**************************************************************************
        '* Load the SharePoint Sub sites into the dictionary.
        '**************************************************************************
10:     On Error GoTo ERROR_HANDLER
20:     Dim IndSubSite As Client.Web = Nothing
        Dim strValidURL As String
30:     Dim objFourField As cField = Nothing
40:     For Each IndSubSite In objWebs
50:         strValidURL = GetValidRootURL(Url, IndSubSite.ServerRelativeUrl)
60:         objFourField = New cField
70:         objFourField.sName = IndSubSite.Title
80:         objFourField.sURL = strValidURL
90:         dicSubSites.Add(strValidURL, objFourField)
100:    Next IndSubSite
110:    Exit Sub
' Add raises on a key already present, so one duplicate address stops the loop here and the
' sub-sites after it are not added.
ERROR_HANDLER:
120:    subGlobalErrorHandler(Err, Erl, "SharePointObject.LoadSubSitesToDictionary", "")

    End Sub
    Public Function GetValidRootURL(ByVal SiteParentURL As String, ByVal SubSiteRelativeURL As String) As String
10:     On Error GoTo ERROR_HANDLER
20:     Dim strValidURL As String = SiteParentURL
30:     Dim intPosition As Integer = 0
40:     Dim strSearchSparent As String = SiteParentURL
50:     Dim strSearchedPath As String = ""
60:     Dim strHasWithSlash As String = "" '=== For strSearch Parent "/"; as the initial mid is from beginning
        '== When the original search is "/web2/web1/site2/site1"
        '== the strHasWithSlash with "/1" the search will be "/site2/" that we will match. if The match SUbstring has a string Length > 1 then replace with ""
        '= Else there is no data matched at least with the substring "/" SO we will cancat into the parent with the sub site relative path.

70:     intPosition = InStrRev(SubSiteRelativeURL, "/")
80:     If intPosition > 0 Then
90:         strHasWithSlash = Left(SubSiteRelativeURL, intPosition)
100:    End If
110:    If strHasWithSlash <> "" Then
120:        If Right(strSearchSparent, 1) <> "/" Then
130:            strSearchSparent = strSearchSparent & "/"
140:        End If
150:        strSearchedPath = Mid(strSearchSparent, Len(strSearchSparent) - Len(strHasWithSlash) + 1)

160:        If strSearchedPath = strHasWithSlash And Len(strSearchedPath) > 1 Then '===  we will always find "/" after Mid() while strHasWithSlash is set to "/" initially. ""

170:            strValidURL = fncClearEndSlash(SiteParentURL) & "/" & Replace(SubSiteRelativeURL, strHasWithSlash, "")
180:        Else
190:            strValidURL = fncClearEndSlash(SiteParentURL) & SubSiteRelativeURL

200:        End If
210:    End If
220:    Return strValidURL
230:    Exit Function
' Logs the error and returns Nothing. LoadSubSitesToDictionary then passes Nothing to Add, which
' raises and ends its loop.
ERROR_HANDLER:
240:    subGlobalErrorHandler(Err, Erl, "SharePointObject.GetValidRootURL", "")

    End Function
    ''' <summary>
    ''' Adds the lists that pass the intListType filter, keyed by the lower-cased Url joined with
    ''' the relative default-view address; a key already present is skipped. A list loads when its
    ''' BaseTemplate equals intListType, or when intListType is 0, 100 or 107, which admit every
    ''' list. Document libraries and BaseTemplate 112 are then always dropped. So intListType 106
    ''' keeps only lists of template 106, while 0 and 107 give the same result.
    ''' </summary>
    Private Sub LoadListsToDictionary(ByVal objLists As ListCollection, ByRef dicLists As Dictionary(Of String, cField), Optional ByVal intListType As Integer = 0)
        '**************************************************************************
        '* Load the SharePoint lists into the dictionary.
        '**************************************************************************
10:     On Error GoTo ERROR_HANDLER
20:     Dim IndList As List = Nothing
30:     Dim blnLoadList As Boolean = False
40:     Dim objFourField As cField = Nothing
50:     Dim intBaseTemplate As Integer = 0

70:     If Not objLists Is Nothing Then
80:         For Each IndList In objLists
90:             blnLoadList = True
100:            intBaseTemplate = IndList.BaseTemplate
110:            If intBaseTemplate = intListType Then
120:                blnLoadList = True
130:            Else
140:                blnLoadList = False
150:            End If
160:            If intListType = 0 _
                                                Or intListType = 100 _
                                                Or intListType = 107 _
                            Then
170:                blnLoadList = True
180:            End If
                '==== Do not allow the document Library, Form Library; only Generic Lists are allowed to run a workflow; even standard lists ___
190:            If IndList.BaseType = BaseType.DocumentLibrary Or IndList.BaseTemplate = 112 Then
200:                blnLoadList = False
210:            End If
220:            If blnLoadList Then
230:                objFourField = New cField
                    ' Holds the list's own template, which differs from intListType whenever 0,
                    ' 100 or 107 admitted the list.
                    objFourField.ListType = intBaseTemplate
240:                objFourField.sName = IndList.Title
250:                objFourField.GUID = IndList.Id.ToString("B")
260:                objFourField.sURL = fncClearEndSlash(LCase(Url)) & GetListViewURLRelative(IndList.DefaultViewUrl)
270:                If Not dicLists.ContainsKey(objFourField.sURL) Then
280:                    dicLists.Add(objFourField.sURL, objFourField)
290:                End If
300:            End If
310:        Next IndList
320:    End If
330:    Exit Sub
' An error here ends the loop; the lists added before it stay.
ERROR_HANDLER:
340:    subGlobalErrorHandler(Err, Erl, "SharePointObject.LoadListsToDictionary", "")

    End Sub
    ''' <summary>
    ''' Returns the list's fields and sets blnProceed True; strList is a GUID or a title. A missing
    ''' list also sets blnProceed True but returns Nothing, and a declined retry returns Nothing
    ''' with blnProceed False. Unlike GetList, it calls no ReadCredential and it retries whatever
    ''' UserName holds.
    ''' </summary>
    Public Function GetListFields(ByVal strList As String, ByRef blnProceed As Boolean) As FieldCollection

10:     On Error GoTo ERROR_HANDLER
20:     Dim blnReadCredential As Boolean = False
        ' Loops until success, a missing list or a declined retry; each accepted prompt rebuilds
        ' context before the next pass.
        Do While True
            ' Cleared on each pass so the check after ExecuteQuery sees only this attempt's
            ' errors.
            Err.Clear()
            ' Resume Next lets errors from any statement of the attempt, whether raised on the
            ' client or the server, reach the single Err check below.
            On Error Resume Next
30:         web = context.Web
40:         Dim List As List
50:         Dim objGUID As Guid
60:         If Guid.TryParse(strList, objGUID) Then
70:             List = web.Lists.GetById(objGUID)
80:         Else
90:             List = web.Lists.GetByTitle(strList)
100:        End If
110:        context.Load(web.CurrentUser)
120:        context.Load(List.Fields)
130:        context.ExecuteQuery()

140:        If Err.Number = 0 Then
150:            blnValidContext = True
160:            If blnReadCredential Then
170:                SaveCredential(Url)
180:            End If
190:            blnProceed = True
200:            SaveCurrentUserInfoToRegistry(web.CurrentUser)
210:            Return List.Fields
220:            Exit Do
            Else
                ' The Erl value identifies the statement that raised the error.
                Dim strErrDesc As String
230:            strErrDesc = Err.Description & " (GetListFields = " & Erl() & ") "
                ' A missing list ends the call here, before any prompt.
                Dim CSOMErrorType As CSOMErrorType
240:            CSOMErrorType = GetErrorType(Err)
250:            If CSOMErrorType = CSOMErrorType.ListDontExist Then
260:                Err.Clear()
270:                blnProceed = True
280:                Exit Do
                Else
290:                blnValidContext = False
300:                If ExecuteActionAgain(CSOMErrorType, strErrDesc, blnReadCredential) Then
310:                    blnReadCredential = True
320:                    Err.Clear()
330:                    Call AuthenticateCredential(, False)
340:                Else
360:                    blnProceed = False
                        ' Returns Nothing with blnProceed False.
                        Exit Do
                    End If
                End If
            End If
        Loop
400:    Exit Function
' Returns Nothing, and blnProceed keeps whatever the caller passed in.
ERROR_HANDLER:
410:    subGlobalErrorHandler(Err, Erl, "cCSOM.GetListFields", "")

    End Function
    ''' <summary>
    ''' Loads the list itself, found by GUID or title, together with the current user, and returns
    ''' it with blnProceed True. A missing list returns Nothing with blnProceed True. Failures go
    ''' through the credential prompt only while UserName is blank. With a user name set, they go to
    ''' the global handler, which returns Nothing and leaves blnProceed unchanged.
    ''' </summary>
    Public Function GetList(ByVal strList As String, ByRef blnProceed As Boolean) As Microsoft.SharePoint.Client.List

10:     On Error GoTo ERROR_HANDLER
20:     Dim blnReadCredential As Boolean = False

        Do While True
            Err.Clear()
            On Error Resume Next
30:         web = context.Web
40:         Dim List As Microsoft.SharePoint.Client.List
50:         Dim objGUID As Guid
60:         If Guid.TryParse(strList, objGUID) Then
70:             List = web.Lists.GetById(objGUID)
80:         Else
90:             List = web.Lists.GetByTitle(strList)
100:        End If
110:        context.Load(web.CurrentUser)
120:        context.Load(List)
130:        If Not blnReadCredential Then
                ' Runs only on the first pass. After an accepted prompt it is skipped, so the
                ' query goes out on the context that AuthenticateCredential(, False) built without
                ' ReadCredential.
                ReadCredential(Url)
            End If
140:        context.ExecuteQuery()

150:        If Err.Number = 0 Then
160:            blnValidContext = True
170:            If blnReadCredential Then
180:                SaveCredential(Url)
190:            End If

200:            SaveCurrentUserInfoToRegistry(web.CurrentUser)
210:            blnProceed = True
220:            Return List
230:            Exit Function
240:        ElseIf Trim(UserName) = "" Then
                ' Reached only when UserName is blank after trimming.
                Dim strErrDesc As String
250:            strErrDesc = Err.Description & " (GetList = " & Erl() & ") "
                ' blnReadCredential doubles as blnRepeatAction. On the first failure it is False,
                ' so ExecuteActionAgain clears the dialog's warning or, after a token attempt,
                ' empties the token instead of prompting. After one prompted retry it is True, so
                ' the dialog then shows strErrDesc.
                Dim CSOMErrorType As CSOMErrorType
260:            CSOMErrorType = GetErrorType(Err)
270:            If CSOMErrorType = CSOMErrorType.ListDontExist Then
280:                Err.Clear()
290:                blnProceed = True
300:                Exit Do
                Else
310:                blnValidContext = False
320:                If ExecuteActionAgain(CSOMErrorType, strErrDesc, blnReadCredential) Then
330:                    blnReadCredential = True
340:                    Err.Clear()
350:                    Call AuthenticateCredential(, False)
360:                Else
380:                    blnProceed = False
                        ' Returns Nothing with blnProceed False.
                        Exit Do
                    End If
                End If
            Else
420:            GoTo ERROR_HANDLER
            End If
        Loop
450:    Exit Function
' Logs the error; the function returns Nothing.
ERROR_HANDLER:
460:    subGlobalErrorHandler(Err, Erl, "cCSOM.GetList", "")
    End Function
    ''' <summary>
    ''' Applies each SPFieldUpdate to the list field found by its InternalName or title: choice
    ''' settings, a rebuilt note schema, multi-value lookups or user fields, while other types are
    ''' left alone. A first query loads the fields and the current user, and the changes go out
    ''' together in a second ExecuteQuery. Returns True when nothing raises in the update pass, and
    ''' also for a missing list or a list with no fields, where nothing is changed.
    ''' </summary>
    Public Function UpdateFieldSchemaOfListBatch(ByVal strList As String, ByVal dicFieldsToUpdate As Dictionary(Of String, SPFieldUpdate)) As Boolean

10:     On Error GoTo ERROR_HANDLER
20:     Dim blnReadCredential As Boolean = False
30:     Dim Field As Client.Field = Nothing
        ' Reset to False at the start of each pass, so a pass that fails with a non-blank UserName
        ' returns False.
        Dim blnReturn As Boolean
40:     Do While True
            Err.Clear()
            ' Resume Next stays on through the update loop, so a failing cast or assignment for
            ' one field does not stop the others; its Err.Number is picked up by the check after
            ' the second query.
            On Error Resume Next
50:         blnReturn = False
60:         Dim objSPFieldUpdate As SPFieldUpdate
70:         web = context.Web
80:         Dim List As List
            Dim objGUID As Guid
90:         If Guid.TryParse(strList, objGUID) Then
100:            List = web.Lists.GetById(objGUID)
110:        Else
120:            List = web.Lists.GetByTitle(strList)
130:        End If
140:        context.Load(List.Fields)
150:        context.Load(web.CurrentUser)

160:        If Not blnReadCredential Then
                ' Runs on the first pass only, as in GetList.
                ReadCredential(Url)
            End If
170:        context.ExecuteQuery()

180:        If Err.Number = 0 Then
190:            blnValidContext = True
200:            If blnReadCredential Then
210:                SaveCredential(Url)
220:            End If

230:            SaveCurrentUserInfoToRegistry(web.CurrentUser)
240:            blnReturn = True

250:            If List.Fields.Count > 0 Then

260:                For Each objSPFieldUpdate In dicFieldsToUpdate.Values
270:                    Field = List.Fields.GetByInternalNameOrTitle(objSPFieldUpdate.InternalName)
280:                    If Not Field Is Nothing Then
290:                        Select Case objSPFieldUpdate.DataType
                                ' No change is queued for DateTime or Counter fields. For Note
                                ' fields, further down, the schema is written with "*" in place of
                                ' quotes. The display name is XML-escaped and any "*" in it is
                                ' turned into "&#42;" before every "*" becomes a quote, so "A*B"
                                ' ends as DisplayName="A&#42;B".
                                Case FieldType.DateTime, FieldType.Counter
                                ' FillInChoice and Choices are set through FieldMultiChoice.
                                ' Multi-select switches FieldTypeKind to MultiChoice with radio
                                ' buttons; otherwise it is Choice with a dropdown. An empty
                                ' ChoiceList becomes the single choice LANG_NONE, and Required is
                                ' always turned off.
                                Case FieldType.Choice
300:                                Dim FieldChoice As FieldChoice = Nothing
310:                                FieldChoice = context.CastTo(Of Client.FieldChoice)(Field)
320:                                If Not FieldChoice Is Nothing Then
330:                                    If objSPFieldUpdate.FillInChoice Then
340:                                        CType(FieldChoice, Microsoft.SharePoint.Client.FieldMultiChoice).FillInChoice = True
350:                                    Else
360:                                        CType(FieldChoice, Microsoft.SharePoint.Client.FieldMultiChoice).FillInChoice = False
370:                                    End If
380:                                    If objSPFieldUpdate.blnMultiSelect Then
390:                                        FieldChoice.EditFormat = ChoiceFormatType.RadioButtons
400:                                        FieldChoice.FieldTypeKind = FieldType.MultiChoice
410:                                    Else
420:                                        FieldChoice.EditFormat = ChoiceFormatType.Dropdown
430:                                        FieldChoice.FieldTypeKind = FieldType.Choice
440:                                    End If
450:                                    FieldChoice.Required = False
460:                                    If objSPFieldUpdate.ChoiceList.Count = 0 Then
470:                                        Dim lstString As New List(Of String)
480:                                        lstString.Add(LANG_NONE)
490:                                        CType(FieldChoice, Microsoft.SharePoint.Client.FieldMultiChoice).Choices = lstString.ToArray
500:                                    Else
510:                                        CType(FieldChoice, Microsoft.SharePoint.Client.FieldMultiChoice).Choices = objSPFieldUpdate.ChoiceList.ToArray
520:                                    End If
530:                                    FieldChoice.Update()
540:                                End If
550:                            Case FieldType.Note
560:                                Dim strNoteField As String = ""
570:                                If objSPFieldUpdate.FullHTML Then
580:                                    strNoteField = "<Field Name=*" & objSPFieldUpdate.InternalName & "* " _
                                        & "DisplayName=*" & Replace(System.Security.SecurityElement.Escape(objSPFieldUpdate.DisplayName), "*", "&#42;") & "* " _
                                        & "Type=*Note* RichText=*TRUE* RichTextMode=*FullHtml* RowOrdinal=*0* AppendOnly=*False* RestrictedMode=*TRUE* IsolateStyles=*TRUE* NumLines=*10* Required=*FALSE* />"
590:                                Else
600:                                    Dim strRichText As String = ""
610:                                    If objSPFieldUpdate.RichText Then
620:                                        strRichText = "RichText=*TRUE* "
630:                                    Else
640:                                        strRichText = "RichText=*FALSE* "
650:                                    End If
660:                                    strNoteField = "<Field Name=*" & objSPFieldUpdate.InternalName & "* " _
                                        & "DisplayName=*" & Replace(System.Security.SecurityElement.Escape(objSPFieldUpdate.DisplayName), "*", "&#42;") & "* " _
                                        & "Type=*Note* " & strRichText & " RowOrdinal=*0* AppendOnly=*False* NumLines=*10* Required=*FALSE* />"
670:                                End If
680:                                Field.SchemaXml = Replace(strNoteField, "*", Chr(34))
690:                                Field.Update()
700:                            Case FieldType.Lookup
710:                                Dim fldLookup As FieldLookup = Nothing
720:                                fldLookup = context.CastTo(Of FieldLookup)(Field)
730:                                If Not fldLookup Is Nothing Then
740:                                    fldLookup.AllowMultipleValues = True
750:                                    fldLookup.Update()
760:                                End If
770:                            Case FieldType.User
780:                                Dim fldUser As FieldUser = Nothing
790:                                fldUser = context.CastTo(Of FieldUser)(Field)
800:                                If Not fldUser Is Nothing Then
810:                                    fldUser.AllowMultipleValues = objSPFieldUpdate.MultipleValues
820:                                    fldUser.Update()
830:                                End If
840:                        End Select
                        End If

850:                Next
860:            End If

870:            context.ExecuteQuery()
                ' Set by the second ExecuteQuery or by any field update queued above.
                If Err.Number <> 0 Then
                    blnReturn = False
                    Err.Clear()
                End If
880:            Exit Do
890:        ElseIf Trim(UserName) = "" Then
                ' Runs only with a blank UserName; with one set, the pass ends below with False
                ' and no prompt.
                Dim strErrDesc As String
900:            strErrDesc = Err.Description & " (UpdateFieldSchemaOfListBatch = " & Erl() & ") "
                Dim CSOMErrorType As CSOMErrorType
910:            CSOMErrorType = GetErrorType(Err)
920:            If CSOMErrorType = CSOMErrorType.ListDontExist Then
930:                Err.Clear()
940:                blnReturn = True
950:                Exit Do
                Else
960:                blnValidContext = False
970:                If ExecuteActionAgain(CSOMErrorType, strErrDesc, blnReadCredential) Then
980:                    blnReadCredential = True
990:                    Err.Clear()
1000:                   Call AuthenticateCredential(, False)
1010:               Else
1030:                   blnReturn = False
                        ' The retry was declined, so False is returned.
                        Exit Do
                    End If
                End If
            Else
1070:           Err.Clear()
                ' A failure with UserName set is cleared and returns False.
                Exit Do
            End If
        Loop
1100:   Return blnReturn
1110:   Exit Function
' Logs the error together with strList and Url, then returns the current blnReturn.
ERROR_HANDLER:
1120:   subGlobalErrorHandler(Err, Erl, "cCSOM.UpdateFieldSchemaOfListBatch" & vbNewLine & strList & vbNewLine & Url, "")
1130:   Return blnReturn
1140:   Err.Clear()

    End Function
    ''' <summary>
    ''' Adds each field XML string in objFieldsCollection to the list, using
    ''' AddFieldInternalNameHint and without adding it to the default view, in one ExecuteQuery with
    ''' the current user. Returns True on success and for a missing list. On a retry, every field is
    ''' queued again on the rebuilt context. With a non-blank UserName, a failure goes to the global
    ''' handler and returns False.
    ''' </summary>
    Public Function UpdateList(ByVal strList As String, ByVal objFieldsCollection As Collection) As Boolean
10:     On Error GoTo ERROR_HANDLER
20:     Dim blnReadCredential As Boolean = False
        ' False until a pass succeeds or the list turns out to be missing.
        Dim blnReturn As Boolean
        Do While True
            Err.Clear()
            On Error Resume Next
30:         blnReturn = False
40:         Dim strField As String
50:         web = context.Web
60:         Dim List As List
            Dim objGUID As Guid
70:         If Guid.TryParse(strList, objGUID) Then
80:             List = web.Lists.GetById(objGUID)
90:         Else
100:            List = web.Lists.GetByTitle(strList)
110:        End If
130:        For Each strField In objFieldsCollection

140:            List.Fields.AddFieldAsXml(strField, False, AddFieldOptions.AddFieldInternalNameHint)

150:        Next
160:        If Not blnReadCredential Then
                ' Runs on the first pass only; after an accepted prompt, the entered credentials
                ' are used instead.
                ReadCredential(Url)
            End If
170:        context.Load(web.CurrentUser)
180:        context.ExecuteQuery()

190:        If Err.Number = 0 Then
200:            blnValidContext = True
210:            If blnReadCredential Then
220:                SaveCredential(Url)
230:            End If

240:            SaveCurrentUserInfoToRegistry(web.CurrentUser)
250:            blnReturn = True
260:            Exit Do
270:        ElseIf Trim(UserName) = "" Then
                ' Reached only when UserName is blank after trimming.
                Dim strErrDesc As String
280:            strErrDesc = Err.Description & " (UpdateList = " & Erl() & ") "
                Dim CSOMErrorType As CSOMErrorType
290:            CSOMErrorType = GetErrorType(Err)
300:            If CSOMErrorType = CSOMErrorType.ListDontExist Then
310:                Err.Clear()
320:                blnReturn = True
330:                Exit Do
                Else
340:                blnValidContext = False
350:                If ExecuteActionAgain(CSOMErrorType, strErrDesc, blnReadCredential) Then
360:                    blnReadCredential = True
370:                    Err.Clear()

380:                    Call AuthenticateCredential(, False)
390:                Else
410:                    blnReturn = False
                        ' The retry was declined, so False is returned.
                        Exit Do
                    End If
                End If
            Else
450:            GoTo ERROR_HANDLER
            End If
        Loop
480:    Return blnReturn
490:    Exit Function
' Logs the error and returns False.
ERROR_HANDLER:
500:    subGlobalErrorHandler(Err, Erl, "cCSOM.UpdateList", "")
510:    Return blnReturn
520:    Err.Clear()

    End Function

    ''' <summary>
    ''' Adds one item whose Title is ListItemTitle. Returns True on success and also for a missing
    ''' list. With a non-blank UserName, a failure goes to the global handler and returns False.
    ''' Each retry queues a fresh item on the rebuilt context.
    ''' </summary>
    Public Function AddListItem(ByVal strList As String, ByVal ListItemTitle As String) As Boolean
10:     On Error GoTo ERROR_HANDLER
20:     Dim blnReadCredential As Boolean = False
        Dim blnReturn As Boolean

        Do While True
            Err.Clear()
            On Error Resume Next
30:         blnReturn = False
50:         web = context.Web
60:         Dim List As List
            Dim objGUID As Guid
70:         If Guid.TryParse(strList, objGUID) Then
80:             List = web.Lists.GetById(objGUID)
90:         Else
100:            List = web.Lists.GetByTitle(strList)
110:        End If
120:        context.Load(web.CurrentUser)
130:        Dim lItemCreateInfo As New ListItemCreationInformation
140:        Dim newItem As ListItem = List.AddItem(lItemCreateInfo)
150:        newItem("Title") = ListItemTitle
160:        newItem.Update()

170:        If Not blnReadCredential Then
                ' Runs on the first pass only.
                ReadCredential(Url)
            End If
180:        context.ExecuteQuery()

190:        If Err.Number = 0 Then
200:            blnValidContext = True
210:            If blnReadCredential Then
220:                SaveCredential(Url)
230:            End If

240:            SaveCurrentUserInfoToRegistry(web.CurrentUser)
250:            blnReturn = True
260:            Exit Do
270:        ElseIf Trim(UserName) = "" Then
                ' Reached only with a blank UserName.
                Dim strErrDesc As String
280:            strErrDesc = Err.Description & " (AddListItem = " & Erl() & ") "
                Dim CSOMErrorType As CSOMErrorType
290:            CSOMErrorType = GetErrorType(Err)
300:            If CSOMErrorType = CSOMErrorType.ListDontExist Then
310:                Err.Clear()
320:                blnReturn = True
330:                Exit Do
                Else
340:                blnValidContext = False
350:                If ExecuteActionAgain(CSOMErrorType, strErrDesc, blnReadCredential) Then
360:                    blnReadCredential = True
370:                    Err.Clear()

380:                    Call AuthenticateCredential(, False)
390:                Else
410:                    blnReturn = False
                        ' The retry was declined, so False is returned.
                        Exit Do
                    End If
                End If
            Else
450:            GoTo ERROR_HANDLER
            End If
        Loop
480:    Return blnReturn
490:    Exit Function
' Logs the error and returns False.
ERROR_HANDLER:
500:    subGlobalErrorHandler(Err, Erl, "cCSOM.AddListItem", "")
510:    Return blnReturn
520:    Err.Clear()

    End Function

    ''' <summary>
    ''' Deletes the item numbered ListItemID from the list found by GUID or title. An ID of 0 or
    ''' less queues no delete, yet the query still runs and the result is True. A missing list also
    ''' returns True. With a non-blank UserName, a failure goes to the global handler and returns
    ''' False.
    ''' </summary>
    Public Function DeleteListItem(ByVal strList As String, ByVal ListItemID As Integer) As Boolean
10:     On Error GoTo ERROR_HANDLER
20:     Dim blnReadCredential As Boolean = False
        Dim blnReturn As Boolean

        Do While True
            Err.Clear()
            On Error Resume Next
30:         blnReturn = False
50:         web = context.Web
60:         Dim List As List
            Dim objGUID As Guid
70:         If Guid.TryParse(strList, objGUID) Then
80:             List = web.Lists.GetById(objGUID)
90:         Else
100:            List = web.Lists.GetByTitle(strList)
110:        End If
120:        context.Load(web.CurrentUser)
130:        If ListItemID > 0 Then
140:            Dim itemToDelete As ListItem = List.GetItemById(ListItemID)
150:            itemToDelete.DeleteObject()
160:        End If

170:        If Not blnReadCredential Then
                ' Runs on the first pass only.
                ReadCredential(Url)
            End If
180:        context.ExecuteQuery()

190:        If Err.Number = 0 Then
200:            If blnReadCredential Then
210:                SaveCredential(Url)
220:            End If

230:            SaveCurrentUserInfoToRegistry(web.CurrentUser)
240:            blnReturn = True
250:            Exit Do
260:        ElseIf Trim(UserName) = "" Then
                ' Reached only with a blank UserName.
                Dim strErrDesc As String
270:            strErrDesc = Err.Description & " (DeleteListItem = " & Erl() & ") "
                Dim CSOMErrorType As CSOMErrorType
280:            CSOMErrorType = GetErrorType(Err)
290:            If CSOMErrorType = CSOMErrorType.ListDontExist Then
300:                Err.Clear()
310:                blnReturn = True
320:                Exit Do
                Else
330:                If ExecuteActionAgain(CSOMErrorType, strErrDesc, blnReadCredential) Then
340:                    blnReadCredential = True
350:                    Err.Clear()

360:                    Call AuthenticateCredential(, False)
370:                Else
390:                    blnReturn = False
                        ' The retry was declined, so False is returned.
                        Exit Do
                    End If
                End If
            Else
430:            GoTo ERROR_HANDLER
            End If
        Loop
460:    Return blnReturn
470:    Exit Function
' Logs the error and returns False.
ERROR_HANDLER:
480:    subGlobalErrorHandler(Err, Erl, "cCSOM.DeleteListItem", "")
490:    Return blnReturn
500:    Err.Clear()

    End Function

    ''' <summary>
    ''' Queues a new item in the list with every dicFields value set by FieldName, and loads its Id,
    ''' so the caller's next ExecuteQuery creates the item and makes Id readable; nothing is sent
    ''' here. Any assignment error other than 5 sends control to the handler, which returns Nothing.
    ''' </summary>
    Private Function CreateNewListItem(ByRef context As ClientContext, ByRef list As Client.List, ByVal dicFields As Dictionary(Of String, cNameValuePair)) As ListItem
10:     On Error GoTo ERROR_HANDLER
20:     Dim NewItem As ListItem = Nothing
30:     Dim lItemCreateInfo As New ListItemCreationInformation
40:     NewItem = list.AddItem(lItemCreateInfo)
        ' Resume Next covers the assignments only. Error 5 gets one retry with
        ' StripIllegalXMLChars applied to the value, and a failure of that retry is cleared as
        ' well.
        On Error Resume Next

50:     For Each vFields In dicFields.Values
70:         NewItem(vFields.FieldName) = vFields.FieldValue
80:         If Err.Number = 5 Then
90:             NewItem(vFields.FieldName) = StripIllegalXMLChars(vFields.FieldValue)
100:        ElseIf Err.Number <> 0 Then
110:            GoTo ERROR_HANDLER
120:        End If
130:        Err.Clear()
140:    Next
        ' The handler takes over again for Update and Load.
        On Error GoTo ERROR_HANDLER
150:    NewItem.Update()

160:    context.Load(NewItem, Function(lt) lt.Id)
170:    Return NewItem
180:    Exit Function
' Logs the error and returns Nothing.
ERROR_HANDLER:
190:    subGlobalErrorHandler(Err, Erl, "cCSOM.CreateNewListItem", "")

    End Function

    ''' <summary>
    ''' Creates one item from dicFields through CreateNewListItem and returns it with its Id loaded.
    ''' ListRelativeServerPath receives the list's root-folder address, and GetSiteURLAndListName is
    ''' given the default-view address and strActualInnerListName. The list, root folder, new item
    ''' and current user go in one ExecuteQuery. A missing list returns the unsent item with
    ''' blnProceed True, and a declined retry returns it with blnProceed False. With a non-blank
    ''' UserName, a failure goes to the handler, which returns Nothing.
    ''' </summary>
    Public Function AddNewListItem(ByVal strList As String, ByVal dicFields As Dictionary(Of String, cNameValuePair), ByRef blnProceed As Boolean, _
    Optional ByRef ListRelativeServerPath As String = "") As ListItem
10:     On Error GoTo ERROR_HANDLER
20:     Dim blnReadCredential As Boolean = False
        Dim List As List
        Dim objGUID As Guid
        Dim ItemNewID As Integer
        Dim NewItem As ListItem
        ' Each pass resolves the list again and builds a new item on the current context, so a
        ' retry after a rebuilt context does not reuse objects of the old one.
        Do While True
            Err.Clear()
180:        On Error Resume Next
30:         List = Nothing
50:         web = context.Web

70:         If Guid.TryParse(strList, objGUID) Then
80:             List = web.Lists.GetById(objGUID)
90:         Else
100:            List = web.Lists.GetByTitle(strList)
110:        End If
120:        context.Load(web.CurrentUser)
            'Load and execute the query.
130:        context.Load(List, Function(l) l.RootFolder, Function(l) l.DefaultViewUrl)
140:        context.Load(List.RootFolder, Function(f) f.ServerRelativeUrl)

150:        NewItem = Nothing
160:        NewItem = CreateNewListItem(context, List, dicFields)
170:        If Not blnReadCredential Then
                ' Runs on the first pass only.
                ReadCredential(Url)
            End If
190:        context.ExecuteQuery()

200:        If Err.Number = 0 Then
210:            blnProceed = True
220:            SaveCurrentUserInfoToRegistry(web.CurrentUser)
230:            ListRelativeServerPath = List.RootFolder.ServerRelativeUrl
240:            GetSiteURLAndListName(List.DefaultViewUrl, strActualInnerListName)
250:            If Not NewItem Is Nothing Then
260:                ItemNewID = NewItem.Id
270:            End If
280:            blnValidContext = True
290:            If blnReadCredential Then
310:                SaveCredential(Url)
330:            End If
340:            Exit Do
350:        ElseIf Trim(UserName) = "" Then
                ' Reached only with a blank UserName.
                Dim strErrDesc As String
360:            strErrDesc = Err.Description & " (AddNewListItem = " & Erl() & ") "
                Dim CSOMErrorType As CSOMErrorType
370:            CSOMErrorType = GetErrorType(Err)
380:            If CSOMErrorType = CSOMErrorType.ListDontExist Then
390:                Err.Clear()
400:                blnProceed = True
410:                Exit Do
                Else
420:                blnValidContext = False
430:                If ExecuteActionAgain(CSOMErrorType, strErrDesc, blnReadCredential) Then
440:                    blnReadCredential = True
450:                    Err.Clear()
460:                    Call AuthenticateCredential(, False)
470:                Else
490:                    blnProceed = False
                        ' The retry was declined; the unsent item is returned with blnProceed
                        ' False.
                        Exit Do
                    End If
                End If
            Else
530:            GoTo ERROR_HANDLER
            End If
        Loop
560:    Return NewItem
570:    Exit Function
' Logs the error; the function returns Nothing.
ERROR_HANDLER:
580:    subGlobalErrorHandler(Err, Erl, "cCSOM.AddNewListItem", "")
600:    Err.Clear()

    End Function

    ''' <summary>
    ''' Sends whatever has been queued on the current context; does nothing before a context is
    ''' built.
    ''' </summary>
    Public Sub ExecuteQuery()
10:     On Error GoTo ERROR_HANDLER
20:     If Not context Is Nothing Then
30:         context.ExecuteQuery()
40:     End If
50:     Exit Sub
ERROR_HANDLER:
60:     subGlobalErrorHandler(Err, Erl, "cCSOM.ExecuteQuery", "")

    End Sub
    ''' <summary>
    ''' Sets one field of ExistingItem. On error 5 the value is set again through
    ''' StripIllegalXMLChars, and any other error is logged by the handler. Nothing is sent here;
    ''' the caller's ExecuteQuery does that.
    ''' </summary>
    Private Sub UpdateItem(ByRef ExistingItem As ListItem, ByVal objSPItem As cNameValuePair)
10:     On Error GoTo ERROR_HANDLER
20:     On Error Resume Next
30:     ExistingItem(objSPItem.FieldName) = objSPItem.FieldValue
40:     If Err.Number = 5 Then
50:         ExistingItem(objSPItem.FieldName) = StripIllegalXMLChars(objSPItem.FieldValue)
60:     ElseIf Err.Number <> 0 Then
70:         GoTo ERROR_HANDLER
80:     End If
90:     Err.Clear()
100:    Exit Sub
ERROR_HANDLER:
110:    subGlobalErrorHandler(Err, Erl, "cCSOM.UpdateItem", "")

    End Sub
    ''' <summary>
    ''' Updates item ItemID with dicFields and returns it. When the server cannot reach the item and
    ''' a lookup by ID finds none, a new item is created instead and ItemNewID gets its Id.
    ''' blnHasAttachments is read from the item's Attachments field when the update went through.
    ''' ListRelativeServerPath and strActualInnerListName are filled as in AddNewListItem. An empty
    ''' strList returns Nothing without a query.
    ''' </summary>
    Public Function UpdateListItems(ByVal strList As String, ByVal ItemID As Integer, ByVal dicFields As Dictionary(Of String, cNameValuePair), _
    Optional ByRef blnHasAttachments As Boolean = False, Optional ByRef ItemNewID As Integer = 0, Optional ByRef ListRelativeServerPath As String = "") As ListItem

10:     On Error GoTo ERROR_HANDLER
20:     Dim blnReadCredential As Boolean = False
        Dim strVal As String = ""
        Dim List As List
        Dim newItem As ListItem
        ' Filled only when the server ran the inner catch. A count of 0 then leads to
        ' CreateNewListItem and a second ExecuteQuery, whose failure leaves ItemNewID at 0. A
        ' non-zero count creates nothing, and the returned item's Id stays unread.
        Dim ListItemColl As ListItemCollection
        ' Both try blocks run on the server in the same request. If reaching item ItemID fails,
        ' the inner catch queries the list for items with that ID, loading only ID, and the empty
        ' outer catch absorbs list errors. ExecuteQuery can therefore succeed without the update,
        ' which shows up below as an unreadable item Id.
        Do While True
            Err.Clear()
520:        On Error Resume Next
40:         List = Nothing
60:         newItem = Nothing
70:         ListItemColl = Nothing

80:         If strList <> "" Then
90:             Dim scope As ExceptionHandlingScope = Nothing
100:            Dim mainScope As New ExceptionHandlingScope(context)

110:            Using mainScope.StartScope()

120:                Using mainScope.StartTry()
130:                    Dim objGUID As Guid
140:                    If Guid.TryParse(strList, objGUID) Then
150:                        List = context.Web.Lists.GetById(objGUID)
160:                    Else
170:                        List = context.Web.Lists.GetByTitle(strList)
180:                    End If
190:                    context.Load(List, Function(l) l.RootFolder, Function(l) DirectCast(l.DefaultViewUrl, Object))
200:                    context.Load(List.RootFolder, Function(f) DirectCast(f.ServerRelativeUrl, Object))


210:                    scope = New ExceptionHandlingScope(context)

220:                    Using scope.StartScope()
230:                        Using scope.StartTry()

240:                            newItem = List.GetItemById(ItemID)

250:                            For Each vFields In dicFields.Values
                                    ' Values are queued through UpdateItem and reach the server
                                    ' inside the inner try.
                                    UpdateItem(newItem, vFields)
270:                            Next
280:                            newItem.Update()

290:                            context.Load(newItem, Function(lt) lt.Id, Function(lt) lt.Item("Attachments"))

300:                        End Using

310:                        Using scope.StartCatch()

320:                            Dim Quesrry As New CamlQuery()
330:                            Dim strQuery As String = ""
340:                            strQuery = "<Query><Where><Eq><FieldRef Name=*ID* /><Value Type =*Counter*>" & ItemID & "</Value></Eq></Where></Query>"
350:                            Dim strCAMLQuery As String = ""
360:                            strCAMLQuery = "<View><ViewFields>"
370:                            strCAMLQuery = strCAMLQuery & "<FieldRef Name=*ID*/>"
380:                            strCAMLQuery = strCAMLQuery & "</ViewFields>"
390:                            strCAMLQuery = strCAMLQuery & strQuery
400:                            strCAMLQuery = strCAMLQuery & "</View>"
410:                            strCAMLQuery = Replace(strCAMLQuery, "*", Chr(34))
420:                            Quesrry.ViewXml = strCAMLQuery
430:                            ListItemColl = List.GetItems(Quesrry)
440:                            context.Load(ListItemColl)
450:                        End Using
460:                    End Using
470:                End Using
480:                Using mainScope.StartCatch()
490:                End Using
500:            End Using
510:            If Not blnReadCredential Then
                    ' Runs on the first pass only.
                    ReadCredential(Url)
                End If
530:            context.ExecuteQuery()

640:            If Err.Number = 0 Then

660:                ListRelativeServerPath = List.RootFolder.ServerRelativeUrl

670:                GetSiteURLAndListName(List.DefaultViewUrl, strActualInnerListName)

690:                Dim TempID As Integer = GetIDFromListItem(newItem)
700:                If TempID <= 0 Then
710:                    If Not ListItemColl Is Nothing Then
720:                        If ListItemColl.Count = 0 Then
730:                            newItem = CreateNewListItem(context, List, dicFields)
740:                            context.ExecuteQuery()
750:                            TempID = GetIDFromListItem(newItem)
760:                            ItemNewID = TempID
770:                        End If
780:                    End If
790:                Else
800:                    blnHasAttachments = newItem.Item("Attachments")
810:                End If
820:                blnValidContext = True
830:                If blnReadCredential Then
850:                    SaveCredential(Url)
870:                End If
880:                Exit Do
890:            ElseIf Trim(UserName) = "" Then
                    ' Reached only with a blank UserName; otherwise the failure goes to the
                    ' handler, which returns Nothing.
                    Dim strErrDesc As String
900:                strErrDesc = Err.Description & " (UpdateListItems = " & Erl() & ") "
                    Dim CSOMErrorType As CSOMErrorType
910:                CSOMErrorType = GetErrorType(Err)
920:                If CSOMErrorType = CSOMErrorType.ListDontExist Then
930:                    Err.Clear()
950:                    Exit Do
                    Else
960:                    blnValidContext = False
970:                    If ExecuteActionAgain(CSOMErrorType, strErrDesc, blnReadCredential) Then
980:                        blnReadCredential = True
990:                        Err.Clear()

1000:                       Call AuthenticateCredential(, False)
1010:                   Else
                            ' The retry was declined; the item object queued in this attempt is
                            ' returned.
                            Exit Do
                        End If
                    End If
                Else
1070:               GoTo ERROR_HANDLER
                End If
            Else
                ' With an empty strList, no query runs and Nothing is returned.
                Exit Do
            End If
        Loop
1110:   Return newItem
1120:   Exit Function
' Logs the error; the function returns Nothing.
ERROR_HANDLER:
1130:   subGlobalErrorHandler(Err, Erl, "cCSOM.UpdateListItems", strVal)
1150:   Err.Clear()

    End Function
    ''' <summary>
    ''' Sets the same dicFields values on each item whose ID is in colItemsID and sends all updates
    ''' in one ExecuteQuery. Returns True on success, where an empty colItemsID only loads the
    ''' current user, and for a missing list; an empty strList returns False without a query. It
    ''' calls no SaveCredential and does not set blnValidContext True. With a non-blank UserName, a
    ''' failure goes to the handler and returns False.
    ''' </summary>
    Public Function UpdateMultipleItemsInList(ByVal strList As String, ByVal colItemsID As Collection, ByVal dicFields As Dictionary(Of String, cNameValuePair)) As Boolean
10:     On Error GoTo ERROR_HANDLER
20:     Dim blnReadCredential As Boolean = False
        Dim blnReturn As Boolean

        Do While True
30:         Err.Clear()
40:         On Error Resume Next
50:         blnReturn = False
60:         Dim List As List = Nothing
80:         Dim newItem As ListItem = Nothing
90:         Dim objGUID As Guid

110:        If strList <> "" Then
130:            web = context.Web

140:            If Guid.TryParse(strList, objGUID) Then
150:                List = web.Lists.GetById(objGUID)
160:            Else
170:                List = web.Lists.GetByTitle(strList)
180:            End If
190:            context.Load(web.CurrentUser)

200:            For Each row As Integer In colItemsID
210:                newItem = List.GetItemById(row)
220:                For Each vFields In dicFields.Values
                        ' Error 5 on an assignment gets one retry with StripIllegalXMLChars. Any
                        ' other error jumps to the handler, which abandons the whole batch and
                        ' returns False.
                        On Error Resume Next
230:                    newItem(vFields.FieldName) = vFields.FieldValue
240:                    If Err.Number = 5 Then
250:                        newItem(vFields.FieldName) = StripIllegalXMLChars(vFields.FieldValue)
260:                    ElseIf Err.Number <> 0 Then
270:                        GoTo ERROR_HANDLER
280:                    End If
290:                    Err.Clear()

300:                Next
310:                newItem.Update()

320:            Next
330:            If Not blnReadCredential Then
                    ' Runs on the first pass only.
                    ReadCredential(Url)
                End If
340:            context.ExecuteQuery()
350:            If Err.Number <> 0 Then
360:                If Trim(UserName) = "" Then
                        ' Reached only with a blank UserName.
                        Dim strErrDesc As String
370:                    strErrDesc = Err.Description & " (UpdateMultipleItemsInList = " & Erl() & ") "
                        Dim CSOMErrorType As CSOMErrorType
380:                    CSOMErrorType = GetErrorType(Err)
390:                    If CSOMErrorType = CSOMErrorType.ListDontExist Then
400:                        Err.Clear()
410:                        blnReturn = True
420:                        Exit Do
                        Else
430:                        blnValidContext = False
440:                        If ExecuteActionAgain(CSOMErrorType, strErrDesc, blnReadCredential) Then
450:                            blnReadCredential = True
460:                            Err.Clear()

470:                            Call AuthenticateCredential(, False)
480:                        Else
500:                            blnReturn = False
                                ' The retry was declined, so False is returned.
                                Exit Do
                            End If
                        End If
                    Else
540:                    GoTo ERROR_HANDLER
                    End If
                Else
570:                SaveCurrentUserInfoToRegistry(web.CurrentUser)
                    blnReturn = True
                    Exit Do
                End If
            Else
                ' An empty strList leaves the loop with False.
                Exit Do
            End If
        Loop
600:    Return blnReturn
610:    Exit Function
ERROR_HANDLER:
620:    subGlobalErrorHandler(Err, Erl, "cCSOM.UpdateMultipleItemsInList", "")
630:    Return blnReturn
640:    Err.Clear()

    End Function
    ''' <summary>
    ''' Returns the item's Id, or 0 when the item is Nothing or its Id cannot be read, for example
    ''' because the query that should have loaded it failed. Resume Next turns that read error into
    ''' the default of 0. UpdateListItems relies on this 0 to detect a failed update.
    ''' </summary>
    Private Function GetIDFromListItem(ByVal listitem As ListItem) As Integer
10:     On Error GoTo ERROR_HANDLER
        On Error Resume Next
20:     Dim rtrn As Integer = 0
30:     If Not listitem Is Nothing Then
            On Error Resume Next
40:         If Not IsDBNull(listitem.Id) Then
50:             rtrn = listitem.Id
60:         End If
70:     End If
80:     Return rtrn
90:     Err.Clear()
100:    Exit Function
ERROR_HANDLER:
110:    subGlobalErrorHandler(Err, Erl, "cCSOM.GetIDFromListItem", "")
    End Function
    ''' <summary>
    ''' Formats a scope's server error as "type: message; details; value; stack trace; code", or
    ''' returns an empty string when the scope is Nothing or recorded no exception. The fields are
    ''' filled only by the ExecuteQuery that ran the scope.
    ''' </summary>
    Private Function GetExceptionDetailFromHandlingScope(ByVal xScopeOutside As ExceptionHandlingScope) As String
        Dim rtrn As String = ""
        If Not xScopeOutside Is Nothing Then

            If xScopeOutside.HasException Then
                With (xScopeOutside)
                    rtrn = String.Format("{0}: {1}; {2}; {3}; {4}; {5}", .ServerErrorTypeName, .ErrorMessage, .ServerErrorDetails, .ServerErrorValue, .ServerStackTrace, .ServerErrorCode)
                End With
            End If
        End If
        Return rtrn
    End Function
    ''' <summary>
    ''' Turns each field name into an expression that reads listItem(name), for use with Include, so
    ''' LoadQuery brings back just those fields for every item. The name is copied into a variable
    ''' declared inside the loop, so each expression captures its own name. An empty list gives an
    ''' empty array.
    ''' </summary>
    Private Shared Function CreateListItemLoadExpressions(viewFields As List(Of String)) As Expression(Of Func(Of ListItem, Object))()
10:     On Error GoTo ERROR_HANDLER
20:     Dim expressionList As New List(Of Expression(Of Func(Of ListItem, Object)))()

30:     For Each viewField As String In viewFields
40:         Dim viewFieldRef As String = viewField
50:         Dim expression As Expression(Of Func(Of ListItem, Object)) = Function(listItem) listItem(viewFieldRef)
60:         expressionList.Add(expression)
70:     Next

80:     Return expressionList.ToArray()
' Logs the error and returns Nothing.
ERROR_HANDLER:
100:    subGlobalErrorHandler(Err, Erl, "Global.CreateListItemLoadExpressions", "")

    End Function
    ''' <summary>
    ''' Creates a list with ListName, the ListType template and Description in one ExecuteQuery.
    ''' Returns True on success and for ListDontExist. With a non-blank UserName, a failure goes to
    ''' the handler and returns False. No current user is loaded or saved here.
    ''' </summary>
    Public Function AddList(ByVal ListName As String, ByVal Description As String, ByVal ListType As Client.ListTemplateType) As Boolean
10:     On Error GoTo ERROR_HANDLER
20:     Dim blnReadCredential As Boolean = False
        Dim blnReturn As Boolean
        Do While True
            Err.Clear()
130:        On Error Resume Next
30:         blnReturn = False
40:         web = context.Web
50:         Dim List As Client.List

60:         Dim lCreate As New ListCreationInformation
70:         lCreate.Title = ListName
80:         lCreate.TemplateType = ListType
90:         List = web.Lists.Add(lCreate)
100:        List.Description = Description
110:        List.Update()
120:        If Not blnReadCredential Then
                ' Runs on the first pass only.
                ReadCredential(Url)
            End If

140:        context.ExecuteQuery()

150:        If Err.Number = 0 Then

160:            If blnReadCredential Then
180:                SaveCredential(Url)
200:            End If

210:            blnReturn = True
220:            Exit Do
230:        ElseIf Trim(UserName) = "" Then
                ' Reached only with a blank UserName.
                Dim strErrDesc As String
240:            strErrDesc = Err.Description & " (AddList = " & Erl() & ") "
                Dim CSOMErrorType As CSOMErrorType
250:            CSOMErrorType = GetErrorType(Err)
260:            If CSOMErrorType = CSOMErrorType.ListDontExist Then
270:                Err.Clear()
280:                blnReturn = True
290:                Exit Do
                End If

300:            If ExecuteActionAgain(CSOMErrorType, strErrDesc, blnReadCredential) Then
310:                blnReadCredential = True
320:                Call AuthenticateCredential(, False)
330:                Err.Clear()
340:            Else
360:                blnReturn = False
                    ' The retry was declined, so False is returned.
                    Exit Do
                End If
            Else
400:            GoTo ERROR_HANDLER
            End If
        Loop
430:    Return blnReturn
440:    Exit Function
ERROR_HANDLER:
450:    subGlobalErrorHandler(Err, Erl, "cCSOM.AddList", "")
460:    Return blnReturn
470:    Err.Clear()

    End Function
    ''' <summary>
    ''' Attaches each file whose FieldValue path exists on disk to newItem, with one ExecuteQuery
    ''' per file through AddAttachmentsToListItem; paths that do not exist are skipped. Errors
    ''' inside AddAttachmentsToListItem are logged there, so the result stays True. False comes only
    ''' from an error in this loop, such as FilesCollection being Nothing.
    ''' </summary>
    Public Function AddAttachmentThroughCSOM(ByVal newItem As Microsoft.SharePoint.Client.ListItem, ByVal ListName As String, ByVal ListRelativeServerPath As String, ByVal itemID As Integer, _
    ByVal FilesCollection As Dictionary(Of String, cNameValuePair)) As Boolean
10:     On Error GoTo ERROR_HANDLER
20:     Dim blnReturn As Boolean = False
30:     Dim strFilePath As String = ""

230:    If FilesCollection.Values.Count > 0 Then

            Dim vFile As cNameValuePair
260:        For Each vFile In FilesCollection.Values
270:            strFilePath = vFile.FieldValue

290:            If My.Computer.FileSystem.FileExists(strFilePath) Then

                    ' newItem must belong to this class's context, because the upload is sent with
                    ' context.ExecuteQuery.
                    AddAttachmentsToListItem(newItem, strFilePath)
370:            End If
380:        Next
390:    End If

410:    blnReturn = True
420:    Return blnReturn
' Logs the file path and ListRelativeServerPath, then returns False.
ERROR_HANDLER:
440:    If Err.Number = 0 Then
            Exit Function
        End If
450:    subGlobalErrorHandler(Err, Erl, "cCSOM.AddAttachmentThroughCSOM", "File=" & strFilePath & vbNewLine & "RelativeListURL=" & ListRelativeServerPath)
460:    Err.Clear()
470:    Return blnReturn

    End Function
    ''' <summary>
    ''' Opens the file with FileShare.ReadWrite so that a file another program still has open for
    ''' writing can be read. The attachment is sent in its own ExecuteQuery inside the Using,
    ''' because the content stream must stay open until the upload is sent. The attachment keeps the
    ''' local file name.
    ''' </summary>
    Private Sub AddAttachmentsToListItem(ByVal newItem As Client.ListItem, ByVal filepath As String)
10:     On Error GoTo ERROR_HANDLER
20:     Dim attInfo As Client.AttachmentCreationInformation

30:     Using fileStream As New FileStream(filepath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
40:         attInfo = New Client.AttachmentCreationInformation

50:         attInfo.FileName = System.IO.Path.GetFileName(filepath)
60:         attInfo.ContentStream = fileStream
70:         Dim SPAttached As Client.Attachment = newItem.AttachmentFiles.Add(attInfo)
80:         context.Load(SPAttached)
90:         context.ExecuteQuery()
100:    End Using

120:    Exit Sub
' A failed upload is logged here and not reported to the caller.
ERROR_HANDLER:
130:    subGlobalErrorHandler(Err, Erl, "cCSOM.AddAttachmentsToListItem", "")
    End Sub

    ''' <summary>
    ''' Reads the whole file into one byte array sized from FileInfo.Length. A missing file, a read
    ''' error or a length beyond Integer.MaxValue, which fails the conversion for ReadBytes, ends in
    ''' the handler and returns Nothing.
    ''' </summary>
    Public Function FileToByte(ByVal fname As String) As Byte()
10:     On Error GoTo ERROR_HANDLER
20:     Dim finfo As New IO.FileInfo(fname)
30:     Dim numBytes As Long = finfo.Length
40:     Dim fStream As New IO.FileStream(fname, System.IO.FileMode.Open, System.IO.FileAccess.Read)
50:     Dim br As New IO.BinaryReader(fStream)
60:     FileToByte = br.ReadBytes(numBytes)
70:     br.Close()
80:     fStream.Close()
90:     Exit Function
ERROR_HANDLER:
        subGlobalErrorHandler(Err, Erl, "cCSOM.FileToByte", "")
    End Function
    ''' <summary>
    ''' Resolves UserEmail to a user principal through Utility.ResolvePrincipal, searching all
    ''' principal sources and treating the input as an email address only. A failed query or an
    ''' unresolved address returns Nothing, because Resume Next covers both the query and the read
    ''' of Value.
    ''' </summary>
    Public Function GetSharePointUserFromEmail(ByVal UserEmail As String) As Client.Utilities.PrincipalInfo
10:     On Error GoTo ERROR_HANDLER
20:     Dim rtrnPrincipal As Client.Utilities.PrincipalInfo = Nothing

        Dim user As ClientResult(Of PrincipalInfo)

30:     user = Utility.ResolvePrincipal(context, context.Web, UserEmail, PrincipalType.User, PrincipalSource.All, Nothing, True)
40:     On Error Resume Next
50:     context.ExecuteQuery()
60:     rtrnPrincipal = user.Value
        ' Clears whatever the query or the Value read raised, so the caller sees no error.
        Err.Clear()

70:     Return rtrnPrincipal
80:     Exit Function
ERROR_HANDLER:
90:     subGlobalErrorHandler(Err, Erl, "cCSOM.GetSharePointUserFromEmail", "")
100:    Err.Clear()

    End Function
    ''' <summary>
    ''' Loads the entry with that Id from the site's user information list. Query errors are ignored
    ''' and the item object is returned either way, so a failed query gives an item whose fields
    ''' cannot be read.
    ''' </summary>
    Public Function GetSharePointUserProfileFromSharePointUserId(ByVal Id As Integer) As Client.ListItem
10:     On Error GoTo ERROR_HANDLER
20:     Dim UserItem As Client.ListItem = Nothing

30:     UserItem = context.Web.SiteUserInfoList.GetItemById(Id)
40:     context.Load(UserItem)
50:     On Error Resume Next
60:     context.ExecuteQuery()
70:     Return UserItem
80:     Exit Function

ERROR_HANDLER:
90:     subGlobalErrorHandler(Err, Erl, "cCSOM.GetSharePointUserProfileFromSharePointUserId", "")
100:    Err.Clear()

    End Function
    ''' <summary>
    ''' ServerVersion is known only once the context has completed a request, so this belongs after
    ''' an ExecuteQuery; before that the read fails and the handler returns Nothing. The major
    ''' number is returned as a string.
    ''' </summary>
    Public Function GetSharePointVersion() As String
        On Error GoTo ERROR_HANDLER
        Return context.ServerVersion.Major
        Exit Function
ERROR_HANDLER:
90:     subGlobalErrorHandler(Err, Erl, "cCSOM.GetSharePointVersion", "")
100:    Err.Clear()

    End Function
    ''' <summary>
    ''' Returns the same value as GetSharePointVersion, as an Integer. CreateNewSite compares it
    ''' with 14 to choose which address of the new site to load.
    ''' </summary>
    Public Function GetSharePointVersionInteger() As Integer
        On Error GoTo ERROR_HANDLER
        Return context.ServerVersion.Major
        Exit Function
ERROR_HANDLER:
90:     subGlobalErrorHandler(Err, Erl, "cCSOM.GetSharePointVersion", "")
100:    Err.Clear()

    End Function
    ''' <summary>
    ''' Returns the entries of the site's user information list with only ID, Name, EMail and Title
    ''' loaded. The CAML view limits the columns the server returns, and Include with
    ''' CreateListItemLoadExpressions limits what is loaded into each item. Returns Nothing when the
    ''' query fails.
    ''' </summary>
    Public Function GetAllSharePointUsers() As IEnumerable(Of Client.ListItem)
10:     On Error GoTo ERROR_HANDLER
30:     Dim List As List = context.Web.SiteUserInfoList
40:     Dim Quesrry As New CamlQuery()
50:     Dim strCAMLQuery As String = ""
60:     strCAMLQuery = "<View><ViewFields>"
70:     strCAMLQuery = strCAMLQuery & "<FieldRef Name=*ID*/>"
80:     strCAMLQuery = strCAMLQuery & "<FieldRef Name=*Name*/>"
90:     strCAMLQuery = strCAMLQuery & "<FieldRef Name=*EMail*/>"
100:    strCAMLQuery = strCAMLQuery & "<FieldRef Name=*Title*/>"
110:    strCAMLQuery = strCAMLQuery & "</ViewFields></View>"
120:    strCAMLQuery = Replace(strCAMLQuery, "*", Chr(34))
130:    Quesrry.ViewXml = strCAMLQuery
140:    Dim itmCollection As ListItemCollection = List.GetItems(Quesrry)

150:    Dim fStringLoadExp As List(Of String) = New List(Of String)
160:    fStringLoadExp.Add("ID")
170:    fStringLoadExp.Add("Name")
180:    fStringLoadExp.Add("EMail")
190:    fStringLoadExp.Add("Title")

210:    Dim lExp As Expression(Of Func(Of ListItem, Object))() = CreateListItemLoadExpressions(fStringLoadExp)
220:    Dim objSPItem As IEnumerable(Of Client.ListItem) = Nothing
230:    objSPItem = context.LoadQuery(itmCollection.Include(lExp))

240:    context.ExecuteQuery()

250:    Return objSPItem
ERROR_HANDLER:
270:    subGlobalErrorHandler(Err, Erl, "cCSOM.GetAllSharePointUsers", "")
280:    Err.Clear()


    End Function
    ''' <summary>
    ''' Works like GetAllSharePointUsers, but returns only entries whose EMail is not null and also
    ''' loads Department, MobilePhone, JobTitle, TimeZone and IsSiteAdmin. The view fields and the
    ''' load expressions must name the same fields, because reading a field that was not loaded
    ''' raises.
    ''' </summary>
    Public Function ImportUsersFromSharePoint() As IEnumerable(Of Client.ListItem)
10:     On Error GoTo ERROR_HANDLER
30:     Dim List As List = context.Web.SiteUserInfoList
40:     Dim Quesrry As New CamlQuery()
50:     Dim strQuery As String = ""
60:     strQuery = "<Query><Where><IsNotNull><FieldRef Name=*EMail* /></IsNotNull></Where></Query>"
70:     Dim strCAMLQuery As String = ""
80:     strCAMLQuery = "<View><ViewFields>"
90:     strCAMLQuery = strCAMLQuery & "<FieldRef Name=*ID*/>"
100:    strCAMLQuery = strCAMLQuery & "<FieldRef Name=*Name*/>"
110:    strCAMLQuery = strCAMLQuery & "<FieldRef Name=*EMail*/>"
120:    strCAMLQuery = strCAMLQuery & "<FieldRef Name=*Title*/>"
130:    strCAMLQuery = strCAMLQuery & "<FieldRef Name=*Department*/>"
140:    strCAMLQuery = strCAMLQuery & "<FieldRef Name=*MobilePhone*/>"
150:    strCAMLQuery = strCAMLQuery & "<FieldRef Name=*JobTitle*/>"
160:    strCAMLQuery = strCAMLQuery & "<FieldRef Name=*TimeZone*/>"
170:    strCAMLQuery = strCAMLQuery & "<FieldRef Name=*IsSiteAdmin*/>"
180:    strCAMLQuery = strCAMLQuery & "</ViewFields>"
190:    strCAMLQuery = strCAMLQuery & strQuery
200:    strCAMLQuery = strCAMLQuery & "</View>"
210:    strCAMLQuery = Replace(strCAMLQuery, "*", Chr(34))
220:    Quesrry.ViewXml = strCAMLQuery
230:    Dim itmCollection As ListItemCollection = List.GetItems(Quesrry)

240:    Dim fStringLoadExp As List(Of String) = New List(Of String)
250:    fStringLoadExp.Add("ID")
260:    fStringLoadExp.Add("Name")
270:    fStringLoadExp.Add("EMail")
280:    fStringLoadExp.Add("Title")
290:    fStringLoadExp.Add("Department")
300:    fStringLoadExp.Add("MobilePhone")
310:    fStringLoadExp.Add("JobTitle")
320:    fStringLoadExp.Add("TimeZone")
330:    fStringLoadExp.Add("IsSiteAdmin")
350:    Dim lExp As Expression(Of Func(Of ListItem, Object))() = CreateListItemLoadExpressions(fStringLoadExp)
360:    Dim objSPItem As IEnumerable(Of Client.ListItem) = Nothing
370:    objSPItem = context.LoadQuery(itmCollection.Include(lExp))

380:    context.ExecuteQuery()

390:    Return objSPItem
ERROR_HANDLER:
410:    subGlobalErrorHandler(Err, Erl, "cCSOM.ImportUsersFromSharePoint", "")
420:    Err.Clear()

    End Function
    ''' <summary>
    ''' Creates a sub-site of the current site after checking ManageSubwebs in a first query, and
    ''' returns True and newUrl on success. Otherwise ErrorMessasge holds a permission message or an
    ''' already-exists message. The check runs under Resume Next, so a failed permission query reads
    ''' as False and produces the permission message.
    ''' </summary>
    Public Function CreateNewSite(ByVal Title As String, ByVal Description As String, ByVal SiteName As String _
    , Optional ByVal SiteType As SharePointSiteType = SharePointSiteType.BlankSite _
    , Optional ByVal blnSamePermission As Boolean = True, Optional ByRef newUrl As String = "", Optional ByRef ErrorMessasge As String = "") As Boolean

10:     On Error GoTo ERROR_HANDLER
20:     Dim blnReturn As Boolean = False

30:     Dim perms As New Client.BasePermissions()
40:     perms.Set(PermissionKind.ManageSubwebs)

50:     Dim sharePointVersion As Integer = 0
60:     Dim hasManageSubWebsPermission = context.Web.DoesUserHavePermissions(perms)
        On Error Resume Next
70:     context.ExecuteQuery()
80:     If hasManageSubWebsPermission.Value = True Then
90:         sharePointVersion = GetSharePointVersionInteger()
100:        Dim LocaleId As Integer = 1033 'English
110:        Dim wci As New WebCreationInformation
120:        With wci
130:            .Url = SiteName
140:            .Title = Title
150:            .Description = Description
160:            .WebTemplate = GetWebTemplateNameFromEnumType(SiteType)
170:            .Language = LocaleId
180:            .UseSamePermissionsAsParentSite = blnSamePermission
190:        End With

            ' Uses the template from GetWebTemplateNameFromEnumType and language 1033. Servers
            ' with a major version above 14 give the full Url directly; older ones give only
            ' ServerRelativeUrl, so the site collection's Url is loaded too in order to rebuild
            ' it.
            Dim NewSite As Client.Web = context.Web.Webs.Add(wci)
200:        If sharePointVersion > 14 Then
210:            context.Load(NewSite, Function(w) w.Url)
220:        Else
230:            context.Load(NewSite, Function(w) w.ServerRelativeUrl)
240:            context.Load(context.Site, Function(s) s.Url)
250:        End If
            On Error Resume Next
260:        context.ExecuteQuery()

270:        If Err.Number = 0 Then
280:            blnReturn = True
290:            If sharePointVersion > 14 Then
300:                newUrl = NewSite.Url
310:            Else
320:                newUrl = New Uri(context.Site.Url).GetLeftPart(UriPartial.Authority) & NewSite.ServerRelativeUrl
330:            End If
340:        Else
350:            ErrorMessasge = "The site '" & SiteName & "' might have already existed!" & vbNewLine & _
                "Try with another Site Name" & vbNewLine & vbNewLine & _
                "Error:" & Err.Description
360:            Err.Clear()
370:        End If
380:    Else
390:        ErrorMessasge = "You don't appear to have adequate permission on the'" & context.Url & "' site to perform this action!" & vbNewLine & "Review your permission options with your administrator (CreateNewSite)"
400:    End If

410:    perms = Nothing
420:    Return blnReturn
430:    Exit Function
' Logs the error and returns False.
ERROR_HANDLER:
440:    subGlobalErrorHandler(Err, Erl, "cCSOM.CreateNewSite", "")
450:    Err.Clear()

    End Function
    ''' <summary>
    ''' Maps the site type to a web template name; any type without its own case gets the same
    ''' template as BlankSite.
    ''' </summary>
    Private Function GetWebTemplateNameFromEnumType(ByVal SiteType As SharePointSiteType) As String
10:     On Error GoTo ERROR_HANDLER
20:     Dim rtrn As String = ""
30:     Select Case SiteType
            Case SharePointSiteType.BlankSite
40:             rtrn = "STS#1"
50:         Case SharePointSiteType.TeamSite
60:             rtrn = "STS#0"
70:         Case SharePointSiteType.DocumentWorkspace
80:             rtrn = "STS#2"
90:         Case SharePointSiteType.BasicMeetingWorkspace
100:            rtrn = "MPS#0"
110:        Case SharePointSiteType.BlankMeetingWorkspace
120:            rtrn = "MPS#1"
130:        Case SharePointSiteType.DecisionMeetingWorkspace
140:            rtrn = "MPS#2"
150:        Case SharePointSiteType.SocialMeetingWorkspace
160:            rtrn = "MPS#3"
170:        Case SharePointSiteType.MultipageMeetingWorkspace
180:            rtrn = "MPS#4"
190:        Case SharePointSiteType.Blog
200:            rtrn = "BLOG#0"
210:        Case SharePointSiteType.GroupWorkSite
220:            rtrn = "SGS#0"
230:        Case Else
240:            rtrn = "STS#1"
250:    End Select
260:    Return rtrn
270:    Exit Function
ERROR_HANDLER:
280:    subGlobalErrorHandler(Err, Erl, "cCSOM.GetWebTemplateNameFromEnumType", "")
290:    Err.Clear()

    End Function
    ''' <summary>
    ''' Creates a list after checking ManageLists in a first query, as CreateNewSite does for sites.
    ''' On success, ListGUID gets the id in "B" format with braces, which GetListByIDOrTitle and the
    ''' other lookups accept, and DefaultViewUrl gets the new list's view address. Any failure of
    ''' the create query is reported in ErrorMessasge as a possible name clash with the error text,
    ''' and False is returned.
    ''' </summary>
    Public Function CreateNewList(ByVal ListName As String, ByVal Description As String _
    , ByVal template As Client.ListTemplateType, Optional ByRef ListGUID As String = "" _
    , Optional ByRef DefaultViewUrl As String = "", Optional ByRef ErrorMessasge As String = "") As Boolean

10:     On Error GoTo ERROR_HANDLER
20:     Dim blnReturn As Boolean
30:     Dim perms As New Client.BasePermissions()
40:     perms.Set(Client.PermissionKind.ManageLists)
50:     Dim hasManageListPermission = context.Web.DoesUserHavePermissions(perms)
60:     On Error Resume Next
70:     context.ExecuteQuery()
80:     If hasManageListPermission.Value = True Then
90:         Dim NewList As Microsoft.SharePoint.Client.List
100:        Dim lCreate As New ListCreationInformation
110:        lCreate.Title = ListName
120:        lCreate.TemplateType = template
130:        NewList = context.Web.Lists.Add(lCreate)

140:        NewList.Description = Description
150:        NewList.Update()

160:        context.Load(NewList, Function(l) l.Id, Function(l) l.DefaultViewUrl)
170:        On Error Resume Next
180:        context.ExecuteQuery()


190:        If Err.Number = 0 Then
200:            ListGUID = NewList.Id.ToString("B")
210:            DefaultViewUrl = NewList.DefaultViewUrl
220:            blnReturn = True
230:        Else
240:            ErrorMessasge = "The list '" & ListName & "' might have already existed!" & vbNewLine & _
                "Try with another List Name" & vbNewLine & vbNewLine & _
                "Error:" & Err.Description
250:            Err.Clear()

260:        End If
270:    Else
280:        ErrorMessasge = "You don't appear to have adequate permission on the'" & context.Url & "' site to perform this action!" & vbNewLine & "Review your permission options with your administrator (CreateNewList)"

290:    End If

300:    Return blnReturn

310:    Exit Function
' Logs the error and returns False.
ERROR_HANDLER:
320:    subGlobalErrorHandler(Err, Erl, "cCSOM.CreateNewList", "")
330:    Err.Clear()

    End Function
    ''' <summary>
    ''' The retry loop of GetListFields for the members below: on each attempt subQueue queues their
    ''' work on the current context and one ExecuteQuery sends it with the current user. Returns False
    ''' when the list does not exist or no further attempt is wanted.
    ''' </summary>
    Private Function ExecuteQueryAgainUntilDone(ByVal strCaller As String, ByVal subQueue As Action) As Boolean
10:     On Error GoTo ERROR_HANDLER
20:     Dim blnReadCredential As Boolean = False
        ' Loops until success, a missing list or a declined retry. subQueue runs again on each
        ' pass after web has been re-pointed to the current context, so everything it queues
        ' belongs to the rebuilt context.
        Do While True
            Err.Clear()
            ' Errors raised while subQueue builds the request are handled the same way as query
            ' errors.
            On Error Resume Next
30:         web = context.Web
40:         subQueue()
50:         context.Load(web.CurrentUser)
60:         context.ExecuteQuery()

70:         If Err.Number = 0 Then
80:             blnValidContext = True
90:             If blnReadCredential Then
100:                SaveCredential(Url)
110:            End If
120:            SaveCurrentUserInfoToRegistry(web.CurrentUser)
130:            Return True
140:        End If
            ' strCaller names the operation in both the description and the handler's log.
            Dim strErrDesc As String
150:        strErrDesc = Err.Description & " (" & strCaller & " = " & Erl() & ") "
            ' Unlike GetList and similar members, this loop calls no ReadCredential and retries
            ' whatever UserName holds.
            Dim CSOMErrorType As CSOMErrorType
160:        CSOMErrorType = GetErrorType(Err)
170:        If CSOMErrorType = CSOMErrorType.ListDontExist Then
180:            Err.Clear()
190:            Return False
200:        End If
210:        blnValidContext = False
220:        If Not ExecuteActionAgain(CSOMErrorType, strErrDesc, blnReadCredential) Then
230:            Return False
240:        End If
250:        blnReadCredential = True
260:        Err.Clear()
270:        Call AuthenticateCredential(, False)
        Loop
' Logs the error under strCaller and returns False.
ERROR_HANDLER:
280:    subGlobalErrorHandler(Err, Erl, "cCSOM." & strCaller, "")

    End Function
    ''' <summary>
    ''' The list by its id when strList holds one, by its server-relative address (as
    ''' "/sites/team/Lists/Cases") when it starts with "/", else by its title.
    ''' </summary>
    Private Function GetListByIDOrTitle(ByVal strList As String) As List
        Dim objGUID As Guid
        ' TryParse accepts braces, so the "B" ids produced by LoadListsToDictionary and
        ' CreateNewList are found by id.
        If Guid.TryParse(strList, objGUID) Then
            Return context.Web.Lists.GetById(objGUID)
        End If
        ' Checked after the GUID test, so only a string that is not a GUID and starts with "/" is
        ' treated as an address; anything else, such as "Cases", is treated as a title.
        If Left(strList, 1) = "/" Then
            Return context.Web.GetList(strList)
        End If
        Return context.Web.Lists.GetByTitle(strList)
    End Function
    ''' <summary>
    ''' Queues the site, its sub-sites and its lists for GetWebSite, through the web field that
    ''' ExecuteQueryAgainUntilDone has just re-pointed to the current context.
    ''' </summary>
    Private Sub QueueWebSite()
        context.Load(web)
        context.Load(web.Webs)
        context.Load(web.Lists)
    End Sub
    ''' <summary>
    ''' Loads the item's attachments as files of the server (with their contents when blnDownloadFiles)
    ''' into dicFiles and dicStreams, keyed by server-relative address. False when the item could not
    ''' be read.
    ''' </summary>
    Private Function LoadAttachmentFiles(ByVal strList As String, ByVal itemID As Integer, ByVal blnDownloadFiles As Boolean _
    , ByVal dicFiles As Dictionary(Of String, Client.File), ByVal dicStreams As Dictionary(Of String, ClientResult(Of Stream))) As Boolean
        ' Set inside the first query's lambda and read by the second, after the first ExecuteQuery
        ' has filled it.
        Dim colAttachments As AttachmentCollection = Nothing
        ' A missing list or item, or a declined prompt, makes this False, and nothing more is
        ' requested.
        Dim blnRead As Boolean = ExecuteQueryAgainUntilDone("GetAttachmentsFromListItem", Sub()
                                                                                              colAttachments = GetListByIDOrTitle(strList).GetItemById(itemID).AttachmentFiles
                                                                                              context.Load(colAttachments)
                                                                                          End Sub)
        If Not blnRead Then
            Return False
        End If
        ' Sizes and contents are the files' own, asked for once the attachments' addresses are known.
        Return ExecuteQueryAgainUntilDone("GetAttachmentsFromListItem", Sub()
                                                                            ' Cleared on every attempt so that a retried pass
                                                                            ' does not add the same keys twice.
                                                                            dicFiles.Clear()
                                                                            dicStreams.Clear()
                                                                            For Each objAttachment As Client.Attachment In colAttachments
                                                                                ' web is the field that ExecuteQueryAgainUntilDone
                                                                                ' set just before running this lambda.
                                                                                dicFiles.Add(objAttachment.ServerRelativeUrl, web.GetFileByServerRelativeUrl(objAttachment.ServerRelativeUrl))
                                                                                context.Load(dicFiles(objAttachment.ServerRelativeUrl))
                                                                                If blnDownloadFiles Then
                                                                                    ' OpenBinaryStream only reserves the result; the
                                                                                    ' stream arrives with this same ExecuteQuery.
                                                                                    dicStreams.Add(objAttachment.ServerRelativeUrl, dicFiles(objAttachment.ServerRelativeUrl).OpenBinaryStream())
                                                                                End If
                                                                            Next
                                                                        End Sub)
    End Function
    ''' <summary>
    ''' Fills dicSubSites with the site itself (when blnAddParentSite) followed by its sub-sites, and
    ''' dicLists with its lists that pass the intListType filter of LoadListsToDictionary. webGUID
    ''' receives the site's id in "B" format. False when the site could not be read.
    ''' </summary>
    Public Function GetWebSite(ByRef dicSubSites As Dictionary(Of String, cField), ByRef dicLists As Dictionary(Of String, cField), ByVal blnAddParentSite As Boolean _
    , ByRef webGUID As String, Optional ByVal intListType As Integer = 0) As Boolean
10:     On Error GoTo ERROR_HANDLER
20:     If Not ExecuteQueryAgainUntilDone("GetWebSite", AddressOf QueueWebSite) Then
30:         Return False
        End If
40:     webGUID = web.Id.ToString("B")
50:     If blnAddParentSite Then
60:         Dim objFourField As New cField
70:         objFourField.sName = web.Title
80:         objFourField.sURL = fncClearEndSlash(Url)
90:         dicSubSites.Add(objFourField.sURL, objFourField)
100:    End If
110:    LoadSubSitesToDictionary(web.Webs, dicSubSites)
120:    LoadListsToDictionary(web.Lists, dicLists, intListType)
130:    Return True
' Returns False. This is reached, for example, when dicSubSites already holds the parent site's
' key, in which case the sub-sites and lists are not loaded.
ERROR_HANDLER:
140:    subGlobalErrorHandler(Err, Erl, "cCSOM.GetWebSite", "")

    End Function
    ''' <summary>
    ''' The item's attachments keyed by FileUrl (their full address), with their sizes. With
    ''' blnDownloadFiles each is also saved into strDownloadedAttachmentFolder, a new temporary folder
    ''' when that is empty, and FileLocalPath names the copy. Nothing when the item cannot be read.
    ''' </summary>
    Public Function GetAttachmentsFromListItem(ByVal strList As String, ByVal itemID As Integer, ByVal blnDownloadFiles As Boolean _
    , ByRef strDownloadedAttachmentFolder As String) As Dictionary(Of String, SharePointAttachment)
10:     On Error GoTo ERROR_HANDLER
20:     Dim dicFiles As New Dictionary(Of String, Client.File)
30:     Dim dicStreams As New Dictionary(Of String, ClientResult(Of Stream))
40:     If Not LoadAttachmentFiles(strList, itemID, blnDownloadFiles, dicFiles, dicStreams) Then
90:         Return Nothing
        End If
100:    If blnDownloadFiles And strDownloadedAttachmentFolder = "" Then
110:        strDownloadedAttachmentFolder = fncClearEndSlash(My.Computer.FileSystem.SpecialDirectories.Temp) & "\" & GenerateRandomString(7)
120:    End If
130:    Dim dicAttachments As New Dictionary(Of String, SharePointAttachment)
140:    For Each strServerRelativeUrl As String In dicFiles.Keys
150:        Dim objAttachment As New SharePointAttachment
160:        objAttachment.ServerRelativeUrl = strServerRelativeUrl
170:        objAttachment.FileUrl = fncClearEndSlash(GetRootSiteURL(Url)) & strServerRelativeUrl
180:        objAttachment.FileSize = dicFiles(strServerRelativeUrl).Length
190:        If blnDownloadFiles Then
200:            My.Computer.FileSystem.CreateDirectory(strDownloadedAttachmentFolder)
210:            objAttachment.FileLocalPath = fncClearEndSlash(strDownloadedAttachmentFolder) & "\" & fncGetFileName(strServerRelativeUrl)
220:            Using objLocalFile As New FileStream(objAttachment.FileLocalPath, FileMode.Create)
230:                dicStreams(strServerRelativeUrl).Value.CopyTo(objLocalFile)
240:            End Using
250:        End If
260:        dicAttachments.Add(objAttachment.FileUrl, objAttachment)
270:    Next
280:    Return dicAttachments
' Returns Nothing; files already written to the folder stay there.
ERROR_HANDLER:
290:    subGlobalErrorHandler(Err, Erl, "cCSOM.GetAttachmentsFromListItem", "")

    End Function
    ''' <summary>
    ''' Deletes the item's attachments of the files named in FieldName, in one query.
    ''' </summary>
    Public Sub DeleteAttachmentsFromListItem(ByVal ListID As String, ByVal itemID As Integer, ByVal dictAttachmentsToRemove As Dictionary(Of String, cNameValuePair))
        ' ListID goes through GetListByIDOrTitle, so it may also be a title or a server-relative
        ' address.
        DeleteAttachmentFiles(ListID, itemID, dictAttachmentsToRemove.Values.Select(Function(objAttachment) CStr(objAttachment.FieldName)).ToList())
    End Sub
    ''' <summary>
    ''' Deletes the item's attachments at the FileUrl addresses, in one query.
    ''' </summary>
    Public Sub DeleteAttachmentsFromListItem(ByVal ListID As String, ByVal itemID As Integer, ByVal dictAttachmentsToRemove As Dictionary(Of String, SharePointAttachment))
        ' Each FileUrl is reduced by fncGetFileName before GetByFileName receives it.
        DeleteAttachmentFiles(ListID, itemID, dictAttachmentsToRemove.Values.Select(Function(objAttachment) fncGetFileName(objAttachment.FileUrl)).ToList())
    End Sub
    ''' <summary>
    ''' The Boolean from ExecuteQueryAgainUntilDone is not passed on, so callers cannot tell a
    ''' completed delete from a missing list or a declined prompt.
    ''' </summary>
    Private Sub DeleteAttachmentFiles(ByVal strList As String, ByVal itemID As Integer, ByVal colFileNames As List(Of String))
        ExecuteQueryAgainUntilDone("DeleteAttachmentsFromListItem", Sub()
                                                                        ' Looked up again on each attempt so that the
                                                                        ' deletes are queued on the current context.
                                                                        Dim objItem As ListItem = GetListByIDOrTitle(strList).GetItemById(itemID)
                                                                        For Each strFileName As String In colFileNames
                                                                            ' All deletes go out in one ExecuteQuery, so a name
                                                                            ' that matches none of the item's attachments makes
                                                                            ' the whole attempt fail and go through
                                                                            ' ExecuteQueryAgainUntilDone's error handling.
                                                                            objItem.AttachmentFiles.GetByFileName(strFileName).DeleteObject()
                                                                        Next
                                                                    End Sub)
    End Sub
    ''' <summary>
    ''' The way back from a published body: with blnDownloadImages, each image attachment of the item
    ''' that strLocalBody shows by its address is downloaded, the address in the body becomes "cid:"
    ''' and the file name, the file joins dicAttachments with that CID, and dicImagesTempPaths maps
    ''' the address to the downloaded file. Returns the body.
    ''' </summary>
    Public Function DownloadImagesFromListItem(ByVal strList As String, ByVal itemID As Integer, ByVal strLocalBody As String _
    , ByRef dicAttachments As Dictionary(Of String, cNameValuePair), ByRef dicImagesTempPaths As Dictionary(Of String, String), ByVal blnDownloadImages As Boolean) As String
10:     On Error GoTo ERROR_HANDLER
20:     Dim strBody As String = strLocalBody
30:     If blnDownloadImages Then
40:         Dim dicFiles As Dictionary(Of String, SharePointAttachment) = GetAttachmentsFromListItem(strList, itemID, True, "")
50:         If Not dicFiles Is Nothing Then
60:             For Each objFile As SharePointAttachment In dicFiles.Values
70:                 If IsImageFile(objFile.FileLocalPath) And InStr(strBody, objFile.FileUrl, CompareMethod.Text) > 0 Then
80:                     Dim objImage As New cNameValuePair
90:                     objImage.FieldName = fncGetFileName(objFile.FileLocalPath)
100:                    objImage.FieldValue = objFile.FileLocalPath
110:                    objImage.CID = objImage.FieldName
120:                    objImage.Size = objFile.FileSize
130:                    strBody = Replace(strBody, objFile.FileUrl, "cid:" & objImage.CID, , , CompareMethod.Text)
140:                    dicImagesTempPaths(objFile.FileUrl) = objFile.FileLocalPath
150:                    dicAttachments(LCase(objImage.FieldName)) = objImage
160:                End If
170:            Next
180:        End If
190:    End If
200:    Return strBody
' Returns Nothing instead of the body, losing any replacements made so far, while
' dicImagesTempPaths and dicAttachments keep the entries already set.
ERROR_HANDLER:
210:    subGlobalErrorHandler(Err, Erl, "cCSOM.DownloadImagesFromListItem", "")

    End Function
End Class
