' Wraps the Outlook Redemption library for the rest of the program: it opens and closes a shared
' RDO session and a shared MAPIUtils object, resolves names and senders to SMTP addresses, formats
' dates for filters, and wraps Outlook items in Safe* objects to read their bodies.
' RedemptionLoaded, objRdoSession and objRedemption are module-level and created lazily.
' StartRdoSession or funcStartRedemption must run before GetSafeObject, which uses
' RedemptionLoaded without creating it. Many steps run under On Error Resume Next, so a failed
' read leaves an empty or earlier value rather than raising.
Partial Public Module mRedemption
    '--------------------------- REDEMPTION VARIABLES ----------------------------------------------------

    Public Function DisplayOutlookItemViaRDO(ByVal ouiItem As Object) As Boolean
10:     On Error GoTo ErrorHandler
20:     Dim rdoItem As Object = Nothing
30:     Dim strStoreID As String = ""
40:     Dim blnResult As Boolean = False
50:     If Not StartRdoSession() Then Exit Function
60:     On Error Resume Next
70:     strStoreID = ouiItem.Parent.StoreID
80:     On Error Resume Next
90:     If strStoreID <> "" Then
100:        rdoItem = objRdoSession.GetMessageFromID(ouiItem.EntryID, strStoreID)
110:    Else
120:        rdoItem = objRdoSession.GetMessageFromID(ouiItem.EntryID)
130:    End If
140:    Err.Clear()
150:    On Error GoTo ErrorHandler
160:    If rdoItem IsNot Nothing Then
180:        On Error Resume Next
190:        rdoItem.display()
200:        If Err.Number = 0 Then
210:            blnResult = True
220:        End If
230:        Err.Clear()
        Else
            ' Reached when neither GetMessageFromID call produced an item, for example when the
            ' item has no usable EntryID; the function then returns False.
            MsgBox("FAILED RDO", MsgBoxStyle.OkOnly)
240:    End If
250:    rdoItem = Nothing
260:    Return blnResult
270:    Exit Function
' Errors not covered by the Resume Next blocks land here, and the function falls through to End
' Function, so it returns False.
ErrorHandler:
280:    subGlobalErrorHandler(Err, Erl, "Redemption.DisplayOutlookItemViaRDO", "")
    End Function

    ''' <summary>
    ''' Creates one RDO session and reuses it until subShutdownRdoSession clears it. In add-in mode
    ''' it shares the MAPI session of the running Outlook namespace instead of logging on, so no
    ''' second logon or profile prompt happens. Returns True when a session already exists or was
    ''' just set up.
    ''' </summary>
    Public Function StartRdoSession() As Boolean
