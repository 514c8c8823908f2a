' Sends, displays or permanently deletes Outlook items by reopening them through a shared RDO
' session, and chooses the sender shown on outgoing mail. Each entry point first calls
' StartRdoSession and quits if it returns False, then reopens the message with
' objRdoSession.GetMessageFromID, using the EntryID plus the parent folder's StoreID when that can
' be read. The send and display paths then call subAssignCommonEmailAddressRDO, which uses
' getRDOAddressEntryOfThisUser to turn a name or address into an address entry. Risky COM reads
' run under On Error Resume Next, and other errors go to subGlobalErrorHandler with Erl, so
' callers get False or Nothing instead of an exception.
Partial Public Module mRedemption

    Public Const REDEMPTIONKEY As String = "REDEMPTION_KEY_PLACEHOLDER"
    Public OutlookCurrentUserName As String
    Public OutlookCurrentUserEmail As String
    ''' <summary>
    ''' Late-bound session that all functions share; each one reads it only after StartRdoSession
    ''' returns True, and its members are resolved at run time.
    ''' </summary>
    Public objRdoSession As Object = Nothing
    Public RedemptionLoaded As New cAMTLibLoader
    Public objRedemption As Object = Nothing
    Public Bit64App As Boolean = False

    ''' <summary>
    ''' Returns True only when the item is reopened through RDO and Send raises no error. If
    ''' Parent.StoreID cannot be read, strEntryIDStoreID stays empty and the lookup uses the EntryID
    ''' alone. Every early exit leaves the result at its default False.
    ''' </summary>
    Public Function SendOutgoingMailRDO2(ByRef ouiOutGoingEmail As Object, Optional strFromAddress As String = "") As Boolean

10:     On Error GoTo ErrHandler
20:     Dim objOutgoingMail As Object = Nothing
30:     Dim strEntryIDStoreID As String = ""
40:     Dim MailSentOK As Boolean = False

50:     If StartRdoSession() = False Then Exit Function

        'MUST GET HERE THE NEW ITEM AS NEEDED TO KNOW THE NEW ENTRYID !!!!
60:     On Error Resume Next
70:     strEntryIDStoreID = (ouiOutGoingEmail.Parent.StoreID)
80:     Err.Clear()
90:     On Error Resume Next
100:    If (strEntryIDStoreID <> "") Then
110:        objOutgoingMail = objRdoSession.GetMessageFromID(ouiOutGoingEmail.EntryID, strEntryIDStoreID)
120:    Else
130:        objOutgoingMail = objRdoSession.GetMessageFromID(ouiOutGoingEmail.EntryID)
140:    End If

150:    Err.Clear()
160:    On Error GoTo ErrHandler
170:    If Not (objOutgoingMail Is Nothing) Then

180:        Call subAssignCommonEmailAddressRDO(objOutgoingMail, strFromAddress)

190:        On Error Resume Next
200:        objOutgoingMail.Send()
210:        If (Err.Number <> 0) Then
                ' Probably user cancel sending mail, the error could be:
                ' "Mail processing error. Invalid recipient."
220:            Err.Clear()
                ' Releases the RDO message before the early exit, so the failed-send path frees it
                ' just as the success path does further down.
                ReleaseCOM(objOutgoingMail)
230:            Exit Function
240:        End If

250:        MailSentOK = True
260:    End If

270:    ReleaseCOM(objOutgoingMail)
280:    objOutgoingMail = Nothing
290:    SendOutgoingMailRDO2 = MailSentOK

300:    Exit Function
' Reached only for errors raised while ErrHandler is active, such as from StartRdoSession or
' ReleaseCOM. The result was never assigned on this path, so the caller gets False.
ErrHandler:
310:    subGlobalErrorHandler(Err, Erl, "Redemption.SendOutgoingMailRDO2", "")

    End Function

    'Delete item from Outlook AND NOT MOVE to the Deleted Folder
    Public Function DeleteItemFromOutlookPermanently(ByVal ouiOutlookItem As Object) As Boolean

10:     On Error GoTo ErrHandler
20:     Dim bolDeletionOk As Boolean = False
30:     Dim objOutlook As Object = Nothing

40:     If StartRdoSession() = False Then Exit Function

50:     Dim strStoreID As String = ""
60:     Dim strEntryID As String = ""

70:     On Error Resume Next
80:     strEntryID = ouiOutlookItem.EntryID
90:     strStoreID = (ouiOutlookItem.Parent.StoreID)

100:    Err.Clear()
110:    On Error Resume Next
120:    If (strEntryID <> "") Then
130:        If (strStoreID <> "") Then
140:            objOutlook = objRdoSession.GetMessageFromID(strEntryID, strStoreID)
150:        Else
160:            objOutlook = objRdoSession.GetMessageFromID(strEntryID)
170:        End If
180:    End If

190:    If Not (objOutlook Is Nothing) Then

200:        On Error Resume Next
210:        objOutlook.Delete()
220:        If (Err.Number = 0) Then
230:            bolDeletionOk = True
240:        End If
250:        Err.Clear()

260:    End If

        ' Runs whether or not the lookup found the message. On Error Resume Next is still active
        ' here, so an error from this call does not reach ErrHandler.
        ReleaseCOM(objOutlook)

270:    objOutlook = Nothing
280:    DeleteItemFromOutlookPermanently = bolDeletionOk

290:    Exit Function
' Only the StartRdoSession call runs with this handler active, because every later step stays
' under Resume Next. Any other failure just leaves the result False.
ErrHandler:
300:    subGlobalErrorHandler(Err, Erl, "Redemption.DeleteItemFromOutlookPermanently", "")

    End Function

    ''' <summary>
    ''' Same flow as SendOutgoingMailRDO2, but takes the raw EntryID and StoreID, and an empty
    ''' StoreID falls back to an EntryID-only lookup. Passing "" as the sender means
    ''' subAssignCommonEmailAddressRDO leaves the sender fields untouched.
    ''' </summary>
    Public Function SendOutgoingMailRDO(ByVal strMailEntryID As String, ByVal strMailStoreID As String) As Boolean

