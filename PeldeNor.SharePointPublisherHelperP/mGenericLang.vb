''' <summary>
''' Chooses a numeric UI language index and loads translated phrases into a shared dictionary.
''' InitializeLanguagePhrases reads the saved language name and turns it into an index through
''' GetLangIndex, then passes that index to mLanguages.LoadLanguages. When the name is unknown,
''' GetLangIndex falls back to GetLocalLang, which uses the installed OS UI culture. subReadPhrases
''' fills objPhrases from the tab-separated LANG resource, taking the column given by intCol. Both
''' mapping functions share one numbering, 1 for English through 16 for Turkish.
''' </summary>
Public Module mGenericLang
    Private strPreviousLanguage As String
    Private strLanguage As String

    Public Const LOCALE_USER_DEFAULT As Integer = &H400
    Public Const LOCALE_SENGLANGUAGE As Integer = &H1001
    Public Const LOCALE_ILANGUAGE As Long = &H1 '  language id
    Public Const LOCALE_IDEFAULTLANGUAGE As Long = &H9   ' default language id
    Public Declare Ansi Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" _
   (ByVal Locale As Long, ByVal LCType As Long,
    ByVal lpLCData As String, ByVal cchData As Long) As Long

    Public Declare Ansi Function GetSystemDefaultLCID Lib "kernel32" () As Long

    ''' <summary>
    ''' Shared phrase table keyed by each line's first column; once a key is present, later lines
    ''' with the same key are ignored.
    ''' </summary>
    Public objPhrases As New Dictionary(Of String, cPhrase)

    ''' <summary>
    ''' Index set by InitializeLanguagePhrases in the GetLangIndex numbering, or 0 if GetLocalLang
    ''' fails.
    ''' </summary>
    Public intLangIndex As Integer

    Public Sub InitializeLanguagePhrases()

        'in case something does not exist...
        On Error Resume Next
        ' Under On Error Resume Next any failure moves on to the next step instead of stopping; an
        ' absent setting yields the empty default, which GetLangIndex resolves from the OS
        ' culture.
        Dim strAppliedLanguage As String = mCommonCodes.ReadSettingFromRegistry("", "AppliedLanguage", "")

        'and set var
        intLangIndex = GetLangIndex(strAppliedLanguage)

        'need to load
        mLanguages.LoadLanguages(intLangIndex)

        Err.Clear()

    End Sub

    ''' <summary>
    ''' Matching is case-insensitive through UCase, so "french" gives 6; an empty or unlisted name
    ''' goes to GetLocalLang, so with an installed culture of LCID 1031 the result is 7.
    ''' </summary>
    Public Function GetLangIndex(ByVal strLang As String) As Integer
        '----------
        'User defined is set to language of SharePoint Publisher Helper
        Dim intReturnValue As Integer = 0
        Select Case UCase(strLang)
            Case "ENGLISH"
                intReturnValue = 1
            Case "CHINESE"
                intReturnValue = 2
            Case "DANISH"
                intReturnValue = 3
            Case "DUTCH"
                intReturnValue = 4
            Case "FINNISH"
                intReturnValue = 5
            Case "FRENCH"
                intReturnValue = 6
            Case "GERMAN"
                intReturnValue = 7
            Case "GREEK"
                intReturnValue = 8
            Case "ITALIAN"
                intReturnValue = 9
            Case "JAPANESE"
                intReturnValue = 10
            Case "KOREAN"
                intReturnValue = 11
            Case "MALAY"
                intReturnValue = 12
            Case "PORTUGUESE"
                intReturnValue = 13
            Case "SPANISH"
                intReturnValue = 14
            Case "SWEDISH"
                intReturnValue = 15
            Case "TURKISH"
                intReturnValue = 16
            Case Else
                intReturnValue = GetLocalLang()
        End Select
        '-----------
        Return intReturnValue
    End Function

    ''' <summary>
    ''' Each CRLF-separated line holds tab-separated columns: column 0 is the key, intCol selects
    ''' the text, and a blank text falls back to column 1. A leading "?" (character 63) is dropped
    ''' before splitting. The loop stops before the last split element, so only lines followed by
    ''' CRLF are read. Any error, such as a line with fewer columns than intCol, goes to the handler
    ''' and abandons the remaining lines.
    ''' </summary>
    Public Sub subReadPhrases(ByVal intCol As Object)
10:     Dim strPhrases As String
20:     Dim aryAllLines As Object
30:     Dim intCounter As Integer
40:     Dim aryOnePhrase As Object
50:     Dim strPhrase As String
60:     Dim temp As cPhrase

70:     On Error GoTo gehErr


80:     strPhrases = mResources.ExtractResourceTextContent("LANG")


90:     If Asc(Left(strPhrases, 1)) = 63 Then
100:        strPhrases = Mid(strPhrases, 2)
110:    End If

120:    aryAllLines = Split(strPhrases, vbCrLf)

130:    For intCounter = 0 To UBound(aryAllLines) - 1

140:        aryOnePhrase = Split(aryAllLines(intCounter), vbTab)
150:        strPhrase = aryOnePhrase(intCol)
160:        temp = New cPhrase
170:        If strPhrase = "" Then
                ' try first column if blank (remove this and revert to English if it is not found)
180:            strPhrase = aryOnePhrase(1)
190:        End If
200:        With temp
210:            .LangConstant = aryOnePhrase(0)
220:            .LangPhrase = strPhrase
230:        End With
            ' First entry wins: a duplicate key keeps the phrase already stored.
            If Not objPhrases.ContainsKey(temp.LangConstant) Then
240:            objPhrases.Add(temp.LangConstant, temp)
250:        End If

260:    Next

270:    Err.Clear()
gehExit:
280:    Exit Sub
' Reports the failing label via Erl along with the current phrase, then leaves without retrying.
gehErr:
290:    subGlobalErrorHandler(Err, Erl(), "subReadPhrases", "strPhrase=" & strPhrase)
300:    Resume gehExit

    End Sub

    ''' <summary>
    ''' Maps the LCID of the installed OS UI culture, not the current user's culture, to the
    ''' GetLangIndex numbering; any LCID not listed gives 1.
    ''' </summary>
    Public Function GetLocalLang() As Integer

10:     On Error GoTo gehErr

20:     Dim iRslt As Integer = 0
30:     Dim lngLanguage As Object

        '-----------
40:     lngLanguage = System.Globalization.CultureInfo.InstalledUICulture.LCID

50:     Select Case lngLanguage
            Case 3076, 5124, 2052, 4100, 1028
60:             iRslt = 2 '"CHINESE"
70:         Case 1030
80:             iRslt = 3 '"DANISH"
90:         Case 1043, 2067
100:            iRslt = 4 '"DUTCH"
110:        Case 1035
120:            iRslt = 5 '"FINNISH"
130:        Case 1036, 2060, 3084, 5132, 4108
140:            iRslt = 6 '"FRENCH"
150:        Case 1031, 2055, 3079, 5127, 4103
160:            iRslt = 7 '"GERMAN"
170:        Case 1032
180:            iRslt = 8 '"GREEK"
190:        Case 1040, 2064
200:            iRslt = 9 '"ITALIAN"
210:        Case 1041
220:            iRslt = 10  '"JAPANESE"
230:        Case 1042
240:            iRslt = 11 '"KOREAN"
250:        Case 1086, 2110
260:            iRslt = 12 '"MALAY"
270:        Case 1046, 2070
280:            iRslt = 13 '"PORTUGUESE"
290:        Case 3082, 1034, 11274, 16394, 13322, 9226, 5130, 7178, 12298, 4106, 18442, 2058, 19466, 6154, 10250, 20490, 15370, 17418, 14346, 8202
300:            iRslt = 14 '"SPANISH"
310:        Case 1053, 2077
320:            iRslt = 15 '"SWEDISH"
330:        Case 1055
340:            iRslt = 16 '"TURKISH"
350:        Case Else
360:            iRslt = 1 '"ENGLISH" (default)
370:    End Select

380:    GetLocalLang = iRslt
        '-----------
390:    Exit Function
' After the handler runs, the function ends without assigning a result, so it returns 0.
gehErr:
400:    subGlobalErrorHandler(Err, Erl(), "GetLocalLang", "")

    End Function

End Module
