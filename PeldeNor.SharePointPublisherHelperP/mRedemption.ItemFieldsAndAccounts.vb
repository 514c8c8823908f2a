' Reads and writes named user fields on Outlook items, extracts sender or recipient names, sends
' messages, lets the user pick an Exchange mailbox entry, and lists mail stores in a ListView,
' mostly through the Redemption library. The field and send routines depend on the shared
' objRedemption object, which funcStartRedemption creates on demand when it is Nothing. When
' Redemption cannot be used for a field, the field routines fall back to the Outlook API helpers.
' Each routine that has an error handler reports through subGlobalErrorHandler, passing Erl so the
' numbered line that failed is logged.
Partial Public Module mRedemption

    ''' <summary>
    ''' Returns a named field's value from an item, using the Outlook API helper when blnOutlookAPI
    ''' is True and Redemption otherwise. On the Redemption path, dates are converted from GMT to
    ''' local time and DBNull values are normalised by type: vbString gives "", vbLong gives 0, and
    ''' vbDate stays DBNull.
    ''' </summary>
    Public Function GetFieldValueFromItem(ouiItem As Object,
                                          strFieldName As String,
                                          Optional intDataType As VariantType = vbString,
                                          Optional blnOutlookAPI As Boolean = False)

10:     On Error GoTo errHandler

20:     Dim varItemField

30:     If blnOutlookAPI = True Then

40:         varItemField = funcGetUserDefinedFieldValue_FromItem(ouiItem, strFieldName, intDataType, "")

50:     Else

70:         If objRedemption Is Nothing Then
80:             funcStartRedemption()
90:         End If

100:        If Not objRedemption Is Nothing Then

110:            On Error Resume Next
                ' The name lookup runs under Resume Next so that a failure can be caught below and
                ' sent to the Outlook API path instead of being logged.
                Dim lngFieldID As Long
120:            lngFieldID = objRedemption.GetIDsFromNames(ouiItem, "{00020329-0000-0000-C000-000000000046}", strFieldName)

130:            If Err.Number <> 0 Then
                    Err.Clear()
                    ' Error trapping is restored before the fallback runs, so a failure in the
                    ' Outlook API read is still logged.
                    On Error GoTo errHandler
                    GoTo NotRedemption
                End If

140:            On Error GoTo errHandler
150:            varItemField = objRedemption.HrGetOneProp(ouiItem, lngFieldID)

160:            If intDataType = vbDate Then
170:                varItemField = objRedemption.HrGMTToLocal(varItemField)
180:            End If

190:            If IsDBNull(varItemField) Then
200:                If intDataType = vbString Then
210:                    varItemField = ""
220:                ElseIf intDataType <> vbDate Then
230:                    varItemField = 0
240:                End If
250:            End If

260:        Else

' Reached in two cases: when Redemption could not be started, so objRedemption is still Nothing,
' or when the named-field lookup failed.
NotRedemption:

270:            varItemField = funcGetUserDefinedFieldValue_FromItem(ouiItem, strFieldName, intDataType, "")

280:        End If

290:    End If

        'early exit
300:    GetFieldValueFromItem = varItemField
310:    Exit Function

' Logs the error together with the field name and type; the function then ends without a return
' value assigned.
errHandler:
320:    subGlobalErrorHandler(Err, Erl, "AMTLib.GetFieldValueFromItem", "Field Name = " & strFieldName & vbNewLine & "Data Type = " & CStr(intDataType))

    End Function

    ''' <summary>
    ''' Writes a named field, mirroring GetFieldValueFromItem in reverse. Local dates are converted
    ''' to GMT and DBNull is normalised before HrSetOneProp stores the value, and blnSave decides
    ''' whether the item is saved. The Outlook API path always passes False for its last two flags,
    ''' so blnSave has no effect there.
    ''' </summary>
    Public Sub SetFieldValueToItem(ByRef ouiItem As Object,
                                    strFieldName As String,
                                    varValue As Object,
                                    Optional intDataType As VariantType = vbString,
                                    Optional blnOutlookAPI As Boolean = False,
                                    Optional blnSave As Boolean = False)

10:     On Error GoTo errHandler