10:     On Error GoTo ErrorHandler
20:     Dim blnResult As Boolean = False
30:     If RedemptionLoaded Is Nothing Then RedemptionLoaded = New cAMTLibLoader
40:     If objRdoSession Is Nothing Then
60:         objRdoSession = RedemptionLoaded.new_RDOSession()
70:         If objRdoSession IsNot Nothing Then
90:             objRdoSession.AuthKey = REDEMPTIONKEY
140:            If blnAddinMode Then
150:                objRdoSession.MAPIOBJECT = ounCurrNameSpace.MAPIOBJECT
160:            Else
170:                objRdoSession.Logon()
180:            End If
190:            If Err.Number <> 0 Then
200:                blnResult = False
210:            Else
220:                blnResult = True
230:            End If
240:        End If
250:    Else
260:        blnResult = True
270:    End If
280:    Return blnResult
' Clearing objRdoSession here means a half-configured session is never reused; the next call
' builds a fresh one. One specific error code shows a dialog that can open a help page in the
' browser, and other errors go to the global handler. Every path through here returns False.
ErrorHandler:
290:    objRdoSession = Nothing
300:    If Err.Number = -2147220998 Then
310:        Dim msgResult As MsgBoxResult = MsgBox("It seems like you have installed the wrong setup (meant for 64 bit Outlook) on your system." & vbCrLf & "To fix this error, refer to KB article #224. Click OK to open this KB article in your web browser", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, "PeldeNor SharePoint Publisher Helper (Personal)")
320:        If msgResult = MsgBoxResult.Ok Then
330:            Dim strUrl As String = "https://www.peldenor.example/kb/wrong-os-or-os-version-for-application-3-2/"
340:            ExecuteShell(strUrl)
350:        End If
360:    ElseIf Err.Number <> 0 Then
370:        subGlobalErrorHandler(Err, Erl, "Helper.StartRdoSession", "")
380:    End If
    End Function

    ''' <summary>
    ''' Only drops the reference; the next StartRdoSession call creates and logs on a new session.
    ''' </summary>
    Public Sub subShutdownRdoSession()
        objRdoSession = Nothing
    End Sub

    ''' <summary>
    ''' Starts MAPIUtils if needed, turns the display name into a recipient, resolves it and reads
    ''' its SMTP address. If that address is empty or has no "@", a property read by numeric tag
    ''' from the address entry's Fields is used instead. Returns "" when MAPIUtils or the recipient
    ''' is unavailable.
    ''' </summary>
    Public Function GetSMTPAddressFromUserName(ByVal SenderName As String) As String
10:     Dim objRecipient As Object = Nothing
20:     Dim strAddress As String = ""
30:     Dim objAddressEntry As Object = Nothing
40:     On Error GoTo ErrorHandler
50:     funcStartRedemption()
60:     If objRedemption IsNot Nothing Then
70:         objRecipient = objRedemption.CreateRecipient(SenderName)
80:     End If
90:     If objRecipient IsNot Nothing Then
100:        objRecipient.Resolve()
120:        On Error Resume Next
130:        objAddressEntry = objRecipient.AddressEntry
140:        If objAddressEntry IsNot Nothing Then
150:            strAddress = objAddressEntry.SmtpAddress
160:            If strAddress = "" Or InStr(strAddress, "@") = 0 Then
170:                strAddress = objAddressEntry.Fields(972947486)
180:            End If
190:        End If
250:    End If
260:    Return strAddress
270:    Exit Function
' An error raised by Resolve or earlier ends here, so the caller gets Nothing rather than "".
ErrorHandler:
280:    subGlobalErrorHandler(Err, Erl, "GetSMTPAddressFromUserName", "")
    End Function

    ''' <summary>
    ''' Fills OutlookCurrentUserName and OutlookCurrentUserEmail once, from the RDO session's
    ''' current user, and does nothing while a name is already cached. objRdoSession must already
    ''' exist; if it is Nothing the read is skipped and both fields stay unchanged. If SMTPAddress
    ''' is empty, the plain Address is used as the email.
    ''' </summary>
    Public Sub GetOutlookCurrentUser()
10:     If OutlookCurrentUserName = "" Then
20:         Dim objCurrentUser As Object = Nothing
30:         On Error Resume Next
40:         objCurrentUser = objRdoSession.CurrentUser
50:         Err.Clear()
60:         On Error Resume Next
70:         If objCurrentUser IsNot Nothing Then
80:             OutlookCurrentUserName = fNZ(objCurrentUser.Name, VariantType.Char)
90:             OutlookCurrentUserEmail = fNZ(objCurrentUser.SMTPAddress, VariantType.Char)
100:            If OutlookCurrentUserEmail = "" Then
110:                OutlookCurrentUserEmail = fNZ(objCurrentUser.Address, VariantType.Char)
120:            End If
130:        End If
140:        Err.Clear()
150:        ReleaseCOMObject(objCurrentUser)
160:        objCurrentUser = Nothing
170:    End If
180:    Exit Sub
190:    subGlobalErrorHandler(Err, Erl, "GetCurrentUser", "")
    End Sub

    ''' <summary>
    ''' Builds a filter string as year-month-day plus a fixed time. For example, month 3 and day 7
    ''' give "03" and "07". The end time 23:59:59 keeps the whole last minute of the day inside the
    ''' range. Returns Nothing on error.
    ''' </summary>
    Public Function GetRedemptionFriendlyDate(ByVal dtDate As Date, ByVal blnStart As Boolean) As Object
