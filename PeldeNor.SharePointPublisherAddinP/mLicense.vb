Imports PeldeNor.SharePointPublisherHelperP

''' <summary>
''' Licence state of the add-in: a 30-day trial counted from the first start, or the licence that
''' fLicense activated and SaveLicenseToSettingsFile saved. A key ending in "DX" registers the
''' viewer only and leaves the add-in unusable, as fLicense treats it.
''' </summary>
Public Module mLicense

    Public Const TRIAL_DAYS As Integer = 30

    ''' <summary>
    ''' True while the add-in may be used: licensed, or inside the trial.
    ''' </summary>
    Public blnEval As Boolean
    Public blnRegistered As Boolean
    Public blnEnterpriseLicense As Boolean
    Public intRemainingdays As Integer
    Public strLicensedKey As String = ""
    Public strRegisteredEmail As String = ""

    ''' <summary>
    ''' Reads the saved licence and the trial's first day (recorded on the first start), sets the
    ''' licence state from them and writes the trial-end token. A first day that can't be read, or
    ''' lies in the future, leaves no trial days.
    ''' </summary>
    Public Sub subGetLicense()
10:     On Error GoTo ErrorHandler
20:     strLicensedKey = ReadSettingFromRegistry("", "strLicensedKey")
30:     strRegisteredEmail = ReadSettingFromRegistry("", "strRegisteredEmail")
40:     Dim strFirstDay As String = ReadSettingFromRegistry("", "dtTrialStart")
50:     If strFirstDay = "" Then
60:         strFirstDay = Format(Today, "yyyy-MM-dd")
70:         Call WriteSettingToRegistry("", "dtTrialStart", strFirstDay)
80:     End If
90:     intRemainingdays = 0
100:    On Error Resume Next
110:    intRemainingdays = TRIAL_DAYS - DateDiff(DateInterval.Day, CDate(strFirstDay), Today)
120:    On Error GoTo ErrorHandler
130:    If intRemainingdays < 0 Or intRemainingdays > TRIAL_DAYS Then intRemainingdays = 0
140:    blnRegistered = strLicensedKey <> "" And Not IsExtendedTrial()
150:    blnEval = blnRegistered Or (intRemainingdays > 0 And Not IsExtendedTrial())
160:    blnEnterpriseLicense = blnRegistered And IsEnterpriseLicense()
170:    Call subApplySessionToken()
180:    Exit Sub
ErrorHandler:
190:    Call subGlobalErrorHandler(Err, Erl, "mLicense.subGetLicense", "")
    End Sub

    ''' <summary>
    ''' Saves the licence fLicense has just activated, so that subGetLicense reads it back on the
    ''' next start. True when it is stored.
    ''' </summary>
    Public Function SaveLicenseToSettingsFile(ByVal blnMicrosoftRegistered As Boolean) As Boolean
10:     On Error GoTo ErrorHandler
20:     Call WriteSettingToRegistry("", "strLicensedKey", strLicensedKey)
30:     Call WriteSettingToRegistry("", "strRegisteredEmail", strRegisteredEmail)
40:     blnEnterpriseLicense = Not blnMicrosoftRegistered And IsEnterpriseLicense()
50:     Return ReadSettingFromRegistry("", "strLicensedKey") = strLicensedKey And ReadSettingFromRegistry("", "strRegisteredEmail") = strRegisteredEmail
ErrorHandler:
60:     Call subGlobalErrorHandler(Err, Erl, "mLicense.SaveLicenseToSettingsFile", "")
    End Function

    ''' <summary>
    ''' Keys for the enterprise edition end in "EL", or in "DX" (the temporary ones).
    ''' </summary>
    Public Function IsEnterpriseLicense() As Boolean
        Return Right(Trim(strLicensedKey), 2) = "EL" Or IsExtendedTrial()
    End Function

    ''' <summary>
    ''' The temporary keys, which fLicense accepts without the server, end in "DX" and register the
    ''' viewer only; its "Change license" calls such a key an Extended Trial.
    ''' </summary>
    Public Function IsExtendedTrial() As Boolean
        Return Right(Trim(strLicensedKey), 2) = "DX"
    End Function

    ''' <summary>
    ''' Records whether this session may go on (the trial-end token intSessionToken) and reads it
    ''' back into blnValidSession.
    ''' </summary>
    Public Sub subApplySessionToken()
        Call WriteSettingToRegistry("", "intSessionToken", CStr(CInt(blnEval)))
        Call ReadValidSession()
    End Sub

End Module