30:     If blnOutlookAPI = True Then

40:         subSetUserDefinedFieldValue_FromItem(ouiItem, strFieldName, varValue, intDataType, False, False)

50:     Else

70:         If objRedemption Is Nothing Then
80:             funcStartRedemption()
90:         End If

100:        If Not objRedemption Is Nothing Then

110:            On Error Resume Next
                Dim lngFieldID As Long
120:            lngFieldID = objRedemption.GetIDsFromNames(ouiItem, "{00020329-0000-0000-C000-000000000046}", strFieldName)

130:            If Err.Number <> 0 Then
                    Err.Clear()
                    ' Unlike in the getter, error trapping is still Resume Next when this jump is
                    ' taken, so errors in the fallback write are skipped rather than logged.
                    GoTo NotRedemption
                End If

140:            On Error GoTo errHandler

160:            If intDataType = vbDate Then
170:                varValue = objRedemption.HrLocalToGMT(varValue)
180:            End If

190:            If IsDBNull(varValue) Then
200:                If intDataType = vbString Then
210:                    varValue = ""
220:                ElseIf intDataType <> vbDate Then
230:                    varValue = 0
240:                End If
250:            End If

150:            objRedemption.HrSetOneProp(ouiItem, lngFieldID, varValue, blnSave)

260:        Else

' The fallback for items that Redemption could not resolve, or for when objRedemption is
' unavailable.
NotRedemption:

270:            subSetUserDefinedFieldValue_FromItem(ouiItem, strFieldName, varValue, intDataType, False, False)

280:        End If

290:    End If

        'early exit
310:    Exit Sub

' Reports the error with the field name and data type as context.
errHandler:
320:    subGlobalErrorHandler(Err, Erl, "AMTLib.SetFieldValueToItem", "Field Name = " & strFieldName & vbNewLine & "Data Type = " & CStr(intDataType))

    End Sub

    ''' <summary>
    ''' Returns the sender's name or, when blnRecipient is True, all non-empty recipient names
    ''' joined by ";". Single quotes are stripped from the result, so names "x", "" and "y'z" give
    ''' "x;yz".
    ''' </summary>
    Public Function GetSenderNameFromMailItem(ByVal ouiMail As Object, Optional ByVal blnRecipient As Boolean = False) As String

10:     On Error GoTo errHandler

20:     Dim objMail As Object = Nothing
30:     Dim objEmailAddress As Object = Nothing
40:     Dim strFrom As String = ""

        'get it from sender
70:     objMail = GetSafeObject(ouiMail)

80:     On Error Resume Next
90:     If blnRecipient = False Then

100:        objEmailAddress = objMail.Sender
110:        strFrom = GetNameFromSafeSender(objEmailAddress)

120:    Else

130:        For Each objRecipient As Object In objMail.Recipients
140:            objEmailAddress = objRecipient
150:            Dim strFromInner As String = GetNameFromSafeSender(objEmailAddress)

160:            If strFromInner <> "" Then
170:                If strFrom <> "" Then
180:                    strFrom &= ";" & strFromInner
190:                Else
200:                    strFrom = strFromInner
210:                End If
220:            End If

230:        Next

240:    End If

250:    Err.Clear()

270:    objMail = Nothing
280:    objEmailAddress = Nothing

260:    Return Replace(strFrom, "'", "")

        'early exit
290:    Exit Function

' Resume Next stays in effect from the sender read onward, so this handler only catches a failure
' in GetSafeObject.
errHandler:
300:    subGlobalErrorHandler(Err, Erl, "EmailManager.GetSenderNameFromMailItem", "")

    End Function

    ''' <summary>
    ''' Uses the entry's Name when it is non-empty, even if it holds no "@". Otherwise it tries
    ''' SMTPAddress, then Address. If that value still has no "@", it reads the PR_SMTP_ADDRESS_A
    ''' field instead.
    ''' </summary>
    Private Function GetNameFromSafeSender(ByVal objSafeSender) As String
10:     Dim strFromAddress As String = ""

20:     On Error GoTo errHandler

30:     If objSafeSender IsNot Nothing Then

