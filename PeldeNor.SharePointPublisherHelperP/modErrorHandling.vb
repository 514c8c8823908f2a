' Builds a diagnostic error report from the current error and shows it in a modal report form, and
' can draft an Outlook mail that carries report text. Callers pass their Err object and Erl to
' subGlobalErrorHandler. The handler combines those with the app version, the Outlook version and
' bitness, and the OS details. The form field is replaced with a new instance for each report and
' released once the dialog closes.
Imports Microsoft.SharePoint.Client
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Module modErrorHandling
   Public strErrorMessage As String
   ''' <summary>
   ''' This first instance is not used for a report, because subGlobalErrorHandler builds a fresh
   ''' form each time and sets the field to Nothing after disposing it.
   ''' </summary>
   Private fErrorReport As New frmErrorReport()

   ''' <summary>
   ''' Only the major part of the OS version is read, so "6.1.7601" gives 6 and the function
   ''' returns True.
   ''' </summary>
   Public Function IsWindowsOS6AndAbove() As Boolean
10:   On Error GoTo PROC_ERR

20:   Dim blnReturn As New Boolean
      blnReturn = False

30:   Dim intOS As Integer
40:   intOS = CInt(Split(My.Computer.Info.OSVersion, ".")(0))

50:   If intOS > 5 Then
60:      blnReturn = True
70:   End If

      ' If Split or CInt fails, control jumps to PROC_ERR before this assignment, so the function
      ' returns the Boolean default False after the handler runs.
      IsWindowsOS6AndAbove = blnReturn

80:   Exit Function

PROC_ERR:
90:   subGlobalErrorHandler(Err, Erl, "FileHandling.IsWindowsOS6AndAbove")

   End Function

   Public Function fileVersion() As String
      Dim strT1 As String
      strT1 = String.Format("Version {0}", My.Application.Info.Version.ToString)
      fileVersion = strT1
   End Function

   Public Function fileVersionLong() As Long
      Dim strT1 As String
      strT1 = String.Format("{0}", My.Application.Info.Version.ToString)  '**Build Version
      fileVersionLong = Replace(strT1, ".", "")
   End Function

   Public Function fncAppVersion() As String
      Dim strT1 As String
      strT1 = String.Format("{0}", My.Application.Info.Version.ToString)
      fncAppVersion = strT1
   End Function

   ''' <summary>
   ''' Turns IsOutlook64Bit into a label for the report line, giving "x64" when it is True and "x86"
   ''' otherwise.
   ''' </summary>
   Private Function GetOutlookBitness() As String
      GetOutlookBitness = ""
      Dim strT1 As String = ""
      If IsOutlook64Bit() = True Then
         strT1 = "x64"
      Else
         strT1 = "x86"
      End If
      GetOutlookBitness = strT1
   End Function

   ''' <summary>
   ''' Err is read here, before On Error Resume Next, because that statement clears Err and the
   ''' description, number, source and exception would be lost. intErrorLine is the caller's Erl,
   ''' so it is 0 unless the failing line has a line number.
   ''' </summary>
   Public Sub subGlobalErrorHandler(ByVal ErrObject As ErrObject, ByVal intErrorLine As Integer, _
    ByVal strSubRoutine As String, Optional AdditionalInfo As String = "")

10:   Dim strErrorString As String

20:   Dim strExceptionString As String = ""
30:   Dim strServerExceptionString As String = ""
40:   Dim strError As String = ""

50:   Dim ex As Exception = Nothing

60:   strExceptionString = "Exception Description: " & Err.Description & vbCrLf
70:   strExceptionString &= "Exception Number: " & Err.Number & vbCrLf
      Dim strSource As String = Err.Source

80:   ex = Err.GetException()

90:   On Error Resume Next

100:  If Not ex Is Nothing Then
120:     strServerExceptionString = "Message :" & ex.Message & vbCrLf
130:     strServerExceptionString &= "HRESULT :" & ex.HResult & vbCrLf
140:     strServerExceptionString &= "Source :" & ex.Source & vbCrLf
150:     strServerExceptionString &= "StackTrace :" & ex.StackTrace & vbCrLf
160:     strServerExceptionString &= "ToString :" & ex.ToString & vbCrLf

180:     Dim spoException As ServerException = TryCast(ex, ServerException)
190:     If Not spoException Is Nothing Then
210:        strError = "Server Error Code :" & spoException.ServerErrorCode & vbCrLf
220:        strError &= "Server To String :" & spoException.ToString & vbCrLf
         End If
240:     spoException = Nothing
250:  End If
260:  ex = Nothing

270:  strErrorString = "PeldeNor SharePoint Publisher Helper (Personal): " & fncAppVersion() & vbCrLf
280:  strErrorString &= "In Outlook version: " & CStr(intOutlookVersion) & " (" & GetOutlookBitness() & ")" & vbCrLf
290:  strErrorString &= "At Line: " & CStr(intErrorLine) & vbCrLf
300:  strErrorString &= "In Function: " & strSubRoutine & vbCrLf
310:  strErrorString &= "Source: " & strSource & vbCrLf
320:  strErrorString &= strExceptionString
330:  strErrorString &= strServerExceptionString
340:  strErrorString &= strError
350:  strErrorString &= "OS:" & My.Computer.Info.OSVersion & " (" & My.Computer.Info.OSPlatform & ")" & vbCrLf
360:  strErrorString &= "Outlook Version: " & CStr(intOutlookVersion) & vbCrLf
370:  strErrorString &= "Additional Info: " & AdditionalInfo & vbCrLf

380:  fErrorReport = New frmErrorReport()
390:  With fErrorReport
400:     .lblBuild.Text = "Build " & fncAppVersion()
410:     .lblTitle.Text = "PeldeNor SharePoint Publisher Helper (Personal)"
420:     .txtReport.Text = strErrorString
430:     .ShowDialog()
440:  End With
450:  On Error Resume Next

      ' Dispose is called here because a form shown with ShowDialog is hidden, not disposed, when
      ' the user closes it.
      fErrorReport.Dispose()
460:  fErrorReport = Nothing

      GoTo PROC_EXIT

' Clearing Err means neither the reported error nor anything suppressed by Resume Next while the
' report was built is still visible to the caller on return.
PROC_EXIT:
470:  Err.Clear()
480:  Exit Sub

PROC_ERR:
490:  Err.Clear()
500:  Resume PROC_EXIT
   End Sub


   ''' <summary>
   ''' Gets Outlook through subGetOutlook and opens a mail with a fixed recipient and a versioned
   ''' subject, with strToSend as the body. Save stores the mail as a draft, and Display leaves
   ''' sending to the user. If oua stays Nothing, the routine does nothing and gives no message.
   ''' </summary>
   Public Sub subOpenEmail(ByVal strToSend As String)
10:   Dim oItem As Object
20:   On Error Resume Next
30:   subGetOutlook(Outlook.OlDefaultFolders.olFolderInbox)
40:   If oua IsNot Nothing Then
50:      oItem = oua.CreateItem(Outlook.OlItemType.olMailItem)
60:      With oItem
70:         .To = "error@vendor.example"
80:         .Subject = "Exception: PeldeNor SharePoint Publisher Helper (Personal) " & fncAppVersion()
90:         .Body = strToSend
100:        On Error Resume Next
110:        .Save()
120:        .Display()
140:     End With
         oItem = Nothing
150:     If Err.Number <> 0 Then
160:        MsgBox("Failed to send error email using MS Outlook!", vbCritical, "PeldeNor SharePoint Publisher Helper (Personal)")
170:     End If
130:     Err.Clear()
180:  End If
190:  oItem = Nothing
   End Sub

End Module
