' Reads one named field from a late-bound item object and hands it back through the ByRef
' strValue, returning True when the name is recognised. Field names are grouped into outer Case
' blocks, and each block sets bInitialised before an inner Select reads the matching property.
' Most names map straight to a same-named property. SenderEmailAddress, ToEmailAddress, Recipients
' and HTMLBody go through the helpers GetSMTPAddressFromEX, GetToEmailAddress, GetRecipientsEmails
' and GetCaseBodyOptimizedForSharePoint.
Imports System.Reflection

Partial Public Module mRedemption


#Region "Properties"

    '===========================================================================
    ' Outlook
    '===========================================================================

#End Region

#Region "Methods"
    ''' <summary>
    ''' A Nothing item exits at once, returning False and leaving strValue unchanged. An unknown
    ''' name sets strValue to "" and returns False. ItemID is used only for HTMLBody.
    ''' </summary>
    Public Function GetSafeFieldValue(objSafeItem As Object, strFieldName As String, ByRef strValue As Object, Optional ItemID As Integer = 0) As Boolean
10:     On Error GoTo ErrorHandler
        ' This replaces the GoTo ErrorHandler set just above, so a property the object lacks or
        ' that throws does not stop the function. strValue then keeps whatever it held before, and
        ' because bInitialised is already True the caller still gets True.
        On Error Resume Next
20:     Dim bInitialised As Boolean = False
30:     If objSafeItem Is Nothing Then
40:         Exit Function
50:     End If
60:     Select Case strFieldName
            ' Minimum Identifiable Barrier
            Case "ReceivedByName", "SenderEmailAddress", "SenderName", "To", "ToEmailAddress", _
                "SentOnBehalfOfName", "ReceivedOnBehalfOfName", _
                "ReplyRecipientNames", "BCC", "CC", _
                "Recipients"
                ' Identifiable Barrier
70:             bInitialised = True
80:             Select Case strFieldName
                    ' For SenderEmailAddress the Sender's SMTPAddress is read first. If it
                    ' contains "/cn=recipients/cn" in any letter case, the sender is resolved
                    ' again through GetSMTPAddressFromEX, and that contact's Email replaces the
                    ' value. A Nothing contact keeps the first value, and a Nothing Sender leaves
                    ' strValue untouched.
                    Case "ReceivedByName"
90:                     strValue = objSafeItem.ReceivedByName()
100:                Case "SenderEmailAddress"
110:                    If objSafeItem.Sender IsNot Nothing Then
120:                        On Error Resume Next
130:                        strValue = objSafeItem.Sender.SMTPAddress
140:                        Err.Clear()
150:                        If InStr(LCase(strValue), "/cn=recipients/cn") > 0 Then
160:                            Dim objC As cContact
170:                            objC = GetSMTPAddressFromEX(objSafeItem.Sender)
180:                            If objC IsNot Nothing Then
190:                                strValue = objC.Email
200:                            End If
210:                        End If
220:                    End If
230:                Case "SenderName"
240:                    strValue = objSafeItem.SenderName()
250:                Case "To"
260:                    strValue = objSafeItem.To
270:                Case "ToEmailAddress"
280:                    strValue = GetToEmailAddress(objSafeItem)
290:                Case "SentOnBehalfOfName"
300:                    strValue = objSafeItem.SentOnBehalfOfName()
310:                Case "ReceivedOnBehalfOfName"
320:                    strValue = objSafeItem.ReceivedOnBehalfOfName()
330:                Case "Recipients"
340:                    strValue = GetRecipientsEmails(objSafeItem)
350:                Case "ReplyRecipientNames"
360:                    strValue = objSafeItem.ReplyRecipientNames()
370:                Case "BCC"
380:                    strValue = objSafeItem.BCC
390:                Case "CC"
400:                    strValue = objSafeItem.CC
410:            End Select
                ' End of Identifiable Barrier

420:        Case "OptionalAttendees", "Organizer", "RequiredAttendees", _
                 "Resources", "NetMeetingOrganizerAlias"
                ' Identifiable Barrier
430:            bInitialised = True
440:            Select Case strFieldName
                    ' These names are read as plain properties, so they only yield values on
                    ' objects that expose them. On other objects the error is resumed and the call
                    ' still returns True.
                    Case "OptionalAttendees"