40:         strFromAddress = objSafeSender.Name
50:         If strFromAddress = "" Then

                'try cdo from
60:             On Error Resume Next
70:             strFromAddress = objSafeSender.SMTPAddress
80:             Err.Clear()

90:             If strFromAddress = "" Then
                    'try cdo from
100:                On Error Resume Next
110:                strFromAddress = objSafeSender.Address
120:                Err.Clear()
130:            End If

140:            If strFromAddress <> "" Then
150:                If InStr(1, strFromAddress, "@") = 0 Then
160:                    strFromAddress = objSafeSender.Fields(PR_SMTP_ADDRESS_A)
170:                End If
180:            End If

190:        End If

200:    End If

210:    Return strFromAddress

        'early exit
220:    Exit Function

' Only a failing read of Name reaches this handler, because every later read runs under Resume
' Next. The error is logged under the caller's label.
errHandler:
230:    subGlobalErrorHandler(Err, Erl, "EmailManager.GetSenderNameFromMailItem", "")

    End Function

    ''' <summary>
    ''' Saves the message, wraps it in a Redemption SafeMailItem authorised with REDEMPTIONKEY, and
    ''' sends it. DeliverNow then flushes the outbox, and ClickSendReceiveButtonInOutlook triggers a
    ''' send/receive. Because objOutlookMsg is ByRef, the caller's own reference is set to Nothing.
    ''' </summary>
    Public Function SendAutoEmail(ByRef objOutlookMsg) As Object

20:     On Error GoTo ErrHandler

30:     funcStartRedemption()

40:     objOutlookMsg.save()

50:     Dim objRedSafe As Object = RedemptionLoaded.SafeMailItem

60:     objRedSafe.Item = objOutlookMsg 'the actual Outlook.MailItem
70:     With objRedSafe
80:         .AuthKey = REDEMPTIONKEY
90:         .Send() 'Send the e-mail here.
100:    End With

        objRedSafe = Nothing 'Clear object reference

110:    objOutlookMsg = Nothing

120:    objRedemption.DeliverNow()

130:    ClickSendReceiveButtonInOutlook()

        'early exit
140:    Exit Function

' Any failing step skips the rest; for example, a failed Send means DeliverNow and the
' send/receive click never run.
ErrHandler:
150:    subGlobalErrorHandler(Err, Erl, "KB.SendAutoEmail", "")

    End Function

    ''' <summary>
    ''' Shows the address book and takes the first selected entry. A result is produced only for
    ''' "EX" entries: with blnSMTP False it returns the resolved full name, falling back to the
    ''' entry's Name, and otherwise the resolved email, falling back to SmtpAddress. All other cases
    ''' return "".
    ''' </summary>
    Public Function PickExchangeMailboxUser(ByVal strMessage As String,
                                             Optional ByVal blnSMTP As Boolean = False) As String

10:     Dim objList = Nothing
20:     Dim objUser = Nothing
30:     Dim strResult As String = ""

60:     On Error Resume Next
80:     objList = objRdoSession.AddressBook.ShowAddressBook(, LANG_SELECT_A_MAILBOX, True, True, 1, LANG_ADD, "", "")
90:     objUser = objList.Item(1).AddressEntry

100:    If Not objUser Is Nothing Then
            'don't really know if object originates from mapi or whether it is rdo but we can handle both...

110:        If objUser.Type = "EX" Then

120:            Dim objContact As cContact = GetSMTPAddressFromEX(objUser)

130:            If blnSMTP = False Then

140:                If objContact.FullName <> "" Then
150:                    strResult = objContact.FullName
160:                Else
170:                    strResult = objUser.Name
180:                End If

190:            Else

200:                If objContact.Email <> "" Then
210:                    strResult = objContact.Email
220:                Else
230:                    strResult = objUser.SmtpAddress
240:                End If

250:            End If

260:        End If

270:    End If

280:    objList = Nothing
        ' Cleanup runs under Resume Next because objUser is Nothing when nothing was picked, and
        ' the entry's object type may not expose Cleanup.
        On Error Resume Next
        objUser.Cleanup()
        Err.Clear()
290:    objUser = Nothing

        'early exit
310:    Return strResult

' This handler only clears the error and does not log it.
ErrHandler:
320:    Err.Clear()

    End Function

    ''' <summary>
    ''' Opens a new RDOSession that shares Outlook's MAPIOBJECT, so it sees the same profile. For
    ''' every store of each account whose AccountType is 3, it adds a row keyed by the Inbox path,
    ''' or the Sent Items path when blnSentFolder is True. The store's public folders store and
    ''' unnamed stores are skipped.
    ''' </summary>
    Public Sub LoadAllAccounts(ByRef lvList As ListView, blnSentFolder As Boolean)

10:     On Error GoTo ErrHandler

20:     Dim objListViewItem As ListViewItem = Nothing
30:     Dim strDefault As String = ""
40:     Dim objDefaultFolder = Nothing
50:     Dim objSession
60:     Dim objAccounts
70:     Dim objAccount = Nothing
80:     Dim objStore = Nothing
90:     Dim strStoreName As String = ""
100:    Dim strFolderPath As String = ""
110:    Dim strDisplayName As String = ""
120:    Dim strPublicFolderStoreName As String = ""

        'jira 614
130:    objSession = RedemptionLoaded.new_RDOSession()

140:    objSession.AuthKey = REDEMPTIONKEY
150:    objSession.MAPIOBJECT = oua.Session.MAPIOBJECT

160:    objAccounts = objSession.Accounts
170:    For Each objAccount In objAccounts

180:        If objAccount.AccountType = 3 Then

190:            If objAccount.PublicFoldersStore Is Nothing = False Then
200:                strPublicFolderStoreName = objAccount.PublicFoldersStore.Name
210:            Else
220:                strPublicFolderStoreName = ""
230:            End If

240:            For Each objStore In objAccount.AllStores

                    'guys, this sucks, for some reason if below error exists then a store with no name exists... thanks for the help!
250:                On Error Resume Next
                    ' The name is reset before the read so that a store whose Name throws stays ""
                    ' and is skipped, instead of reusing the previous store's name.
                    strStoreName = ""
260:                strStoreName = objStore.Name

270:                If strStoreName <> strPublicFolderStoreName And strStoreName <> "" Then

280:                    strDefault = ""

290:                    On Error Resume Next
300:                    If blnSentFolder = False Then
310:                        objDefaultFolder = objStore.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderInbox)
320:                    Else
330:                        objDefaultFolder = objStore.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderSentMail) 'sent items
340:                    End If

350:                    Err.Clear()

360:                    On Error GoTo ErrHandler

370:                    If objDefaultFolder Is Nothing = False Then

380:                        On Error Resume Next
                            ' Both values are cleared so that a failed read cannot carry over the
                            ' previous folder's path or name; a row is added only when both are
                            ' non-empty.
                            strFolderPath = ""
                            strDisplayName = ""
390:                        strFolderPath = Trim(objDefaultFolder.FolderPath)
400:                        strDisplayName = objDefaultFolder.Name
410:                        Err.Clear()

420:                        On Error GoTo ErrHandler

430:                        If strFolderPath <> "" And strDisplayName <> "" Then

440:                            objListViewItem = lvList.Items.Add(strFolderPath, objStore.Name, "store")

450:                            If objStore.Default = True Then
                                    ' Marks the profile's default store, so an Inbox named "Inbox"
                                    ' is shown as "Inbox (Default)".
                                    strDefault = " (Default)"
                                End If

460:                            objListViewItem.SubItems.Add(strDisplayName & strDefault)

470:                            ReleaseCOMObject(objListViewItem)
480:                            objListViewItem = Nothing

490:                        End If

500:                    End If

510:                    objDefaultFolder = Nothing

520:                End If

530:            Next

540:        End If

550:    Next

560:    ReleaseCOMObject(objAccounts)
570:    objAccounts = Nothing

580:    ReleaseCOMObject(objSession)
590:    objSession = Nothing

        'early exit
600:    Exit Sub

' Logs the error and ends the sub; rows added before the failure remain in the list.
ErrHandler:
610:    subGlobalErrorHandler(Err, Erl, "LoadAllAccounts", "")

    End Sub

End Module
