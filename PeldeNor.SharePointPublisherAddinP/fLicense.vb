Imports PeldeNor.SharePointPublisherHelperP
Imports PeldeNor.SharePointPublisherHelperP.mHTTPRequest
Imports PeldeNor.SharePointPublisherHelperP.mLanguages

''' <summary>
''' Form for entering a license: it shows either the trial panel or the registered-license panel,
''' and on activation it checks the entered email and key against two built-in pairs or an online
''' registration request, then writes the outcome into the shared license variables.
''' </summary>
Public Class fLicense

    ''' <summary>
    ''' When True, a successful save in cmdActivate_Click skips the InterProcessMessages call; this
    ''' form never sets it, so callers must.
    ''' </summary>
    Public blnStartUpMode As Boolean

    ''' <summary>
    ''' Fills every caption from the language constants, then shows exactly one panel according to
    ''' blnRegistered; strMessage is accepted but never read, and any error goes to the global
    ''' handler tagged ApplyLicense.
    ''' </summary>
    Public Sub subApplyLicense(Optional ByVal strMessage As String = "")
        On Error GoTo L0


        lblEmail.Text = LANG_REGISTERED_EMAIL
        lblKey.Text = LANG_REGISTREATION_KEY
        cmdActivate.Text = LANG_ACTIVATE
        cmdBuyNow.Text = LANG_PURCHASE_LICENSE
        lblNote.Text = LANG_LICENSE_NOTE
        lblRegisteredVersion.Text = LANG_LICENSE_INFORMATION
        lblRegisteredTo.Text = LANG_REGISTERED_EMAIL
        cmdExit.Text = LANG_EXIT

        ' Both panels sit at the same top-left position, so visibility alone decides which one
        ' shows; hiding both first keeps a previously shown panel from staying visible under the
        ' new one.
        frameLicenseRegistered.Visible = False
        frameLicenseTrial.Visible = False
        frameLicenseTrial.Top = 0
        frameLicenseTrial.Left = 0
        frameLicenseRegistered.Left = 0
        frameLicenseRegistered.Top = 0
        If blnRegistered = False Then
            Me.Text = LANG_REGISTER

            ' The description's [X] always becomes the fixed number 30, while the days label below
            ' takes intRemainingdays, so a trial with 12 days left still reads 30 in the
            ' description.
            lblLicenseDesc.Text = Replace(LANG_LICENSE_DESC, "[X]", 30)

            lblTrialDays.Text = Replace(LANG_DAYS_LEFT, "[X]", intRemainingdays)
            frameLicenseTrial.Visible = True
        Else
            Me.Text = LANG_LICENSE_INFORMATION
            txtLicenseKey.Text = strLicensedKey
            txtRegisteredUser.Text = strRegisteredEmail
            frameLicenseRegistered.Visible = True
        End If
        Me.TopMost = False
        Exit Sub
L0:
        Call subGlobalErrorHandler(Err, Erl(), "ApplyLicense", "")
    End Sub
    ''' <summary>
    ''' Called with True before the registration request and False after it, so the inputs cannot
    ''' change while the request runs.
    ''' </summary>
    Private Sub subIdleProgressBar(ByVal blnProcess As Boolean)
        pb.Visible = blnProcess

        txtCode.Enabled = Not blnProcess
        txtRegisteredEmail.Enabled = Not blnProcess
        cmdBuyNow.Enabled = Not blnProcess
    End Sub
    Private Sub cmdActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActivate.Click
        Dim blnMicrosoftRegistered As Boolean


        On Error GoTo L0


        ' Whitespace-only input counts as empty, because both fields are trimmed before the
        ' comparison.
        If Trim(txtCode.Text) = "" Or Trim(txtRegisteredEmail.Text) = "" Then
            lblWarning.Text = "Registered Email and license key are required fields!"
            Exit Sub
        End If
        ' Refuses a built-in temporary email only when both the stored registered email and the
        ' entered one are that same account; both comparisons ignore case.
        If (LCase(strRegisteredEmail) = "demo@peldenor.com" And LCase(Trim(txtRegisteredEmail.Text)) = "demo@peldenor.com") Or (LCase(strRegisteredEmail) = "extendedtrial@peldenor.com" And LCase(Trim(txtRegisteredEmail.Text)) = "extendedtrial@peldenor.com") Then
            lblWarning.Text = CONST_TEMPORARY_LICENSE_ALREADY_USED
            Exit Sub
        End If

        Call subIdleProgressBar(True)


        ' The result works as a status code: an empty string means rejected or failed, EXPIRED
        ' means the server refused and fncActivateLicense has already shown its message, and any
        ' other value is the accepted key.
        Dim strActivatedLicense As String = fncActivateLicense(Trim(txtRegisteredEmail.Text), Trim(txtCode.Text))
        If strActivatedLicense = "" Then
            Call subIdleProgressBar(False)
            lblWarning.Text = "Invalid license information!"
        ElseIf strActivatedLicense = "EXPIRED" Then
            ' Closes without saving anything and leaves the license globals untouched.
            Me.Close()
            Exit Sub
        Else
            Call subIdleProgressBar(False)
            blnEval = True
            strLicensedKey = strActivatedLicense
            strRegisteredEmail = Trim(txtRegisteredEmail.Text)
            ' A key ending in DX is tested after trimming, so DX followed by spaces still matches.
            ' Such a key leaves blnRegistered unchanged and clears blnEval, while any other
            ' accepted key sets both blnRegistered and blnEval to True.
            If Microsoft.VisualBasic.Right(Trim(strActivatedLicense), 2) = "DX" Then
                blnMicrosoftRegistered = True    'created to allow registration solely for MS viewer
                blnEval = False
                Me.TopMost = False
            Else
                blnRegistered = True
                blnEval = True
            End If

            ' The notification goes out only when the save succeeds and the form is not in startup
            ' mode: code 3 for a DX key and 4 otherwise, each followed by a pipe. The form closes
            ' whether or not the save succeeded.
            Dim blnIsSaved As Boolean = SaveLicenseToSettingsFile(blnMicrosoftRegistered)
            If blnIsSaved Then
                If blnStartUpMode = False Then
                    If blnMicrosoftRegistered = True Then
                        Call InterProcessMessages(3 & "|")
                    Else
                        Call InterProcessMessages(4 & "|")
                    End If
                End If
            End If

            Me.Close()
        End If
        Exit Sub
