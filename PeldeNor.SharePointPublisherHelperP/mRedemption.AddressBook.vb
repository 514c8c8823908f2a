' Reads sender addresses and picks address-book users through Outlook Redemption objects.
' GetEmailAddressFromMailItem wraps an Outlook item in a SafeMailItem and tries several sender
' properties until it has a value containing "@". GetUsersFromGAL_RDO shows the address-book
' picker on the shared objRdoSession, which StartRdoSession must open first, and turns each picked
' entry into contact objects through GetContactInfoFromGALUser. Both functions report errors
' through subGlobalErrorHandler with Erl, which depends on the numeric line labels, and release
' their COM references on every exit path.
Partial Public Module mRedemption

    ''' <summary>
    ''' Tries SmtpAddress, then Address, then the PR_SMTP_ADDRESS_A field. For example, if
    ''' SmtpAddress is empty and Address has no "@", the field value is returned. If
    ''' funcStartRedemption fails, objSender stays Nothing and the result is "".
    ''' </summary>
    Public Function GetEmailAddressFromMailItem(ouiEmail As Object) As String
10:     Dim objSender As Object = Nothing
20:     Dim objEmail As Object = Nothing
30:     Dim strAddress1 As String = ""

40:     On Error GoTo ErrorHandler
50:     If funcStartRedemption() Then
60:         objEmail = RedemptionLoaded.SafeMailItem
70:         objEmail.AuthKey = REDEMPTIONKEY
80:         objEmail.Item = ouiEmail
100:        objSender = objEmail.Sender
110:    End If
120:    If Not objSender Is Nothing Then
130:        On Error Resume Next
140:        strAddress1 = objSender.SmtpAddress
150:        Err.Clear()
160:        If strAddress1 = "" Then
170:            On Error Resume Next
180:            strAddress1 = objSender.Address
190:            Err.Clear()
200:        End If

210:        If InStr(1, strAddress1, "@") = 0 Then
220:            strAddress1 = objSender.Fields(PR_SMTP_ADDRESS_A)
230:        End If
240:    End If
250:    GetEmailAddressFromMailItem = strAddress1
        ' Runs after the result is stored, so releasing the sender cannot change the returned
        ' string.
        ReleaseCOMObject(objSender)
260:    objSender = Nothing
        ReleaseCOMObject(objEmail)
270:    objEmail = Nothing
280:    Exit Function

' An error raised before the result is assigned makes the function return Nothing rather than "".
ErrorHandler:
290:    subGlobalErrorHandler(Err, Erl(), "AMTLib.GetEmailAddressFromMailItem", "")
        ' The failure path repeats the release so that neither COM object is left referenced.
        ReleaseCOMObject(objSender)
        objSender = Nothing
        ReleaseCOMObject(objEmail)
        objEmail = Nothing


    End Function

    ''' <summary>
    ''' The return type is undeclared, so it is Object. A single pick returns one cContact, a
    ''' multiple pick returns a cContacts, and a cancelled or empty pick returns Nothing.
    ''' </summary>
    Public Function GetUsersFromGAL_RDO(Optional blnSingleContact As Boolean = True)
10:     Dim objPickOC As Object = Nothing
20:     Dim objPickNC As Object = Nothing
30:     Dim objAddrMembers As Object = Nothing
40:     Dim objAddr As Object = Nothing
50:     Dim intItem As Integer = 0
60:     Dim intItem2 As Integer = 0
70:     Dim objContactInfo As cContact = Nothing
80:     Dim objContacts As cContacts = Nothing

        ' The picker call has its errors cleared, so a failed dialog leaves objPickOC as Nothing
        ' and control falls through to ExitHandler.
        StartRdoSession()
90:     On Error Resume Next
100:    objPickOC = objRdoSession.AddressBook.ShowAddressBook(, "Pick Users", blnSingleContact, True, 1, "Add", "", "")
110:    Err.Clear()
120:    On Error GoTo ErrorHandler
130:    If Not objPickOC Is Nothing Then
140:        If objPickOC.Count > 0 Then
150:            If blnSingleContact Then
160:                On Error Resume Next
170:                objAddr = objPickOC.Item(1).AddressEntry
180:                Err.Clear()
190:                On Error GoTo ErrorHandler
200:                If Not objAddr Is Nothing Then
210:                    objContactInfo = GetContactInfoFromGALUser(objAddr)
220:                End If
                    ' Resume Next also covers the case where objAddr is Nothing, because the
                    ' cleanup call's error is then discarded.
                    On Error Resume Next
                    objAddr.cleanup()
                    Err.Clear()

                    ' Returning here skips ExitHandler, so the locals are not cleared there.
                    Return objContactInfo
240:            Else
250:                objContacts = New cContacts
260:                For intItem2 = 1 To objPickOC.Count
270:                    On Error Resume Next
280:                    objAddr = objPickOC.Item(intItem2).AddressEntry
290:                    Err.Clear()
300:                    On Error GoTo ErrorHandler
310:                    If Not objAddr Is Nothing Then
320:                        If objAddr.Type = "MAPIPDL" Then
330:                            objAddrMembers = objAddr.Members
340:                            If Not objAddrMembers Is Nothing Then
350:                                If objAddrMembers.Count > 0 Then
360:                                    For intItem = 1 To objAddrMembers.Count
370:                                        On Error Resume Next
380:                                        objPickNC = objAddrMembers.Item(intItem)
390:                                        Err.Clear()
400:                                        If Not objPickNC Is Nothing Then
410:                                            On Error Resume Next
420:                                            objContactInfo = GetContactInfoFromGALUser(objPickNC)
430:                                            Err.Clear()
440:                                            If Not objContactInfo Is Nothing Then
450:                                                If objContacts.dicList.ContainsKey(objContactInfo.FullName) = False Then
460:                                                    objContacts.dicList.Add(objContactInfo.FullName, objContactInfo)
470:                                                End If
480:                                            End If
490:                                        End If

500:                                    Next
510:                                End If
520:                            End If
530:                        ElseIf objAddr.Type = "EX" Or objAddr.Type = "SMTP" Then
540:                            On Error Resume Next
550:                            objContactInfo = GetContactInfoFromGALUser(objAddr)
560:                            Err.Clear()
570:                            If Not objContactInfo Is Nothing Then
580:                                If objContacts.dicList.ContainsKey(objContactInfo.FullName) = False Then
590:                                    objContacts.dicList.Add(objContactInfo.FullName, objContactInfo)
600:                                End If
610:                            End If
620:                        End If
                            ' Each picked entry is cleaned up once its type branch is done, before
                            ' the loop reads the next one.
                            On Error Resume Next
                            objAddr.cleanup()
                            Err.Clear()
630:                    End If
640:                Next

                    ' dicList is keyed by FullName, so a user picked directly and also found
                    ' through a list is added only once. For example, a three-member list plus a
                    ' direct pick of one of those members yields 3 entries. If every entry fails
                    ' conversion, an empty cContacts is returned.
                    Return objContacts
660:            End If

670:        End If
680:    End If

' This label is reached only when nothing usable was picked or after an error, so the function
' then returns Nothing.
ExitHandler:
690:    objPickOC = Nothing
700:    objPickNC = Nothing
710:    objAddrMembers = Nothing
720:    objAddr = Nothing
730:    Err.Clear()
740:    Exit Function
' Resume clears the error state and leaves through the same reference cleanup as a normal exit.
ErrorHandler:
750:    subGlobalErrorHandler(Err, Erl(), "PickContacts.GetUsersFromGAL_RDO", "")
760:    Resume ExitHandler
    End Function

End Module
