' Collects standalone helpers for temp paths, file and folder names, URL and date strings, HTML
' image scanning, and starting or killing processes. Many functions jump on error to a handler
' that passes Err, the numbered line from Erl() and a location label to subGlobalErrorHandler,
' after which the function ends and returns its type's default value; others use On Error Resume
' Next and clear Err at the end. subExecute and subExecuteProcess2 both build an exe path from
' GetAppFolderPath, which relies on fncGetFolderPath. subExecute first stores the command in a
' parameters file under GetWindowsTempFolder and in a registry setting, then picks how to launch.
' GetTempFullFilePath combines fncGetTempPath with GenerateRandomString.
Imports System.IO
Imports System.Net
Imports Microsoft.SharePoint.Client.EventReceivers
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Net.Mail
Imports System.Globalization
Imports System.Runtime.CompilerServices
Public Module mFileHandling

    Public Function ComputerName() As String

        Return Dns.GetHostName()

    End Function

    ''' <summary>
    ''' Returns the first entry the resolver lists for this host, whichever address family it is; an
    ''' empty list or a lookup failure goes to the handler and yields Nothing.
    ''' </summary>
    Public Function IPAddress() As String

        On Error GoTo ErrorHandler
10:
        Dim strComputerName As String
20:
        Dim strIP As String

40:
        strComputerName = Dns.GetHostName()
50:
        strIP = Dns.GetHostByName(strComputerName).AddressList(0).ToString()

70:
        Return strIP
ErrorHandler:
150:
        Call subGlobalErrorHandler(Err, Erl(), "FileModule.IPAddress", "")
    End Function

    Public Function ComputerUserName() As String
        ComputerUserName = Environment.UserName
    End Function

    Public Function GetWindowsTempFolder() As String
1:
        Dim strWinTopFolderPath As String = ""

2:
        On Error GoTo ErrorHandler
3:
        ' The TPS subfolder is created on first use, so on success callers get an existing folder
        ' path that ends in a backslash.
        strWinTopFolderPath = fncClearEndSlash(My.Computer.FileSystem.SpecialDirectories.Temp) & "\TPS\"
4:
        If My.Computer.FileSystem.DirectoryExists(strWinTopFolderPath) = False Then
            My.Computer.FileSystem.CreateDirectory(strWinTopFolderPath)
        End If
5:
        GetWindowsTempFolder = strWinTopFolderPath
6:
        Exit Function

ErrorHandler:
7:
        Call subGlobalErrorHandler(Err, Erl(), "mGlobal.GetWindowsTempFolder", "")
    End Function

    Public Function GetTempFullFilePath() As String
10:
        On Error GoTo ErrorHandler
20:
        ' The seven-character random .txt name sits directly in the temp root, not in the TPS
        ' subfolder, and the file is only named here, never created.
        GetTempFullFilePath = fncClearEndSlash(fncGetTempPath()) & "\" & GenerateRandomString(7) & ".txt"
30:
        Exit Function
ErrorHandler:
40:
        Call subGlobalErrorHandler(Err, Erl(), "FileModule.GetTempFullFilePath", "")
    End Function

    Public Function getURLwithoutHTTP(strRawADFSurl As String) As String
10:
        On Error GoTo ErrorHandler
20:
        ' Empty input exits before any work and returns Nothing.
        If strRawADFSurl = "" Then Exit Function
30:
        Dim strResult As String = strRawADFSurl
80:
        strResult = Replace(strResult, "http:\\", "")
90:
        strResult = Replace(strResult, "https:\\", "")
801:
        strResult = Replace(strResult, "http://", "")
901:
        strResult = Replace(strResult, "https://", "")
220:
        getURLwithoutHTTP = fncClearEndSlash(strResult)
        Exit Function