L0:
        Call subGlobalErrorHandler(Err, Erl(), "cmdActivate.Click", "")
    End Sub
    ''' <summary>
    ''' Returns True only for the two built-in email and key pairs. The email match ignores case,
    ''' but the key must match exactly and is not trimmed, so a trailing space sends the key to the
    ''' online check.
    ''' </summary>
    Function fncIsLocalLicenses(ByVal strEmail As String, ByVal strKey As String) As Boolean
        'GENERATED AND NOT LOCAL, BUT KEPT IT'S NAME DUE TO LEGACY REASON FOR ACTIONS
        On Error Resume Next


        fncIsLocalLicenses = False

        If LCase(strEmail) = "demo@peldenor.com" Then
            If strKey = "DSDH023MBSDX" Then
                fncIsLocalLicenses = True
            End If
        ElseIf LCase(strEmail) = "extendedtrial@peldenor.com" Then
            If strKey = "JHDG120KJVC1DX" Then
                fncIsLocalLicenses = True
            End If
        End If
        Err.Clear()
    End Function
    Function fncActivateLicense(ByVal strRegisteredEmail As String, ByVal strLicenseKey As String) As String
        On Error GoTo L1

        Dim strActivatedSerial As String

        strActivatedSerial = ""

        ' Built-in pairs return the trimmed key without any network request.
        If fncIsLocalLicenses(strRegisteredEmail, strLicenseKey) = True Then
            strActivatedSerial = Trim(strLicenseKey)
        Else
            Dim strLicenseStatistics As String
            ' The EL test uses the untrimmed key and the DX test uses the trimmed one, so EL
            ' followed by a space falls through to the DPSSU request.
            If Microsoft.VisualBasic.Right(strLicenseKey, 2) = "EL" Or Microsoft.VisualBasic.Right(Trim(strLicenseKey), 2) = "DX" Then
                strLicenseStatistics = "https://www.peldenor.com/dbscripts/RegisterProduct2.php?App=DPSEL&Email=" & strRegisteredEmail & "&Key=" & strLicenseKey & "&Computer=" & ComputerName() & "&User=" & ComputerUserName() & "&IP=" & IPAddress() & "&Build=" & fncAppVersion()
            Else
                strLicenseStatistics = "https://www.peldenor.com/dbscripts/RegisterProduct2.php?App=DPSSU&Email=" & strRegisteredEmail & "&Key=" & strLicenseKey & "&Computer=" & ComputerName() & "&User=" & ComputerUserName() & "&IP=" & IPAddress() & "&Build=" & fncAppVersion()
            End If
            ' Switching to Resume Next leaves a failed request's error in Err instead of jumping
            ' to L1. Error 5 shows the connection hint, and any other nonzero error returns an
            ' empty string with no message.
            On Error Resume Next
            Dim strRegistrationResult As String = ExecuteUrl(strLicenseStatistics, True, -1)
            If Err.Number = 5 Then
                lblFailedMessage.Text = "Possible Reason: Please check your internet connection!"
            ElseIf Err.Number = 0 Then
                ' The markers are tested in the order success, expired, then activation limit. A
                ' reply that contains none of them leaves the result empty, which the caller
                ' reports as invalid.
                If InStr(1, strRegistrationResult, "RegistrationSuccessful") > 0 Then
                    'check for success
                    strActivatedSerial = Trim(strLicenseKey)
                ElseIf InStr(1, strRegistrationResult, "Support-Contract-Expired-On:") > 0 Then
                    'check for license expiration
                    Dim strMessage As String = ""
                    strMessage = Trim(Replace(strRegistrationResult, "Support-Contract-Expired-On:", ""))
                    ' Only the text before the first slash of the remainder is shown, so a
                    ' remainder of A/B displays A.
                    Dim arrDate = Split(strMessage, "/")
                    If UBound(arrDate) >= 0 Then
                        strMessage = arrDate(0)
                    End If
                    Dim vbRetCode As MsgBoxResult = MsgBox("The Support Contract for this license had already expired on " & strMessage & "." & vbNewLine & vbNewLine & "NOTE: You can no longer register this license key with this version of the product." & vbNewLine & vbNewLine & _
                                                           "Do you like to renew the Support Contract to enable registration of your license again?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "PeldeNor SharePoint Publisher (Personal) Addin")
                    If vbRetCode = MsgBoxResult.Yes Then
                        subCheckSupportSubscription(strRegisteredEmail, strLicenseKey)
                    End If
                    ' EXPIRED is returned whether the user answers Yes or No, so the caller closes
                    ' the form either way.
                    strActivatedSerial = "EXPIRED"
                ElseIf InStr(1, strRegistrationResult, "Maximum-Activation-Exceeded:") > 0 Then
                    Dim lngActivatedLimit As Integer = 0
                    Dim lngMaxAvailableLimit As Integer = 0
                    Dim strCheckResult As String = ""
                    strCheckResult = Replace(strRegistrationResult, "Maximum-Activation-Exceeded:", "")
                    Dim arrNumLimit = Split(strCheckResult, "/")
                    ' Both counts are read only when the remainder has at least two
                    ' slash-separated parts. For example, 5/3 gives activated 5 and maximum 3.
                    ' With fewer parts both counts stay 0 in the message.
                    If UBound(arrNumLimit) > 0 Then
                        lngActivatedLimit = fNZ(arrNumLimit(0), vbInteger)
                        lngMaxAvailableLimit = fNZ(arrNumLimit(1), vbInteger)
                    End If
                    MsgBox("The number of activation of your license (" & lngActivatedLimit & ") has already exceeded the maximum allowed limit (" & lngMaxAvailableLimit & ")." & vbNewLine & vbNewLine & "NOTE: You can no longer register this license key with this version of the product." & vbNewLine & vbNewLine & _
                        "Please contact support@peldenor.com for more assistance.", MsgBoxStyle.Information, "PeldeNor SharePoint Publisher (Personal) Addin")
                    strActivatedSerial = "EXPIRED"
                End If
            End If
        End If

        Return strActivatedSerial
        Exit Function

L1:
        ' After the handler runs, the function ends without a Return, so the result is Nothing;
        ' the caller's comparison with an empty string treats that as invalid license information.
        Call subGlobalErrorHandler(Err, Erl(), "fncActivateLicense", "")
    End Function

    ''' <summary>
    ''' Running subApplyLicense on every load makes the visible panel match blnRegistered each time
    ''' the form opens.
    ''' </summary>
    Private Sub fLicense_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call subApplyLicense("")
    End Sub

    Private Sub cmdBuyNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuyNow.Click
        Call PurchaseUrl()
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Describes the current license and switches back to the trial panel so that another key can
    ''' be entered. IsExtendedTrial is consulted only when IsEnterpriseLicense is True.
    ''' </summary>
    Private Sub cmdChangeLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChangeLicense.Click
        On Error Resume Next


        Dim strCurrentLicense As String

        If IsEnterpriseLicense = False Then
            strCurrentLicense = "a Personal License"

        Else
            If IsExtendedTrial = True Then
                strCurrentLicense = "an Extended Trial License"
            Else
                strCurrentLicense = "an Enterprise License"
            End If
        End If
        lblTrialDays.Text = "You currently have " & strCurrentLicense
        ' The panels share one position, so one must be hidden before the other is shown,
        ' otherwise the registered panel would cover the entry fields.
        frameLicenseRegistered.Visible = False : 	frameLicenseTrial.Visible = True
        Err.Clear()
    End Sub
End Class
