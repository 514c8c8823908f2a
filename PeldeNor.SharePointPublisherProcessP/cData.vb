' Collects the field values of one Outlook item, as chosen by the selected list's mappings, and
' sends them to SharePoint as a list item. FromItem fills dicList with one string per mapped
' Outlook field and copies attachments into dicAttachments. AddBodyFields can then overwrite the
' body and sender entries. ToSharePoint turns dicList into dicFieldsToUpdate, keyed by SharePoint
' column, merging several Outlook fields mapped to one column into one HTML value, and passes both
' dictionaries to PerformSharePointOperation. All state lives in the instance, so FromItem must
' run before AddBodyFields and ToSharePoint, and for mail items the HTML body may be sent a second
' time after the item is written.
Imports PeldeNor.SharePointPublisherHelperP
Imports PeldeNor.SharePointPublisherHelperP.mSharePoint
Imports PeldeNor.SharePointPublisherHelperP.mFileHandling
Imports PeldeNor.SharePointPublisherHelperP.mOutlookCode
Imports PeldeNor.SharePointPublisherHelperP.mCommonCodes
Imports PeldeNor.SharePointPublisherHelperP.mVariables
Imports PeldeNor.SharePointPublisherHelperP.mOutlookSupportedFields
Imports PeldeNor.SharePointPublisherHelperP.mRedemption
Imports PeldeNor.SharePointPublisherHelperP.modErrorHandling

