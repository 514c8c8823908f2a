Imports PeldeNor.SharePointPublisherHelperP
Imports PeldeNor.SharePointPublisherHelperP.mCommonCodes
Imports PeldeNor.SharePointPublisherHelperP.mFileHandling
Imports PeldeNor.SharePointPublisherHelperP.mHTTPRequest

''' <summary>
''' Help > Check Updates, the silent check at start-up and Help > Support Subscription. The
''' product site's address is the setting ProductSiteURL, so that another server can answer.
''' </summary>
Public Module mUpgrade

    Friend Function fncProductSite() As String
        Return fncClearEndSlash(ReadSettingFromRegistry("", "ProductSiteURL", "https://www.peldenor.com"))
    End Function

    ''' <summary>
    ''' VersionInfo.txt on the product site holds the latest version on its first line and the
    ''' address of its download on the second. A newer version than this one is offered for
    ''' download; a silent check says nothing else, not even that the site can't be reached.
    ''' </summary>
    Public Sub subCheckUpgrade(ByVal blnSilent As Boolean)
10:     On Error GoTo L0
        Dim strLines() As String
        Dim verLatest As Version = Nothing

20:     On Error Resume Next
30:     strLines = Split(Replace(ExecuteUrl(fncProductSite() & "/VersionInfo.txt", True, 30000), vbCr, ""), vbLf)
40:     verLatest = New Version(Trim(strLines(0)))
50:     Err.Clear()
60:     On Error GoTo L0

70:     If verLatest Is Nothing Then
80:         If blnSilent = False Then MsgBox("Unable to check for updates. Please check your internet connection!", MsgBoxStyle.Exclamation, ADDIN_TITLE)
90:     ElseIf verLatest > New Version(fncAppVersion()) Then
100:        If MsgBox("A new version " & verLatest.ToString & " is available (this is version " & fncAppVersion() & ")." & vbNewLine & vbNewLine & "Do you want to download it now?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, ADDIN_TITLE) = MsgBoxResult.Yes And UBound(strLines) > 0 Then
110:            Call ExecuteShell(Trim(strLines(1)))
120:        End If
130:    ElseIf blnSilent = False Then
140:        MsgBox("You have the latest version (" & fncAppVersion() & ").", MsgBoxStyle.Information, ADDIN_TITLE)
150:    End If

160:    Exit Sub
L0:
170:    Call subGlobalErrorHandler(Err, Erl(), "Upgrade.subCheckUpgrade", "")
    End Sub

    ''' <summary>
    ''' Opens the support subscription page for the licence given, by default the one registered.
    ''' </summary>
    Public Sub subCheckSupportSubscription(Optional ByVal strEmail As String = "", Optional ByVal strKey As String = "")
10:     On Error GoTo L0

20:     If strEmail = "" Then strEmail = strRegisteredEmail
30:     If strKey = "" Then strKey = strLicensedKey
40:     Call ExecuteShell(fncProductSite() & "/dbscripts/SupportSubscription.php?Email=" & strEmail & "&Key=" & strKey)

50:     Exit Sub
L0:
60:     Call subGlobalErrorHandler(Err, Erl(), "Upgrade.subCheckSupportSubscription", "")
    End Sub

End Module