10:     On Error GoTo ErrHandler
20:     Dim objOutgoingMail As Object = Nothing
30:     Dim MailSentOK As Boolean = False

40:     If StartRdoSession() = False Then Exit Function

        'MUST GET HERE THE NEW ITEM AS NEEDED TO KNOW THE NEW ENTRYID !!!!
50:     On Error Resume Next
60:     If (strMailStoreID <> "") Then
70:         objOutgoingMail = objRdoSession.GetMessageFromID(strMailEntryID, strMailStoreID)
80:     Else
90:         objOutgoingMail = objRdoSession.GetMessageFromID(strMailEntryID)
100:    End If

110:    Err.Clear()
120:    On Error GoTo ErrHandler
130:    If Not (objOutgoingMail Is Nothing) Then

140:        Call subAssignCommonEmailAddressRDO(objOutgoingMail, "")
150:        On Error Resume Next
160:        objOutgoingMail.Send()
170:        If (Err.Number <> 0) Then
                ' Probably user cancel sending mail, the error could be:
                ' "Mail processing error. Invalid recipient."
180:            Err.Clear()
                ' Frees the message before returning False when Send fails.
                ReleaseCOM(objOutgoingMail)
190:            Exit Function
200:        End If

210:        MailSentOK = True
220:    End If

        ' Reached after a successful send, or when the lookup returned Nothing, in which case the
        ' result stays False.
        ReleaseCOM(objOutgoingMail)
230:    objOutgoingMail = Nothing
240:    SendOutgoingMailRDO = MailSentOK