''' <summary>
''' Holds the data gathered from one Outlook item; the dictionaries are filled once and are not
''' cleared by any method here, so an instance serves one item and one upload.
''' </summary>
Public Class cData
    ''' <summary>
    ''' Keyed by Outlook field name, holding the value read from the item as text; written by
    ''' FromItem and AddBodyFields and read back by GetOutlookFieldValue.
    ''' </summary>
    Public dicList As New Dictionary(Of String, String)
    ''' <summary>
    ''' Keyed by SharePoint column name, with one pair per column even when several Outlook fields
    ''' map to that column.
    ''' </summary>
    Public dicFieldsToUpdate As New Dictionary(Of String, cNameValuePair)
    ''' <summary>
    ''' Filled by CopyAttachmentsToTicket in FromItem, passed to PerformSharePointOperation, and
    ''' checked by ToSharePoint for embedded images.
    ''' </summary>
    Public dicAttachments As New Dictionary(Of String, cNameValuePair)
    ''' <summary>
    ''' The pair for the column that HTMLBody maps to, set only by ProcessBodyFieldsFirst when the
    ''' HTML body was not blank; while it stays Nothing, ToSharePoint skips the second body update.
    ''' </summary>
    Private BodyNamePairValue As cNameValuePair

    ''' <summary>
    ''' Body and HTMLBody are read through GetSafeBodyFromOutlookItem, plain text when the flag is
    ''' True and HTML when False, and stored with the indexer, which replaces whatever FromItem
    ''' stored under those keys. A field is touched only when the mappings contain it.
    ''' </summary>
    Public Sub AddBodyFields(ouiItem As Object)
        On Error GoTo AddBodyFields_Error

        Dim strBody As String = ""

        If objSelectedConfigureList.Mappings.dicList.ContainsKey("Body") = True Then
            strBody = GetSafeBodyFromOutlookItem(ouiItem, True)
            dicList("Body") = strBody
        End If

        If objSelectedConfigureList.Mappings.dicList.ContainsKey("HTMLBody") = True Then
            strBody = GetSafeBodyFromOutlookItem(ouiItem, False)
            dicList("HTMLBody") = strBody
        End If
        ' The sender address is read from the object GetSafeObject returns, with 0 as the id
        ' argument; an empty or unreadable address leaves any existing dicList entry as it was.
        If objSelectedConfigureList.Mappings.dicList.ContainsKey("SenderEmailAddress") = True Then
            Dim appointmentItem As Object
            appointmentItem = GetSafeObject(ouiItem)
            If (Not appointmentItem Is Nothing) Then
                Dim strSenderEmailAddress As Object
                strSenderEmailAddress = Nothing
                If GetSafeFieldValue(appointmentItem, "SenderEmailAddress", strSenderEmailAddress, 0) Then
                    If (strSenderEmailAddress <> "") Then
                        ' Removing and then adding has the same effect as the indexer: the new
                        ' address replaces the value FromItem stored for this field.
                        If dicList.ContainsKey("SenderEmailAddress") = True Then
                            dicList.Remove("SenderEmailAddress")
                        End If
                        dicList.Add("SenderEmailAddress", CStr(strSenderEmailAddress))
                    End If
                End If
            End If
            appointmentItem = Nothing
        End If

        Exit Sub
AddBodyFields_Error:

        ' Any error ends the method here, so fields after the failing step keep the values
        ' FromItem gave them.
        subGlobalErrorHandler(Err, Erl(), "CaseData.AddBodyFields", "")

    End Sub

    ''' <summary>
    ''' Joins the Name of each recipient in the 1-based collection with commas and no spaces;
    ''' recipients "Ann" and "Bob" give "Ann,Bob", and an empty collection gives "". The result is
    ''' assigned only after the loop, so a failure on any recipient sends control to the handler and
    ''' the function returns Nothing rather than a partial list.
    ''' </summary>
    Public Function GetRecipientsNames(objRecipients As Object) As String

        Dim strNames As String
        strNames = ""
        Dim r As Object

        On Error GoTo caseGetRecipientsNames_Error
        Dim intIndex As Integer
        If objRecipients.Count > 0 Then
            For intIndex = 1 To objRecipients.Count
                r = objRecipients.Item(intIndex)

                ' Only the first name goes in without a leading comma.
                If strNames = "" Then
                    strNames = r.Name
                Else
                    strNames = strNames & "," & r.Name
                End If
            Next
        End If

        GetRecipientsNames = strNames
        r = Nothing
        Exit Function

caseGetRecipientsNames_Error:
        subGlobalErrorHandler(Err, Erl(), "CaseData.GetRecipientsNames", "")

    End Function

    ''' <summary>
    ''' Same joining as GetRecipientsNames, but with the SMTPAddress of each recipient's
    ''' AddressEntry; an empty collection gives "".
    ''' </summary>
    Public Function GetRecipientsEmails(objRecipients As Object) As String

        Dim strEmails As String
        strEmails = ""
        Dim r As Object

        On Error GoTo caseGetRecipientsEmails_Error
        Dim intIndex As Integer
        If objRecipients.Count > 0 Then
            For intIndex = 1 To objRecipients.Count
                ' A failure reading AddressEntry or SMTPAddress for any one recipient jumps to the
                ' handler, and the function then returns Nothing.
                r = objRecipients.Item(intIndex).AddressEntry
                If strEmails = "" Then
                    strEmails = r.SMTPAddress
                Else
                    strEmails = strEmails & "," & r.SMTPAddress
                End If
            Next
        End If

        GetRecipientsEmails = strEmails
        r = Nothing
        Exit Function

caseGetRecipientsEmails_Error:
        subGlobalErrorHandler(Err, Erl(), "CaseData.GetRecipientsEmails", "")

    End Function

    ''' <summary>
    ''' Returns the SharePoint item id stored on the Outlook item under "SharePointItemID", read
    ''' through RDO and converted by fNZ to an Integer. It returns 0 when ouiItem is Nothing. As a
    ''' side effect it fills dicList with every mapped field and dicAttachments with the item's
    ''' attachments.
    ''' </summary>
    Public Function FromItem(ByRef ouiItem As Object) As Integer
        On Error GoTo FromItem_Error
        ' A Nothing item returns 0 and leaves both dictionaries empty.
        If ouiItem Is Nothing Then
            Exit Function
        End If

        Dim cm As cMapping
        Dim ovMapped As Object

        Dim intCaseID As Integer = 0
        ' The id is read before the loop because GetSafeFieldValue receives it for every mapped
        ' field.
        intCaseID = fNZ(GetFieldValueFromItemRDO(ouiItem, "SharePointItemID", vbString, False), vbInteger)

        ' With no mappings, no field is read and no attachment is copied, but the id is still
        ' returned.
        If objSelectedConfigureList.Mappings.dicList.Count > 0 Then

            For Each cm In objSelectedConfigureList.Mappings.dicList.Values
                ovMapped = ""
                If Not cm Is Nothing Then

                    ' Three sources are tried in order: GetSafeFieldValue, then the object model,
                    ' then RDO as a string. A value GetSafeFieldValue reports as found is kept
                    ' even when blank.
                    If Not GetSafeFieldValue(ouiItem, cm.OutlookField, ovMapped, intCaseID) Then
                        ovMapped = GetOutlookValueFromObjectModel(ouiItem, cm.OutlookField)

                        ' A name GetOutlookValueFromObjectModel does not list, or a property the
                        ' item type lacks, comes back as Nothing; Trim of Nothing is "", so RDO is
                        ' tried for it.
                        If IsDBNull(ovMapped) OrElse Trim(ovMapped) = "" Then
                            ovMapped = GetFieldValueFromItemRDO(ouiItem, cm.OutlookField, vbString, False)
                        End If
                    End If

                    ' DBNull is stored as "", so every mapped field gets an entry. Add raises on a
                    ' key that is already present, so dicList must still be empty here. That is
                    ' why AddBodyFields, which writes Body, HTMLBody and SenderEmailAddress, must
                    ' run after this method.
                    If Not IsDBNull(ovMapped) Then
                        dicList.Add(cm.OutlookField, CStr(ovMapped))
                    Else
                        dicList.Add(cm.OutlookField, "")
                    End If

                End If
            Next

            ' Attachments are copied only when at least one mapping exists.
            CopyAttachmentsToTicket(ouiItem, dicAttachments, True)

            cm = Nothing

        End If

        FromItem = intCaseID

        Exit Function
FromItem_Error:
        subGlobalErrorHandler(Err, Erl(), "CaseData.FromItem", "")
    End Function


    ''' <summary>
    ''' Reads one property of an Outlook item by name through late binding. Dates, booleans, numbers
    ''' and enum text come from the outer cases unchanged. Text properties come from the inner
    ''' Select and are passed through Get250CharactersLimitValue.
    ''' </summary>
    Public Function GetOutlookValueFromObjectModel(objOutlookItem As Object, strField As String) As Object
        Dim varValue As Object = Nothing

        On Error GoTo GetOutlookValueFromObjectModel_Error

        ' Resume Next replaces the GoTo handler set just above, so that handler is not reached. A
        ' property the item type lacks, such as Birthday on a mail item, raises an error that is
        ' skipped and leaves varValue Nothing.
        On Error Resume Next

        Select Case strField
            Case "DeferredDeliveryTime"
                varValue = objOutlookItem.DeferredDeliveryTime
            Case "CreationTime"
                varValue = objOutlookItem.CreationTime
            Case "DateCompleted"
                varValue = objOutlookItem.DateCompleted
            Case "LastModificationTime"
                varValue = objOutlookItem.LastModificationTime
            ' Both names read the same ReceivedTime property.
            Case "ReceivedTime", "DateReceived"
                varValue = objOutlookItem.ReceivedTime
            Case "ReminderTime"
                varValue = objOutlookItem.ReminderTime
            Case "ReplyTime"
                varValue = objOutlookItem.ReplyTime
            Case "Start"
                varValue = objOutlookItem.Start
            Case "StartDate"
                varValue = objOutlookItem.StartDate
            Case "Birthday"
                varValue = objOutlookItem.Birthday
            Case "DueDate"
                varValue = objOutlookItem.DueDate
            Case "End"
                varValue = objOutlookItem.End
            Case "ExpiryTime"
                varValue = objOutlookItem.ExpiryTime
            Case "SentOn"
                varValue = objOutlookItem.SentOn
            Case "PercentComplete"
                ' The whole-number percent is scaled to a fraction, so 75 becomes 0.75.
                varValue = (objOutlookItem.PercentComplete / 100)
            Case "AlternateRecipientAllowed"
                On Error Resume Next
                varValue = objOutlookItem.AlternateRecipientAllowed
            Case "AutoForwarded"
                On Error Resume Next
                varValue = objOutlookItem.AutoForwarded
            Case "DeleteAfterSubmit"
                On Error Resume Next
                varValue = objOutlookItem.DeleteAfterSubmit
            Case "OriginatorDeliveryReportRequested"
                On Error Resume Next
                varValue = objOutlookItem.OriginatorDeliveryReportRequested
            Case "ReadReceiptRequested"
                On Error Resume Next
                varValue = objOutlookItem.ReadReceiptRequested
            Case "RecipientReassignmentProhibited"
                On Error Resume Next
                varValue = objOutlookItem.RecipientReassignmentProhibited
            Case "Sent"
                On Error Resume Next
                varValue = objOutlookItem.Sent
                Err.Clear()
            Case "Submitted"
                On Error Resume Next
                varValue = objOutlookItem.Submitted
            Case "AllDayEvent"
                varValue = objOutlookItem.AllDayEvent
            Case "IsRecurring"
                varValue = objOutlookItem.IsRecurring

            Case "ReminderMinutesBeforeStart"
                varValue = objOutlookItem.ReminderMinutesBeforeStart

            Case "BusyStatus"
                ' Enum values are turned into text by GetEnumString, keyed by the lower-cased
                ' property name, here "busystatus"; the same pattern repeats for the other enum
                ' fields.
                varValue = GetEnumString(LCase("BusyStatus"), objOutlookItem.BusyStatus)
            Case "Duration"
                varValue = objOutlookItem.Duration
            Case "Importance"
                varValue = GetEnumString(LCase("Importance"), objOutlookItem.Importance)
            Case "MeetingStatus"
                varValue = GetEnumString(LCase("MeetingStatus"), objOutlookItem.MeetingStatus)
            Case "NoAging"
                varValue = objOutlookItem.NoAging
            Case "ReminderOverrideDefault"
                varValue = objOutlookItem.ReminderOverrideDefault
            Case "ReminderPlaySound"
                varValue = objOutlookItem.ReminderPlaySound
            Case "ReminderSet"
                varValue = objOutlookItem.ReminderSet
            Case "ResponseRequested"
                varValue = objOutlookItem.ResponseRequested
            Case "ResponseStatus"
                varValue = GetEnumString(LCase("ResponseStatus"), objOutlookItem.ResponseStatus)
            Case "Sensitivity"
                varValue = GetEnumString(LCase("Sensitivity"), objOutlookItem.Sensitivity)
            Case "Size"
                varValue = objOutlookItem.Size
            Case "UnRead"
                varValue = objOutlookItem.UnRead

            Case "Complete"
                varValue = objOutlookItem.Complete
            Case "DelegationState"
                varValue = GetEnumString(LCase("DelegationState"), objOutlookItem.DelegationState)
            Case "Status"
                varValue = GetEnumString(LCase("Status"), objOutlookItem.Status)
            Case "Ownership"
                varValue = GetEnumString(LCase("Ownership"), objOutlookItem.Ownership)
            Case "TeamTask"
                varValue = objOutlookItem.TeamTask
            Case "TotalWork"
                varValue = objOutlookItem.TotalWork
            Case "ActualWork"
                varValue = objOutlookItem.ActualWork
            Case "Ordinal"
                varValue = objOutlookItem.Ordinal

            Case "Gender"
                varValue = GetEnumString(LCase("Gender"), objOutlookItem.Gender)
            Case "HasPicture"
                varValue = objOutlookItem.HasPicture
            Case "Journal"
                varValue = objOutlookItem.Journal
            Case "SelectedMailingAddress"
                varValue = GetEnumString(LCase("SelectedMailingAddress"), objOutlookItem.SelectedMailingAddress)
            ' Text properties are handled here; a name matching neither list, such as Body or To,
            ' leaves varValue Nothing.
            Case Else

                Select Case strField

                    Case "Subject"
                        varValue = objOutlookItem.Subject

                    Case "FlagRequest"
                        On Error Resume Next
                        varValue = objOutlookItem.FlagRequest

                    Case "ReceivedByName"
                        On Error Resume Next
                        varValue = objOutlookItem.ReceivedByName

                    Case "ReceivedOnBehalfOfName"
                        On Error Resume Next
                        varValue = objOutlookItem.ReceivedOnBehalfOfName

                    Case "ReplyRecipientNames"
                        On Error Resume Next
                        varValue = objOutlookItem.ReplyRecipientNames

                    Case "SenderName"
                        On Error Resume Next
                        varValue = objOutlookItem.SenderName

                    Case "SenderEmailAddress"
                        On Error Resume Next
                        varValue = objOutlookItem.SenderEmailAddress

                    Case "SentOnBehalfOfName"
                        On Error Resume Next
                        varValue = objOutlookItem.SentOnBehalfOfName

                    Case "VotingResponse"
                        On Error Resume Next
                        varValue = objOutlookItem.VotingResponse

                    Case "BillingInformation"
                        On Error Resume Next
                        varValue = objOutlookItem.BillingInformation
                        Err.Clear()

                    Case "Categories"
                        varValue = objOutlookItem.Categories

                    Case "Companies"
                        varValue = objOutlookItem.Companies

                    Case "ConversationIndex"
                        varValue = objOutlookItem.ConversationIndex

                    Case "ConversationTopic"
                        varValue = objOutlookItem.ConversationTopic

                    Case "EntryID"
                        varValue = objOutlookItem.EntryID

                    Case "Location"
                        varValue = objOutlookItem.Location

                    Case "MeetingWorkspaceURL"
                        varValue = objOutlookItem.MeetingWorkspaceURL

                    Case "MessageClass"
                        varValue = objOutlookItem.MessageClass

                    Case "Mileage"
                        varValue = objOutlookItem.Mileage

                    Case "OptionalAttendees"
                        varValue = objOutlookItem.OptionalAttendees

                    Case "Organizer"
                        varValue = objOutlookItem.Organizer

                    Case "ReminderSoundFile"
                        varValue = objOutlookItem.ReminderSoundFile

                    Case "RequiredAttendees"
                        varValue = objOutlookItem.RequiredAttendees

                    Case "Resources"
                        varValue = objOutlookItem.Resources

                    Case "CardData"
                        varValue = objOutlookItem.CardData

                    Case "ContactNames"
                        varValue = objOutlookItem.ContactNames

                    Case "Delegator"
                        varValue = objOutlookItem.Delegator

                    Case "Owner"
                        varValue = objOutlookItem.Owner

                    Case "Role"
                        varValue = objOutlookItem.Role

                    Case "SchedulePlusPriority"
                        varValue = objOutlookItem.SchedulePlusPriority

                    Case "StatusOnCompletionRecipients"
                        varValue = objOutlookItem.StatusOnCompletionRecipients

                    Case "StatusUpdateRecipients"
                        varValue = objOutlookItem.StatusUpdateRecipients

                    Case "AssistantName"
                        varValue = objOutlookItem.AssistantName

                    Case "AssistantTelephoneNumber"
                        varValue = objOutlookItem.AssistantTelephoneNumber



                    Case "Business2TelephoneNumber"
                        varValue = objOutlookItem.Business2TelephoneNumber

                    Case "BusinessAddress"
                        varValue = objOutlookItem.BusinessAddress

                    Case "BusinessAddressCity"
                        varValue = objOutlookItem.BusinessAddressCity

                    Case "BusinessAddressCountry"
                        varValue = objOutlookItem.BusinessAddressCountry

                    Case "BusinessAddressPostalCode"
                        varValue = objOutlookItem.BusinessAddressPostalCode

                    Case "BusinessAddressPostOfficeBox"
                        varValue = objOutlookItem.BusinessAddressPostOfficeBox

                    Case "BusinessAddressState"
                        varValue = objOutlookItem.BusinessAddressState

                    Case "BusinessAddressStreet"
                        varValue = objOutlookItem.BusinessAddressStreet

                    Case "BusinessFaxNumber"
                        varValue = objOutlookItem.BusinessFaxNumber

                    Case "BusinessHomePage"
                        varValue = objOutlookItem.BusinessHomePage

                    Case "BusinessTelephoneNumber"
                        varValue = objOutlookItem.BusinessTelephoneNumber


                    Case "CallbackTelephoneNumber"
                        varValue = objOutlookItem.CallbackTelephoneNumber

                    Case "CarTelephoneNumber"
                        varValue = objOutlookItem.CarTelephoneNumber

                    Case "Children"
                        varValue = objOutlookItem.Children

                    Case "CompanyMainTelephoneNumber"
                        varValue = objOutlookItem.CompanyMainTelephoneNumber

                    Case "CompanyName"
                        varValue = objOutlookItem.CompanyName

                    Case "ComputerNetworkName"
                        varValue = objOutlookItem.ComputerNetworkName

                    Case "CustomerID"
                        varValue = objOutlookItem.CustomerID

                    Case "Department"
                        varValue = objOutlookItem.Department

                    Case "FileAs"
                        varValue = objOutlookItem.FileAs

                    Case "FirstName"
                        varValue = objOutlookItem.FirstName

                    Case "FTPSite"
                        varValue = objOutlookItem.FTPSite

                    Case "FullName"
                        varValue = objOutlookItem.FullName

                    Case "GovernmentIDNumber"
                        varValue = objOutlookItem.GovernmentIDNumber

                    Case "Hobby"
                        varValue = objOutlookItem.Hobby


                    Case "Home2TelephoneNumber"
                        varValue = objOutlookItem.Home2TelephoneNumber

                    Case "HomeAddress"
                        varValue = objOutlookItem.HomeAddress

                    Case "HomeAddressCity"
                        varValue = objOutlookItem.HomeAddressCity

                    Case "HomeAddressCountry"
                        varValue = objOutlookItem.HomeAddressCountry

                    Case "HomeAddressPostOfficeBox"
                        varValue = objOutlookItem.HomeAddressPostOfficeBox

                    Case "HomeAddressState"
                        varValue = objOutlookItem.HomeAddressState

                    Case "HomeAddressStreet"
                        varValue = objOutlookItem.HomeAddressStreet

                    Case "HomeFaxNumber"
                        varValue = objOutlookItem.HomeFaxNumber

                    Case "HomeTelephoneNumber"
                        varValue = objOutlookItem.HomeTelephoneNumber


                    Case "IMAddress"
                        varValue = objOutlookItem.IMAddress

                    Case "Initials"
                        varValue = objOutlookItem.Initials

                    Case "InternetFreeBusyAddress"
                        varValue = objOutlookItem.InternetFreeBusyAddress

                    Case "ISDNNumber"
                        varValue = objOutlookItem.ISDNNumber

                    Case "JobTitle"
                        varValue = objOutlookItem.JobTitle

                    Case "Language"
                        varValue = objOutlookItem.Language

                    Case "LastName"
                        varValue = objOutlookItem.LastName

                    Case "MailingAddress"
                        varValue = objOutlookItem.MailingAddress

                    Case "MailingAddressCity"
                        varValue = objOutlookItem.MailingAddressCity

                    Case "MailingAddressCountry"
                        varValue = objOutlookItem.MailingAddressCountry

                    Case "MailingAddressPostalCode"
                        varValue = objOutlookItem.MailingAddressPostalCode

                    Case "MailingAddressPostOfficeBox"
                        varValue = objOutlookItem.MailingAddressPostOfficeBox

                    Case "MailingAddressState"
                        varValue = objOutlookItem.MailingAddressState

                    Case "MailingAddressStreet"
                        varValue = objOutlookItem.MailingAddressStreet

                    Case "ManagerName"
                        varValue = objOutlookItem.ManagerName

                    Case "MiddleName"
                        varValue = objOutlookItem.MiddleName

                    Case "MobileTelephoneNumber"
                        varValue = objOutlookItem.MobileTelephoneNumber


                    Case "NetMeetingServer"
                        varValue = objOutlookItem.NetMeetingServer

                    Case "NickName"
                        varValue = objOutlookItem.NickName

                    Case "OfficeLocation"
                        varValue = objOutlookItem.OfficeLocation

                    Case "OrganizationalIDNumber"
                        varValue = objOutlookItem.OrganizationalIDNumber

                    Case "OtherAddress"
                        varValue = objOutlookItem.OtherAddress

                    Case "OtherAddressCity"
                        varValue = objOutlookItem.OtherAddressCity

                    Case "OtherAddressCountry"
                        varValue = objOutlookItem.OtherAddressCountry

                    Case "OtherAddressPostalCode"
                        varValue = objOutlookItem.OtherAddressPostalCode

                    Case "OtherAddressState"
                        varValue = objOutlookItem.OtherAddressState

                    Case "OtherAddressStreet"
                        varValue = objOutlookItem.OtherAddressStreet

                    Case "OtherFaxNumber"
                        varValue = objOutlookItem.OtherFaxNumber

                    Case "OtherTelephoneNumber"
                        varValue = objOutlookItem.OtherTelephoneNumber


                    Case "PagerNumber"
                        varValue = objOutlookItem.PagerNumber

                    Case "PersonalHomePage"
                        varValue = objOutlookItem.PersonalHomePage

                    Case "PrimaryTelephoneNumber"
                        varValue = objOutlookItem.PrimaryTelephoneNumber

                    Case "Profession"
                        varValue = objOutlookItem.Profession

                    Case "RadioTelephoneNumber"
                        varValue = objOutlookItem.RadioTelephoneNumber

                    Case "ReferredBy"
                        varValue = objOutlookItem.ReferredBy

                    Case "Spouse"
                        varValue = objOutlookItem.Spouse

                    Case "Suffix"
                        varValue = objOutlookItem.Suffix

                    Case "TelexNumber"
                        varValue = objOutlookItem.TelexNumber

                    Case "Title"
                        varValue = objOutlookItem.Title

                    Case "TTYTDDTelephoneNumber"
                        varValue = objOutlookItem.TTYTDDTelephoneNumber

                    Case "User1"
                        varValue = objOutlookItem.User1

                    Case "User2"
                        varValue = objOutlookItem.User2

                    Case "User3"
                        varValue = objOutlookItem.User3

                    Case "User4"
                        varValue = objOutlookItem.User4

                    Case "WebPage"
                        varValue = objOutlookItem.WebPage

                    Case "YomiCompanyName"
                        varValue = objOutlookItem.YomiCompanyName

                    Case "YomiFirstName"
                        varValue = objOutlookItem.YomiFirstName

                    Case "YomiLastName"
                        varValue = objOutlookItem.YomiLastName

                End Select
                ' Every Case Else result, including an unmatched name, is converted with CStr and
                ' passed through Get250CharactersLimitValue; the outer cases skip this step.
                varValue = Get250CharactersLimitValue(CStr(varValue))

        End Select