10:     Dim strTime As String
20:     Dim strMonth As String
30:     Dim strDay As String
40:     On Error GoTo ErrorHandler
50:     If blnStart Then
60:         strTime = "00:00:00"
70:     Else
80:         strTime = "23:59:59"
90:     End If
100:    strMonth = CStr(Month(dtDate))
110:    If Len(strMonth) = 1 Then strMonth = "0" & strMonth
120:    strDay = CStr(DateAndTime.Day(dtDate))
130:    If Len(strDay) = 1 Then strDay = "0" & strDay
140:    Return Year(dtDate) & "-" & strMonth & "-" & strDay & " " & strTime
' Errors are logged with this method's name, and control then falls through to End Function.
ErrorHandler:
160:    subGlobalErrorHandler(Err, Erl, "GetRedemptionFriendlyDate", "")
    End Function

    ''' <summary>
    ''' Like GetRedemptionFriendlyDate, but it keeps the real hour and minute in 24-hour form and
    ''' sets the seconds to zero. For example, 9:05:48 PM on 7 March gives "-03-07 21:05:00" after
    ''' the year.
    ''' </summary>
    Public Function GetRedemptionFriendlyDateTime(ByVal dtDate As Date) As Object
10:     Dim strTime As String
20:     Dim strMonth As String
30:     Dim strDay As String
40:     Dim strHour As String
50:     Dim strMinute As String
60:     On Error GoTo ErrorHandler
70:     strHour = CStr(Hour(dtDate))
80:     If Len(strHour) = 1 Then strHour = "0" & strHour
90:     strMinute = CStr(Minute(dtDate))
100:    If Len(strMinute) = 1 Then strMinute = "0" & strMinute
110:    strTime = strHour & ":" & strMinute & ":00"
120:    strMonth = CStr(Month(dtDate))
130:    If Len(strMonth) = 1 Then strMonth = "0" & strMonth
140:    strDay = CStr(DateAndTime.Day(dtDate))
150:    If Len(strDay) = 1 Then strDay = "0" & strDay
160:    Return Year(dtDate) & "-" & strMonth & "-" & strDay & " " & strTime
' On error the global handler logs it and the function returns Nothing.
ErrorHandler:
180:    subGlobalErrorHandler(Err, Erl, "GetRedemptionFriendlyDateTime", "")
    End Function

    ''' <summary>
    ''' Counterpart of funcStartRedemption. After it runs, the next funcStartRedemption call builds
    ''' a new MAPIUtils object.
    ''' </summary>
    Public Sub subShutdownRedemption()
        ' Cleanup is called before the reference is dropped, so Redemption can release its MAPI
        ' resources.
        If objRedemption IsNot Nothing Then objRedemption.Cleanup()
        objRedemption = Nothing
    End Sub

    ''' <summary>
    ''' Creates the shared loader if it does not exist yet, then creates MAPIUtils once and sets its
    ''' auth key. Returns True when objRedemption is available. GetSMTPAddressFromUserName calls it
    ''' before every lookup, and repeat calls cost nothing.
    ''' </summary>
    Public Function funcStartRedemption() As Boolean