250:    Exit Function
' The result is not assigned on this path, so an error caught here returns False.
ErrHandler:
260:    subGlobalErrorHandler(Err, Erl, "Redemption.SendOutgoingMailRDO", "")

    End Function

    ''' <summary>
    ''' Picks one of three sender properties. A resolved address entry goes into SentOnBehalfOf. If
    ''' it does not resolve, a value containing "@" goes into SentOnBehalfOfEmailAddress, and any
    ''' other value goes into SentOnBehalfOfName. An empty strFrom skips resolution and leaves the
    ''' mail unchanged. The String result is never assigned.
    ''' </summary>
    Public Function subAssignCommonEmailAddressRDO(ByRef ouiNewMail As Object, Optional ByVal strFrom As String = "") As String

10:     Dim vstrFrom As String = ""
40:     Dim objAddrEntry As Object = Nothing
50:     On Error GoTo ErrHandler

110:    vstrFrom = strFrom
130:    If (vstrFrom <> "") Then
140:        objAddrEntry = getRDOAddressEntryOfThisUser(vstrFrom)
150:    End If

160:    If Not (objAddrEntry Is Nothing) Then
170:        With ouiNewMail
180:            .SentOnBehalfOf = objAddrEntry
190:        End With
200:    ElseIf (vstrFrom <> "") Then
210:        With ouiNewMail
220:            If (InStr(vstrFrom, "@") > 0) Then
230:                .SentOnBehalfOfEmailAddress = vstrFrom
240:            Else
250:                .SentOnBehalfOfName = vstrFrom
260:            End If
270:        End With
280:    End If