450:                    strValue = objSafeItem.OptionalAttendees
460:                Case "Organizer"
470:                    strValue = objSafeItem.Organizer
480:                Case "RequiredAttendees"
490:                    strValue = objSafeItem.RequiredAttendees
500:                Case "Resources"
510:                    strValue = objSafeItem.Resources
520:                Case "NetMeetingOrganizerAlias"
530:                    strValue = objSafeItem.NetMeetingOrganizerAlias
540:            End Select
                ' End of Identifiable Barrier
550:        Case "ContactNames", "Delegator", "Owner", _
                "StatusOnCompletionRecipients", "StatusUpdateRecipients"
                ' Identifiable Barrier
560:            bInitialised = True
570:            Select Case strFieldName
                    ' The same late-bound pattern applies here. Each name maps to the property of
                    ' the same name.
                    Case "ContactNames"
580:                    strValue = objSafeItem.ContactNames
590:                Case "Delegator"
600:                    strValue = objSafeItem.Delegator
610:                Case "Owner"
620:                    strValue = objSafeItem.Owner
630:                Case "StatusOnCompletionRecipients"
640:                    strValue = objSafeItem.StatusOnCompletionRecipients
650:                Case "StatusUpdateRecipients"
660:                    strValue = objSafeItem.StatusUpdateRecipients
670:            End Select
                ' End of Identifiable Barrier

680:        Case "Email1Address", "Email1AddressType", "Email1DisplayName", "Email1EntryID", _
                "Email2Address", "Email2AddressType", "Email2DisplayName", "Email2EntryID", _
                "Email3Address", "Email3AddressType", "Email3DisplayName", "Email3EntryID", _
                "IMAddress", "ReferredBy"
                ' Identifiable Barrier
690:            bInitialised = True
700:            Select Case strFieldName
                    ' Each of the three e-mail slots is read through its own four properties:
                    ' Address, AddressType, DisplayName and EntryID. IMAddress and ReferredBy are
                    ' read the same way.
                    Case "Email1Address"
710:                    strValue = objSafeItem.Email1Address
720:                Case "Email1AddressType"
730:                    strValue = objSafeItem.Email1AddressType
740:                Case "Email1DisplayName"
750:                    strValue = objSafeItem.Email1DisplayName
760:                Case "Email1EntryID"
770:                    strValue = objSafeItem.Email1EntryID
780:                Case "Email2Address"
790:                    strValue = objSafeItem.Email2Address
800:                Case "Email2AddressType"
810:                    strValue = objSafeItem.Email2AddressType
820:                Case "Email2DisplayName"
830:                    strValue = objSafeItem.Email2DisplayName
840:                Case "Email2EntryID"
850:                    strValue = objSafeItem.Email2EntryID
860:                Case "Email3Address"
870:                    strValue = objSafeItem.Email3Address
880:                Case "Email3AddressType"
890:                    strValue = objSafeItem.Email3AddressType
900:                Case "Email3DisplayName"
910:                    strValue = objSafeItem.Email3DisplayName
920:                Case "Email3EntryID"
930:                    strValue = objSafeItem.Email3EntryID
940:                Case "IMAddress"
950:                    strValue = objSafeItem.IMAddress
960:                Case "ReferredBy"
970:                    strValue = objSafeItem.ReferredBy
980:            End Select
                ' End of Identifiable Barrier

990:        Case "Body", "HTMLBody"
                ' Not Identifiable Barrier
1050:           bInitialised = True
1060:           Select Case strFieldName
                    ' Body is the raw property, while HTMLBody is never read directly. It is built
                    ' by GetCaseBodyOptimizedForSharePoint from the item and ItemID, so a default
                    ' ItemID of 0 is passed on as is.
                    Case "Body"
1070:                   strValue = objSafeItem.Body
1080:               Case "HTMLBody"
1090:                   strValue = GetCaseBodyOptimizedForSharePoint(objSafeItem, ItemID)
1100:           End Select
                ' End of Not Identifiable Barrier

1110:       Case Else
                ' Final Barrier
1120:           strValue = ""
1130:   End Select
        ' Clears any error that Resume Next swallowed, so the caller does not find a stale Err
        ' after a successful return.
        Err.Clear()
1140:   Return bInitialised
1150:   Exit Function
' Passes Err, the numbered label from Erl and the routine name to subGlobalErrorHandler. The Exit
' Function above keeps the normal path out of it, and with Resume Next active errors continue
' inline instead of jumping here.
ErrorHandler:
1160:   subGlobalErrorHandler(Err, Erl, "AMTLib.GetSafeFieldValue", "")
    End Function

#End Region
End Module