GetOutlookValueFromObjectModel_exit:
        ' Clears any error left over from Resume Next so it does not reach the caller through Err.
        Err.Clear()
        GetOutlookValueFromObjectModel = varValue

        Exit Function
GetOutlookValueFromObjectModel_Error:
        subGlobalErrorHandler(Err, Erl(), "TicketData.GetOutlookValueFromObjectModel", "")
    End Function

    ''' <summary>
    ''' A value that fNZ turns into "" is ignored. The first value for a column is stored as it is.
    ''' Each later value for the same column is appended after two HTML line breaks and a bold
    ''' caption. For example, Subject "Hi" and then Categories "Red", both mapped to one column,
    ''' give "Hi&lt;BR&gt;&lt;BR&gt;&lt;B&gt;Categories:&lt;/B&gt; Red".
    ''' </summary>
    Private Sub AddFieldValuePair(ByVal strFieldName As String, ByVal strFieldValue As Object, strCaption As String)

        On Error GoTo cAddFieldValuePair_Error

        If fNZ(strFieldValue, VariantType.Char) <> "" Then
            Dim nvpPair As cNameValuePair
            If dicFieldsToUpdate.ContainsKey(strFieldName) = True Then
                nvpPair = dicFieldsToUpdate.Item(strFieldName)
                If strCaption <> "" Then
                    ' Callers pass the Outlook field name as the caption, so each appended value
                    ' is labelled with its source field.
                    nvpPair.FieldValue = nvpPair.FieldValue & "<BR><BR><B>" & strCaption & ":</B> " & strFieldValue
                Else
                    nvpPair.FieldValue = nvpPair.FieldValue & "<BR><BR>" & strFieldValue
                End If
            Else
                nvpPair = New cNameValuePair
                With nvpPair
                    .FieldName = strFieldName
                    .FieldValue = strFieldValue
                End With
                dicFieldsToUpdate.Add(strFieldName, nvpPair)
            End If

        End If

        Exit Sub