10:     On Error GoTo ErrorHandler
20:     Dim blnResult As Boolean = False
30:     If RedemptionLoaded Is Nothing Then
40:         RedemptionLoaded = New cAMTLibLoader
50:     End If
60:     If objRedemption Is Nothing Then
70:         objRedemption = RedemptionLoaded.MAPIUtils()
80:         If objRedemption IsNot Nothing Then
100:            objRedemption.AuthKey = REDEMPTIONKEY
160:            blnResult = True
170:        End If
180:    Else
190:        blnResult = True
200:    End If
210:    Return blnResult
' Shows the same dialog as StartRdoSession for the same error code and logs other errors. Either
' way the function returns False.
ErrorHandler:
230:    If Err.Number = -2147220998 Then
240:        Dim msgResult As MsgBoxResult = MsgBox("It seems like you have installed the wrong setup (meant for 64 bit Outlook) on your system." & vbCrLf & "To fix this error, refer to KB article #224. Click OK to open this KB article in your web browser", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, "PeldeNor SharePoint Publisher Helper (Personal)")
250:        If msgResult = MsgBoxResult.Ok Then
260:            Dim strUrl As String = "https://www.peldenor.example/kb/wrong-os-or-os-version-for-application-3-2/"
270:            ExecuteShell(strUrl)
280:        End If
290:    ElseIf Err.Number <> 0 Then
300:        subGlobalErrorHandler(Err, Erl, "Helper.StartRedemption", "")
310:    End If
    End Function

    ''' <summary>
    ''' Picks a Safe* wrapper by checking whether the upper-cased MessageClass contains a known
    ''' prefix, and the first match wins. For example, "IPM.Note.SMIME" gets a SafeMailItem and
    ''' "IPM.Schedule.Meeting.Request" a SafeMeetingItem. If MessageClass cannot be read, the string
    ''' stays Nothing, no InStr matches, and the result is Nothing. The wrapper is given the auth
    ''' key before the item is attached.
    ''' </summary>
    Public Function GetSafeObject(ByRef ouiOutlookItem As Object) As Object
10:     Dim objSafeItem As Object = Nothing
20:     Dim strMessageClass As String
30:     On Error GoTo ErrorHandler
40:     If ouiOutlookItem IsNot Nothing Then
50:         On Error Resume Next
60:         strMessageClass = UCase(ouiOutlookItem.MessageClass)
70:         Err.Clear()
80:         On Error GoTo ErrorHandler
90:         If InStr(strMessageClass, "IPM.NOTE") > 0 Then
100:            objSafeItem = RedemptionLoaded.SafeMailItem()
110:        ElseIf InStr(strMessageClass, "IPM.POST") > 0 Then
120:            objSafeItem = RedemptionLoaded.SafePostItem()
130:        ElseIf InStr(strMessageClass, "IPM.APPOINTMENT") > 0 Or InStr(strMessageClass, "IPM.OLE.CLASS.{00061055-0000-0000-C000-000000000046}") > 0 Then
140:            objSafeItem = RedemptionLoaded.SafeAppointmentItem()
150:        ElseIf InStr(strMessageClass, "IPM.MEETING") > 0 Then
160:            objSafeItem = RedemptionLoaded.SafeMeetingItem()
170:        ElseIf InStr(strMessageClass, "IPM.TASK") > 0 Then
180:            objSafeItem = RedemptionLoaded.SafeTaskItem()
190:        ElseIf InStr(strMessageClass, "IPM.SCHEDULE") > 0 Then
200:            objSafeItem = RedemptionLoaded.SafeMeetingItem()
210:        ElseIf InStr(strMessageClass, "IPM.ACTIVITY") > 0 Then
220:            objSafeItem = RedemptionLoaded.SafeJournalItem()
230:        ElseIf InStr(strMessageClass, "IPM.CONTACT") > 0 Then
240:            objSafeItem = RedemptionLoaded.SafeContactItem()
250:        Else
260:            objSafeItem = Nothing
270:        End If
280:        If objSafeItem IsNot Nothing Then
290:            objSafeItem.AuthKey = REDEMPTIONKEY
300:            objSafeItem.Item = ouiOutlookItem
320:        End If
330:    End If
340:    Return objSafeItem
350:    objSafeItem = Nothing
360:    Exit Function
' Errors here include a Nothing RedemptionLoaded when neither start function has run; the result
' is then Nothing.
ErrorHandler:
370:    subGlobalErrorHandler(Err, Erl, "Redemption.GetSafeObject", "")
    End Function

    ''' <summary>
    ''' Returns the HTML body, or the plain body when the HTML is empty. Returns "" for a Nothing
    ''' item and Nothing if an error reaches the handler.
    ''' </summary>
    Public Function GetSafeBody(ByVal objSafeItem As Object) As String
10:     On Error GoTo ErrorHandler
20:     Dim strBody As String = ""
30:     If objSafeItem IsNot Nothing Then
40:         strBody = objSafeItem.HTMLBody
50:         If strBody = "" Then
60:             strBody = objSafeItem.Body
70:         End If
80:     End If
90:     Return strBody
' Logs the error and returns Nothing.
ErrorHandler:
110:    subGlobalErrorHandler(Err, Erl, "getSafeBody", "")
    End Function

    ''' <summary>
    ''' With blnPlainBody False it reads the HTML body first and falls back to plain text; with True
    ''' it reads only the plain body. Resume Next covers the whole method, so a failed HTMLBody read
    ''' leaves "" and the Body fallback is still tried. Returns "" for items that GetSafeObject
    ''' cannot wrap.
    ''' </summary>
    Public Function GetSafeBodyFromOutlookItem(ByVal ouiOutlookItem As Object, Optional ByVal blnPlainBody As Boolean = False) As String
10:     On Error Resume Next
20:     Dim strBody As String = ""
30:     Dim objSafeItem As Object
40:     objSafeItem = GetSafeObject(ouiOutlookItem)
50:     If objSafeItem IsNot Nothing Then
60:         If Not blnPlainBody Then
70:             strBody = objSafeItem.HTMLBody
80:             If strBody = "" Then
90:                 strBody = objSafeItem.Body
100:            End If
110:        Else
120:            strBody = objSafeItem.Body
130:        End If
140:    End If
150:    objSafeItem = Nothing
160:    Return strBody
170:    Err.Clear()
180:    Exit Function
190:    subGlobalErrorHandler(Err, Erl, "GetSafeBodyFromOutlookItem", "")
    End Function

    ''' <summary>
    ''' Wraps the item and passes it to GetCaseBodyOptimizedForSharePoint together with TicketID,
    ''' which defaults to 0. Returns "" when the item cannot be wrapped or an error is skipped.
    ''' </summary>
    Public Function GetSafeBodyFromOutlookItemForSharePointUpdate(ByVal ouiOutlookItem As Object, Optional ByVal TicketID As Integer = 0) As String
10:     On Error Resume Next
20:     Dim strBody As String = ""
30:     Dim objSafeItem As Object
40:     objSafeItem = GetSafeObject(ouiOutlookItem)
50:     If objSafeItem IsNot Nothing Then
60:         strBody = GetCaseBodyOptimizedForSharePoint(objSafeItem, TicketID)
70:     End If
80:     objSafeItem = Nothing
90:     Return strBody
100:    Err.Clear()
110:    Exit Function
120:    subGlobalErrorHandler(Err, Erl, "GetSafeBodyFromOutlookItemForSharePointUpdate", "")
    End Function

    ''' <summary>
    ''' Tries the sender's AddressEntry SMTP address, then its plain Address, then, if the result
    ''' still has no "@", a property read by numeric tag from the sender's Fields. Resume Next stays
    ''' on from that point, so a failed read keeps the previous value. Returns "" for a Nothing
    ''' sender.
    ''' </summary>
    Public Function GetEmailAddressFromSafeSender(ByVal objSafeSender As Object) As String
10:     Dim strAddress As String = ""
20:     On Error GoTo ErrorHandler
30:     If objSafeSender IsNot Nothing Then
40:         On Error Resume Next
50:         strAddress = objSafeSender.AddressEntry.SMTPAddress
60:         Err.Clear()
70:         If strAddress = "" Then
80:             On Error Resume Next
90:             strAddress = objSafeSender.Address
100:            Err.Clear()
110:        End If
120:        If InStr(1, strAddress, "@") = 0 Then
130:            strAddress = objSafeSender.Fields(972947486)
140:        End If
150:    End If
160:    Return strAddress
170:    Exit Function
' Once the sender is non-null, Resume Next stays active to the end, so only errors raised before
' that point reach here; the result is then Nothing.
ErrorHandler:
180:    subGlobalErrorHandler(Err, Erl, "EmailManager.GetEmailAddressFromSafeSender", "")
    End Function
End Module