ErrorHandler:
240:
        Call subGlobalErrorHandler(Err, Erl(), "getURLwithoutHTTP", "")
    End Function

    ''' <summary>
    ''' Tries three parses in turn: CType with current-culture rules, then ParseExact with the
    ''' culture's short date plus long time pattern, then the short date pattern alone. Empty input
    ''' returns the default Date with year 1, which IsValidDate rejects.
    ''' </summary>
    Public Function GetCuluturedDate(strDateString As String) As Date
10:
        On Error GoTo ErrorHandler
        Dim dtResult As Date

30:
        If strDateString = "" Then
            Exit Function
        End If
40:
        ' Resume Next lets a failed conversion fall through so Err.Number can choose the next
        ' strategy instead of jumping to the handler.
        On Error Resume Next
50:
        dtResult = CType(strDateString, Date)
60:
        If Err.Number <> 0 Then
70:
            Err.Clear()
80:
            On Error GoTo ErrorHandler
120:
            ' The patterns come from the current culture but are applied with invariant format
            ' info, so the / and : placeholders resolve to invariant separators and tt to AM or
            ' PM.
            Dim strDateFormat As String = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
130:
            If strDateFormat = "" Then strDateFormat = "M/d/yyyy"
140:
            Dim strTimeFormat As String = CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern
150:
            If strTimeFormat = "" Then strTimeFormat = "h:mm:ss tt"
160:
            Dim strDateTimeFormat As String = strDateFormat & " " & strTimeFormat
170:
            On Error Resume Next
180:
            dtResult = DateTime.ParseExact(strDateString, strDateTimeFormat, DateTimeFormatInfo.InvariantInfo)
190:
            If Err.Number <> 0 Then
200:
                Err.Clear()
                On Error Resume Next
220:
                ' The error from this last attempt is cleared without being checked, so if all
                ' three parses fail, dtResult keeps its default value.
                dtResult = DateTime.ParseExact(strDateString, strDateFormat, DateTimeFormatInfo.InvariantInfo)
                Err.Clear()
230:
            End If
240:
        End If
250:
        GetCuluturedDate = dtResult
260:
        Exit Function
ErrorHandler:
270:
        Call subGlobalErrorHandler(Err, Erl(), "FileHandling.GetCuluturedDate", "")
    End Function

    Public Function IsValidDate(dtDate As Date) As Boolean
10:
        On Error GoTo ErrorHandler
20:
        Dim bResult As Boolean = True

30:
        ' Only the year is tested: any date whose year is 0, 1, 1899 or 4501 counts as invalid,
        ' and every other date counts as valid.
        Select Case Year(dtDate)
            Case 1, 0, 1899, 4501
40:
                bResult = False
50:
        End Select
60:
        IsValidDate = bResult
70:
        Exit Function
ErrorHandler:
80:
        Call subGlobalErrorHandler(Err, Erl(), "FileHandling.IsValidDate", "")
    End Function

    Public Function Get250CharactersLimitValue(strRawValue As String) As String
10:
        On Error GoTo L1
        ' This Resume Next replaces the jump to L1 set just above, so errors in this function
        ' continue silently and never reach subGlobalErrorHandler.
        On Error Resume Next

20:
        Dim strValue As String = ""

30:
        ' Trimming happens before measuring, so surrounding spaces never count toward the
        ' 250-character limit.
        strValue = Trim(strRawValue)

40:
        If Len(strValue) > 250 Then
50:
            strValue = Left(strValue, 250)
60:
        End If

70:
        Get250CharactersLimitValue = strValue

80:
        Exit Function

L1:
90:
        Call subGlobalErrorHandler(Err, Erl(), "Get250CharactersLimitValue", "")
    End Function

    Public Function fncGetFolderPath(ByVal strFilePath As String) As String
10:
        Dim intIndex As Integer

        On Error Resume Next

30:
        ' Scans backward for the last backslash and keeps everything up to and including it, e.g.
        ' C:\app\x.dll gives C:\app\; only backslashes are sought, which is why GetAppFolderPath
        ' swaps slashes first.
        For intIndex = Len(strFilePath) To 0 Step -1
40:
            If Mid(strFilePath, intIndex, 1) = "\" Then
50:
                Exit For
60:
            End If
70:
        Next intIndex
80:
        Err.Clear()

90:
        fncGetFolderPath = Left(strFilePath, intIndex)

    End Function

    Public Function GetFileNameWithoutExtension(strFileName As String) As String

10:
        Dim strFileNameWithoutExtension As String

20:
        Dim lngDotIndex As Long
30:
        On Error Resume Next
50:
        strFileNameWithoutExtension = strFileName
60:
        ' The whole string is searched for the last dot, so report.v2.txt gives report.v2.
        lngDotIndex = InStrRev(strFileNameWithoutExtension, ".")
70:
        ' With no dot the length is -1 and Left$ raises an error; Resume Next skips the
        ' assignment, so the input comes back unchanged.
        strFileNameWithoutExtension = Left$(strFileNameWithoutExtension, lngDotIndex - 1)
80:
        Err.Clear()
90:
        GetFileNameWithoutExtension = strFileNameWithoutExtension

    End Function

    Public Function fncGetFileName(strLocation) As String
10:
        On Error Resume Next
20:
        Dim intIndex

30:
        ' Returns the text after the last backslash or forward slash, e.g. a/b\c.txt gives c.txt;
        ' a trailing separator gives an empty string, and with no separator nothing is assigned
        ' and the result is Nothing.
        For intIndex = Len(strLocation) To 1 Step -1
40:
            If Mid(strLocation, intIndex, 1) = "\" Or Mid(strLocation, intIndex, 1) = "/" Then
50:
                fncGetFileName = Mid(strLocation, intIndex + 1)
60:
                Exit For
70:
            End If
80:
        Next intIndex
90:
        Err.Clear()
    End Function

    Public Sub subExecuteMSI(strFullAppPath As String, strCommand As String)
10:
        On Error GoTo ErrorHandler
        ' A missing file is skipped silently; a start failure goes to the handler with the app
        ' path in its details.
        If My.Computer.FileSystem.FileExists(strFullAppPath) Then
20:
            Process.Start(strFullAppPath, strCommand)
        End If

30:
        Exit Sub
ErrorHandler:
40:
        Call subGlobalErrorHandler(Err, Erl(), "FileModule.subExecuteMSI", "App=" & strFullAppPath)
    End Sub
    Public Function IsImageFile(filename As String) As Boolean
        Dim extension As String = GetExtensionNameWithoutDotFromFileName(filename)
        ' Only the exact extension strings jpg, png and gif match, so a .jpeg file returns False.
        Select Case extension
            Case "jpg", "png", "gif"
                Return True
            Case Else
                Return False
        End Select

    End Function
    Public Function GetExtensionNameWithoutDotFromFileName(strFileName As String) As String
10:
        Dim strResult As String

20:
        Dim lngDotIndex As Long
30:
        On Error Resume Next
40:
        lngDotIndex = InStrRev(strFileName, ".")
50:
        ' Everything after the last dot is taken, e.g. a.tar.gz gives gz; with no dot InStrRev
        ' returns 0 and Right$ takes the whole string, so a name without an extension comes back
        ' as itself.
        strResult = Right$(strFileName, Len(strFileName) - lngDotIndex)
60:
        If strResult <> "" And lngDotIndex <> 0 Then strResult = strResult
70:
        Err.Clear()
80:
        GetExtensionNameWithoutDotFromFileName = strResult

    End Function

    Public Function fncGetOnlyUserNameFromLoginBox(strLocation) As String
10:
        On Error Resume Next

20:
        Dim strUserName As String = ""

30:
        Dim intIndex As Integer

40:
        For intIndex = Len(strLocation) To 1 Step -1
50:
            If Mid(strLocation, intIndex, 1) = "\" Or Mid(strLocation, intIndex, 1) = "/" Then
60:
                strUserName = Mid(strLocation, intIndex + 1)
70:
                Exit For
80:
            End If
90:
        Next intIndex
100:
        ' Input with no separator, or ending in one, leaves the tail empty, and the whole input is
        ' returned instead.
        If strUserName = "" Then
110:
            strUserName = strLocation
120:
        End If
130:
        fncGetOnlyUserNameFromLoginBox = strUserName
140:
        Err.Clear()
    End Function


    Public Function fncGetTempPath() As String
10:
        On Error GoTo ErrorHandler
        Dim strTempPath As String

20:
        strTempPath = My.Computer.FileSystem.SpecialDirectories.Temp
30:
        fncGetTempPath = strTempPath
        Exit Function
ErrorHandler:
40:
        Call subGlobalErrorHandler(Err, Erl(), "FileModule.TemporaryPath", "")
    End Function

    Public Function TrimServerDisplayName(strURL As String) As String
        Dim strResult As String
        ' Lowercasing first means scheme removal catches any mix of case; only forward-slash
        ' schemes are stripped here.
        strResult = LCase(strURL)
        strResult = Replace(strResult, "http://", "")
        strResult = Replace(strResult, "https://", "")

        TrimServerDisplayName = fncClearEndSlash(strResult)

    End Function

    Public Function StringCountOccurrences(strText As String, strFind As String,
                Optional lngCompare As CompareMethod =
                CompareMethod.Binary) As Long
10:
        On Error Resume Next
50:
        ' Empty text or an empty search string returns 0.
        If Len(strText) = 0 Then Exit Function
60:
        If Len(strFind) = 0 Then Exit Function
70:
        Dim intPos As Long = 1
80:
        Dim lngCount As Long

        Do
90:
            intPos = InStr(intPos, strText, strFind, lngCompare)
110:
            If intPos > 0 Then
120:
                lngCount = lngCount + 1
130:
                ' Resuming past the whole match counts only non-overlapping hits: for aa in aaaa
                ' the search finds positions 1 and 3, giving 2, then InStr at 5 returns 0 and ends
                ' the loop.
                intPos = intPos + Len(strFind)
140:
            End If
150:
        Loop While intPos <> 0
160:
        Return lngCount

    End Function

    Public Function GetAllImagesUrlsFromHTML(strBody As String) As String
10:
        Dim strImagesUrls As String = ""

30:
        Dim lngImgCount As Long
40:
        Dim lngImgInd As Long
50:
        Dim intPos As Integer
        Dim intSrcPos As Integer

60:
        Dim strImageSource As String
70:
        Dim intSrcTagPos As Integer
80:
        Dim intSrcTagEndPos As Integer

90:
        ' All parsing runs on a lowercased copy, so the tag and attribute searches ignore case and
        ' every returned URL is lowercase too.
        Dim strHTMLbody As String = LCase(strBody)

110:
        On Error GoTo ErrorHandler

120:
        ' The number of <img occurrences fixes how many times the loop runs; each pass searches
        ' forward from intPos for the next tag.
        lngImgCount = StringCountOccurrences(strHTMLbody, "<img")
130:
        intPos = 1
140:
        On Error Resume Next
150:
        If lngImgCount > 0 Then
160:
            For lngImgInd = 1 To lngImgCount
170:
                intPos = InStr(intPos, strHTMLbody, "<img")
180:
                ' The first double-quoted src after the tag position is used, and a single-quoted
                ' src is tried only when no double-quoted one follows.
                intSrcPos = InStr(intPos, strHTMLbody, "src=""")
190:
                Dim strQuoteSymb As String = """"
200:
                If intSrcPos = 0 Then
210:
                    intSrcPos = InStr(intPos, strHTMLbody, "src='")
220:
                    strQuoteSymb = "'"
230:
                End If
240:
                If intSrcPos > 0 Then
250:
                    ' intSrcTagPos is the opening quote of the src value and the value runs up to
                    ' the next matching quote, e.g. src="/a.png" yields /a.png.
                    intSrcTagPos = InStr(intSrcPos, strHTMLbody, strQuoteSymb)
260:
                    If intSrcTagPos > 0 Then
270:
                        intSrcTagEndPos = InStr(intSrcTagPos + 1, strHTMLbody, strQuoteSymb)
280:
                        If intSrcTagEndPos > 0 Then
290:
                            strImageSource = Mid(strHTMLbody, intSrcTagPos + 1, intSrcTagEndPos - intSrcTagPos - 1)
300:
                            ' Only sources containing /siteassets/lists/ are kept, joined by CrLf.
                            If InStr(LCase(strImageSource), "/siteassets/lists/") > 0 Then ' condition for images in list
310:
                                If strImagesUrls = "" Then
320:
                                    strImagesUrls = strImageSource
330:
                                Else
340:
                                    strImagesUrls = strImagesUrls & vbCrLf & strImageSource
350:
                                End If
360:
                            End If
370:
                        End If
380:
                    End If
390:
                End If
400:
                ' Moving one character past the current <img makes the next InStr find the
                ' following tag.
                intPos = intPos + 1
410:
            Next lngImgInd
420:
            ' The result is assigned only inside this branch, so HTML without any <img returns
            ' Nothing rather than an empty string.
            GetAllImagesUrlsFromHTML = strImagesUrls
430:
        End If
440:
        Exit Function
ErrorHandler:
450:
        Call subGlobalErrorHandler(Err, Erl(), "FileModule.GetAllImagesUrlsFromHTML", "")
    End Function

    Public Sub subExecute(strApp As String, strCommand As String)

10:
        On Error GoTo ErrorHandler
50:
        Dim strPath As String = ""

80:
        Dim strAppFolder As String = GetAppFolderPath()

150:
        ' The exe is looked up in this assembly's own folder, named after strApp.
        strPath = fncClearEndSlash(strAppFolder) & "\" & strApp & ".exe"
170:
        On Error GoTo ErrorHandler
180:
        Dim strParametersTextFile As String = ""
190:
        strParametersTextFile = fncClearEndSlash(GetWindowsTempFolder()) & "\" & "parameters.txt"
        ' Resume Next lets a failed delete, file write or registry call pass, so the check below
        ' decides which launch route runs.
        On Error Resume Next
200:
        If My.Computer.FileSystem.FileExists(strParametersTextFile) Then
            DeleteFileIOWithoutConfirmation(strParametersTextFile)
240:
        End If

260:
        My.Computer.FileSystem.WriteAllText(strParametersTextFile, strCommand, False)

270:
        WriteSettingToRegistry("", "ProcessParameters", strCommand)

        On Error GoTo ErrorHandler

280:
        Dim strSettingValue As String = ""
290:
        strSettingValue = Trim(ReadSettingFromRegistry("", "ProcessParameters", ""))

300:
        ' explorer.exe receives only the quoted exe path, so the command reaches the program only
        ' through the parameters file or the ProcessParameters setting.
        If My.Computer.FileSystem.FileExists(strParametersTextFile) = True Or strSettingValue <> "" Then

310:
            Process.Start("explorer.exe", """" & strPath & """")

320:
        Else
330:
            ' Only when the file is missing and the setting reads back empty are the arguments
            ' passed directly through subExecuteProcess2.
            subExecuteProcess2(strApp, strCommand)
340:
        End If
350:
        Exit Sub
ErrorHandler:
360:
        Call subGlobalErrorHandler(Err, Erl(), "FileModule.subExecute" & vbCrLf & "Path = " & strPath, "")
    End Sub


    ''' <summary>
    ''' Returns True as soon as Start is called and does not wait for the process; on error the
    ''' handler gets the path and whether that file exists, and the function returns False.
    ''' </summary>
    Public Function subExecuteProcess2(strApp As String, strCommand As String) As Boolean
10:
        On Error GoTo ErrorHandler
20:
        Dim strResult As Boolean = False
30:
        Dim strPath As String = ""

60:
        Dim strAppFolder As String = GetAppFolderPath()
130:
        strPath = fncClearEndSlash(strAppFolder) & "\" & strApp & ".exe"

150:
        Dim napp As New Process
160:
        napp.StartInfo.WorkingDirectory = Path.GetDirectoryName(strPath)
170:
        napp.StartInfo.FileName = strPath
180:
        napp.StartInfo.WindowStyle = ProcessWindowStyle.Normal
190:
        napp.StartInfo.Arguments = strCommand
200:
        ' With shell execute, the exe starts with WorkingDirectory set to its own folder.
        napp.StartInfo.UseShellExecute = True
220:
        napp.Start()
        ' Dispose releases only this Process object; the started program keeps running.
        napp.Dispose()

240:
        strResult = True

270:
        Return strResult
ErrorHandler:
290:
        Call subGlobalErrorHandler(Err, Erl(), "FileModule.subExecute2" & vbCrLf & "Path:" & strPath & vbCrLf & My.Computer.FileSystem.FileExists(strPath), "")
    End Function


    Public Function GetRootSiteURL(strRawSite As String) As String
10:
        On Error Resume Next
40:
        Dim strURL As String = strRawSite
50:
        Dim intPos As Integer = InStr(9, strURL, "/")
60:
        If intPos > 0 Then
70:
            strURL = Left(strURL, intPos)
80:
        End If
90:
        GetRootSiteURL = strURL
100:
        Err.Clear()
    End Function

    Public Sub ExecuteShell(strFileorURL As String)

10:
        On Error Resume Next

20:
        Process.Start(strFileorURL)
30:
        Err.Clear()
    End Sub

    Public Function GetAppFolderPath() As String
10:
        On Error GoTo ErrorHandler
20:
        Dim strDllFullPath As String = System.Reflection.Assembly.GetExecutingAssembly.CodeBase
30:
        strDllFullPath = Replace(strDllFullPath, If(Mid(strDllFullPath, 10, 1) = ":", "file:///", "file://"), "")
40:
        ' Slashes become backslashes because fncGetFolderPath looks only for backslashes.
        strDllFullPath = Replace(strDllFullPath, "/", "\")
50:
        strDllFullPath = fncGetFolderPath(strDllFullPath)
60:
        GetAppFolderPath = strDllFullPath
70:
        Exit Function

ErrorHandler:
80:
        Call subGlobalErrorHandler(Err, Erl(), "FileModule.GetAppFolderPath", "")

    End Function

    Public Sub KillAllProcesses(AppName As String)
10:
        On Error GoTo ErrorHandler
        Dim p() As Process

        ' get all processes by specified process name
20:
        ' AppName is matched as a process name without .exe, as GetProcessesByName expects.
        p = Process.GetProcessesByName(AppName)
30:
        ' Each match is killed and waited for in turn; the first failure jumps to the handler and
        ' leaves later matches running.
        For intCount As Integer = 0 To p.Count - 1
40:
            p(intCount).Kill()
50:
            p(intCount).WaitForExit()
60:
        Next

70:
        Exit Sub
ErrorHandler:
80:
        Call subGlobalErrorHandler(Err, Erl(), "KillAllProcesses", "")

    End Sub

    Public Function GenerateRandomString(ByRef iLength As Integer) As String
10:
        On Error GoTo ErrorHandler
        ' Create an instance of Random
20:
        ' Static keeps one Random across calls, so successive calls draw from one sequence instead
        ' of each creating a new generator.
        Static rng As New Random()

        ' Define the possible characters that can appear in the random string
30:
        Dim validChars() As Char = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLOMNOPQRSTUVWXYZ0123456789".ToCharArray()

        ' Initialize a new string to hold the generated random string
40:
        Dim randomString As String = ""

        ' Generate the random string
50:
        ' An iLength of zero or less skips the loop and returns an empty string.
        For i As Integer = 0 To iLength - 1
            ' Use the Random object to pick a random character from the validChars array
60:
            ' Next has an exclusive upper bound, so every index of validChars can be picked.
            randomString += validChars(rng.Next(0, validChars.Length))
70:
        Next
80:
        Return randomString
ErrorHandler:
100:
        Call subGlobalErrorHandler(Err, Erl(), "FileModule.GenerateRandomString", "")

    End Function

    Public Function ExtractDomainFromEmail(ByVal emailAddress As String) As String
10:
        On Error GoTo ErrorHandler
        ' Check if the input is null or an empty string
20:
        If String.IsNullOrEmpty(emailAddress) Then
30:
            Return Nothing ' Return Nothing if the input is invalid
        End If

        ' Split the address at the "@" character
50:
        Dim parts As String() = emailAddress.Split("@")

        ' Check if the "@" character is found
60:
        ' Exactly one @ is required, e.g. name@host gives host; addresses with no @ or with
        ' several return Nothing.
        If parts.Length = 2 Then
            ' Extract the domain part (after "@")
70:
            Return parts(1)
        Else
            ' Return Nothing if the email address doesn't contain "@"
90:
            Return Nothing
        End If
ErrorHandler:
120:
        Call subGlobalErrorHandler(Err, Erl(), "OutlookCode.ExtractDomainFromEmail", "")
    End Function

    Public Function GetValidServerURL(pUrl As String) As String
10:
        On Error GoTo ErrorHandler
        Dim strServerUrl As String = pUrl
20:
        If Right(strServerUrl, 1) <> "/" Then
30:
            strServerUrl = strServerUrl & "/"
40:
        End If
50:
        strServerUrl = LCase(strServerUrl)
60:
        strServerUrl = Replace(strServerUrl, "http:\\", "http://")
70:
        strServerUrl = Replace(strServerUrl, "https:\\", "https://")
80:
        strServerUrl = Replace(strServerUrl, "\", "/")
90:
        ' Empty input has become just / by this point, so it exits here and returns Nothing.
        If Len(strServerUrl) < 2 Then Exit Function

100:
        If Left(strServerUrl, 7) <> "http://" Then
110:
            If Left(strServerUrl, 8) <> "https://" Then
120:
                strServerUrl = Replace(strServerUrl, "http:", "")
130:
                strServerUrl = Replace(strServerUrl, "https:", "")
140:
                strServerUrl = "https://" & strServerUrl
150:
            End If
160:
        End If
        Return strServerUrl
ErrorHandler:
180:
        Call subGlobalErrorHandler(Err, Erl(), "OutlookCode.GetValidServerURL", "")
    End Function


    ' Deletes the file at the specified path
    ''' <summary>
    ''' Deletes the file at the specified path without confirmation.
    ''' </summary>
    ''' <param name="filePath">The path of the file to delete.</param>
    ''' <returns>True if the file was deleted, False if it couldn't be deleted.</returns>
    Public Function DeleteFileIOWithoutConfirmation(filePath As String) As Boolean
        Dim result As Boolean = False

        Try
            ' Check if the file exists
            If File.Exists(filePath) Then
                ' Delete the file
                File.Delete(filePath)
                ' A missing file also leaves result False, so callers cannot tell a missing file
                ' from a failed delete.
                result = True
            End If
        Catch ex As IO.IOException
            ' Handle I/O-related exceptions if needed
        Catch ex As Exception
            ' Handle other exceptions if needed
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Deletes the folder at the specified path without confirmation.
    ''' </summary>
    ''' <param name="folderPath">The path of the folder to delete.</param>
    ''' <returns>True if the folder was deleted, False if it couldn't be deleted.</returns>
    Public Function DeleteFolderRobust(folderPath As String) As Boolean
        Dim result As Boolean = False

        Try
            ' Check if the folder exists
            If Directory.Exists(folderPath) Then
                ' Delete the folder and its contents recursively
                Directory.Delete(folderPath, True)
                ' The True argument removes subfolders and files as well; a missing folder and any
                ' caught exception both return False.
                result = True
            End If
        Catch ex As IOException
            ' Handle IO-related exceptions if needed
        Catch ex As UnauthorizedAccessException
            ' Handle unauthorized access exceptions if needed
        Catch ex As Exception
            ' Handle other exceptions if needed
        End Try

        Return result
    End Function
End Module