cAddFieldValuePair_Error:
        subGlobalErrorHandler(Err, Erl(), "cTicketSP.AddFieldValuePair", "")

    End Sub

    ''' <summary>
    ''' Runs before the other mappings so that the HTML body becomes the first, uncaptioned value of
    ''' its column, and any other field mapped to that column is appended after it. The mapping is
    ''' looked up by the key "HTMLBody".
    ''' </summary>
    Private Sub ProcessBodyFieldsFirst()

        On Error GoTo ProcessBodyFieldsFirst_Error

        Dim cm As cMapping

        If objSelectedConfigureList.Mappings.dicList.ContainsKey("HTMLBody") = True Then
            cm = objSelectedConfigureList.Mappings.dicList.Item("HTMLBody")
            AddFieldValuePair(cm.SharePointField, GetOutlookFieldValue(cm.OutlookField), cm.OutlookField)
            ' AddFieldValuePair may have just stored a pair under this column. A blank HTMLBody
            ' value adds none.
            If dicFieldsToUpdate.ContainsKey(cm.SharePointField) Then BodyNamePairValue = dicFieldsToUpdate.Item(cm.SharePointField)
        End If

        Exit Sub
ProcessBodyFieldsFirst_Error:
        subGlobalErrorHandler(Err, Erl(), "AppointmentData.ProcessBodyFieldsFirst", "")

    End Sub

    ''' <summary>
    ''' Builds dicFieldsToUpdate from dicList through GetOutlookFieldValue, then passes it with
    ''' dicAttachments and ReportID to PerformSharePointOperation. It returns that id, or 0 when
    ''' there are no mappings. dicFieldsToUpdate is never cleared, so a second call on the same
    ''' instance would append every value again to the existing pairs.
    ''' </summary>
    Public Function ToSharePoint(iOperationMode As SharePointActionMode, ReportID As Integer, Optional blnMailItem As Boolean = True) As Integer

        ' Type:         Function
        ' Scope:        Public

        ' Description:
        ' Add Item to SharePoint library.
        ' returns: the item ID if successful.

        ' Notes:
        ' blnMailItem tells whether the item is a mail item; only then is the body updated with embedded images.

        On Error GoTo cItemToSharePoint_Error

        Dim cm As cMapping
        Dim iD As Integer = 0

        If objSelectedConfigureList.Mappings.dicList.Count > 0 Then
            ProcessBodyFieldsFirst()

            For Each cm In objSelectedConfigureList.Mappings.dicList.Values
                If Not cm Is Nothing Then
                    ' HTMLBody is skipped because ProcessBodyFieldsFirst has already added it;
                    ' adding it again would append the body to itself.
                    If cm.OutlookField <> "HTMLBody" Then
                        AddFieldValuePair(cm.SharePointField, GetOutlookFieldValue(cm.OutlookField), cm.OutlookField)
                    End If
                End If
            Next

            ' The returned id is what ToSharePoint returns, and it also decides whether the body
            ' is sent again below.
            iD = PerformSharePointOperation(iOperationMode, dicFieldsToUpdate, dicAttachments, ReportID, Nothing, False)

            Dim blnEnableEmbeddedImages As Boolean
            If blnMailItem = True Then
                blnEnableEmbeddedImages = True
                ' The body is sent again only for mail items, when the operation returned a
                ' positive id, and when the mode's value is 0.
                If (iD > 0 And iOperationMode = 0) Then
                    ' The embedded-images flag stays True only when attachments exist and
                    ' ContainsEmbeddedImage finds one among them; with no attachments it becomes
                    ' False.
                    If dicAttachments.Count > 0 Then
                        If (Not ContainsEmbeddedImage(dicAttachments)) Then
                            blnEnableEmbeddedImages = False
                        End If
                    Else
                        blnEnableEmbeddedImages = False
                    End If
                    ' BodyNamePairValue is Nothing when HTMLBody is unmapped or blank, and then no
                    ' second update is made.
                    If (Not BodyNamePairValue Is Nothing) Then
                        UpdateCaseBodyInSharePoint(iD, BodyNamePairValue, blnEnableEmbeddedImages, Nothing)
                    End If
                End If
            End If

            cm = Nothing
        End If
        ToSharePoint = iD

        Exit Function

cItemToSharePoint_Error:
        subGlobalErrorHandler(Err, Erl(), "CaseData.ToSharePoint", "")


    End Function

    ''' <summary>
    ''' Returns True for exactly seven names: Body, HTMLBody, the four address fields and Hobby; any
    ''' other name gives False, as does an error, since blnResult is never set on that path.
    ''' </summary>
    Private Function IsNoteOutlookField(strOutlookField As String) As Boolean
        On Error GoTo cItemToSharePoint_Error
        Dim blnResult As Boolean = False
        Select Case strOutlookField
            Case "Body", "HTMLBody",
                 "HomeAddress", "BusinessAddress", "OtherAddress", "MailingAddress",
                 "Hobby"
                blnResult = True
        End Select
        Return blnResult

cItemToSharePoint_Error:
        subGlobalErrorHandler(Err, Erl(), "CaseData.ToSharePoint", "")

    End Function


    ''' <summary>
    ''' Returns Nothing when dicList has no entry for the field. Otherwise it returns the trimmed
    ''' text, converted for SharePoint: a date-like value becomes SharePoint's date format, or "" if
    ''' IsValidDate rejects it. Other text, apart from the two body fields, is cut to 250
    ''' characters.
    ''' </summary>
    Private Function GetOutlookFieldValue(strOutlookField As String) As Object
        On Error GoTo GetOutlookFieldValue_Error
        Dim varValue As Object = Nothing

        If dicList.ContainsKey(strOutlookField) Then


            varValue = Trim(dicList.Item(strOutlookField))

            ' The IsDate test runs on every field, including text fields, so any value that parses
            ' as a date is reformatted.
            If IsDate(varValue) Then
                If IsValidDate(CDate(varValue)) Then
                    varValue = GetSharePointDateFormatFromString(CStr(varValue))
                Else
                    varValue = ""
                End If
            Else

                ' Body and HTMLBody are never shortened; other text longer than 250 characters
                ' keeps only its first 250, so a 300-character value loses its last 50.
                If strOutlookField <> "HTMLBody" And strOutlookField <> "Body" Then
                    If Len(varValue) > 250 Then
                        varValue = Left(CStr(varValue), 250)
                    End If

                    ' A field that IsDateFieldOutlookInternal treats as a date, but whose text
                    ' IsDate rejected, is parsed with GetCuluturedDate; if that result fails
                    ' IsValidDate, the value becomes "".
                    If IsDateFieldOutlookInternal(CStr(strOutlookField)) Then

                        Dim dteTemp As Date = GetCuluturedDate(CStr(varValue))

                        If IsValidDate(dteTemp) Then

                            varValue = GetSharePointDateFormatFromString(CStr(dteTemp))

                        Else
                            varValue = ""
                        End If
                    End If
                End If
            End If
        End If
        Return varValue

GetOutlookFieldValue_Error:
        ' On error the handler records the field name, and the function returns Nothing, which
        ' AddFieldValuePair then receives as the value.
        subGlobalErrorHandler(Err, Erl(), "TicketData.FieldValue", "strOutlookField=" & strOutlookField)

    End Function

End Class