290:    objAddrEntry = Nothing
300:    Exit Function
' Errors while setting the sender properties are logged here, and the caller goes on to send or
' display the mail anyway.
ErrHandler:
310:    subGlobalErrorHandler(Err, Erl, "Redemption.subAssignCommonEmailAddressRDO", "")

    End Function

    ''' <summary>
    ''' Resolves strUser in the session address book and returns the first entry whose Name or
    ''' SMTPAddress equals it, ignoring case. It returns Nothing when the session cannot start,
    ''' nothing resolves, or no entry matches exactly.
    ''' </summary>
    Public Function getRDOAddressEntryOfThisUser(ByVal strUser As String) As Object
10:     On Error GoTo ErrHandler
20:     Dim addr As Object = Nothing
30:     Dim addressEntries As Object = Nothing
40:     Dim result As Object = Nothing

50:     If (Not (StartRdoSession() = False)) Then

            ' Suppressed so that a name which does not resolve leaves addressEntries as Nothing
            ' instead of jumping to the handler.
            On Error Resume Next
60:         addressEntries = objRdoSession.AddressBook.ResolveNameEx(strUser)
            ' Clears any resolve error so it is not carried into the checks that follow.
            Err.Clear()

            ' Restores normal handling, so errors reading Name or SMTPAddress inside the loop are
            ' logged.
            On Error GoTo ErrHandler

70:         If Not (addressEntries Is Nothing) Then
80:             If (addressEntries.Count > 0) Then
90:                 For Each addr In addressEntries
100:                    If (LCase(addr.Name) = LCase(strUser)) Or (LCase(addr.SMTPAddress) = LCase(strUser)) Then
110:                        result = addr
120:                        Exit For
130:                    End If
140:                Next
150:            End If
160:        End If

170:    End If

180:    getRDOAddressEntryOfThisUser = result

190:    Exit Function
' The result is not assigned on this path, so the caller gets Nothing.
ErrHandler:
200:    subGlobalErrorHandler(Err, Erl, "Redemption.getRDOAddressEntryOfThisUser", "")

    End Function

    ' Get AddressEntry of the property "Sender" email address property getRDOAddressEntryFromSenderMail
    ' Could be in the CurrentUser's exchange contacts or GAL (Global Address List)
    Public Function GetRDOAddressEntryFromSenderMail(ByVal strUserOrEmail As String) As Object

20:     Dim addr As Object = Nothing
40:     Dim addressEntries As Object = Nothing
        ' Stays Nothing unless an entry matches exactly. A loose match returned by ResolveNameEx
        ' is rejected, while differing case is accepted because both sides go through LCase.
        Dim found As Object = Nothing
50:     On Error GoTo ErrHandler

60:     If (Not (StartRdoSession() = False)) Then

100:        On Error Resume Next
110:        addressEntries = objRdoSession.AddressBook.ResolveNameEx(strUserOrEmail)
120:        Err.Clear()

130:        If (addressEntries Is Nothing) Then
140:            On Error Resume Next
150:            addressEntries = objRdoSession.AddressBook.GAL.ResolveNameEx(strUserOrEmail)
160:        End If
170:        If (addressEntries Is Nothing) Then
180:            addressEntries = objRdoSession.AddressBook.PAB.ResolveNameEx(strUserOrEmail)
190:        End If
200:        Err.Clear()

210:        On Error GoTo ErrHandler
220:        If Not (addressEntries Is Nothing) Then

230:            If (addressEntries.Count > 0) Then

240:                For Each addr In addressEntries

250:                    If (LCase(addr.Name) = LCase(strUserOrEmail)) Or (LCase(addr.SMTPAddress) = LCase(strUserOrEmail)) Then

                            ' The first exact match wins, and later entries are not examined.
                            found = addr
320:                        Exit For

350:                    End If

360:                Next

390:            End If

420:        End If

430:    End If

        ' After Exit For, found holds the matching entry; it stays Nothing when none matches. Each
        ' lookup is tried only when the previous one returned Nothing, and errors from all three
        ' stay suppressed until the handler is restored.
        Return found

440:    Exit Function
' This path returns Nothing because found is not returned after the handler runs.
ErrHandler:
450:    subGlobalErrorHandler(Err, Erl, "GetAddressEntryFromSenderMail", "")

    End Function

    ''' <summary>
    ''' Same lookup and sender steps as SendOutgoingMailRDO2, but opens the message with display
    ''' instead of sending it. It returns True when display raises no error.
    ''' </summary>
    Public Function DisplayOutgoingMailRDO(ByRef ouiOutGoingEmail As Object, Optional strFromAddress As String = "") As Boolean

10:     On Error GoTo ErrHandler
20:     Dim objOutgoingMail As Object = Nothing
30:     Dim strEntryIDStoreID As String = ""
40:     Dim displayed As Boolean = False

50:     If StartRdoSession() = False Then Exit Function

        'MUST GET HERE THE NEW ITEM AS NEEDED TO KNOW THE NEW ENTRYID !!!!
60:     On Error Resume Next
70:     strEntryIDStoreID = (ouiOutGoingEmail.Parent.StoreID)

80:     On Error Resume Next
90:     If (strEntryIDStoreID <> "") Then
100:        objOutgoingMail = objRdoSession.GetMessageFromID(ouiOutGoingEmail.EntryID, strEntryIDStoreID)
110:    Else
120:        objOutgoingMail = objRdoSession.GetMessageFromID(ouiOutGoingEmail.EntryID)
130:    End If

140:    Err.Clear()
150:    On Error GoTo ErrHandler
160:    If Not (objOutgoingMail Is Nothing) Then

170:        Call subAssignCommonEmailAddressRDO(objOutgoingMail, strFromAddress)

180:        On Error Resume Next
190:        objOutgoingMail.display()

200:        If (Err.Number = 0) Then
210:            displayed = True
220:        End If
230:        Err.Clear()

240:    End If

250:    objOutgoingMail = Nothing

260:    DisplayOutgoingMailRDO = displayed

270:    Exit Function
' An error caught here leaves the result False, because displayed is assigned only on the normal
' path.
ErrHandler:
280:    subGlobalErrorHandler(Err, Erl, "Redemption.DisplayOutgoingMailRDO", "")

    End Function

End Module
