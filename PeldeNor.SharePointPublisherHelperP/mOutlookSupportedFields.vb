''' <summary>
''' Builds and queries lookup data for Outlook item fields. LoadSupportFields splits one
''' comma-separated list of field names into the module-wide dicSupportFields, which stays empty
''' until that routine runs. IsDateFieldOutlookInternal and GetChoiceList match a lower-cased field
''' name against fixed case lists, and GetDataType turns a numeric type code into a display label.
''' Runtime errors in the routines that use On Error go to subGlobalErrorHandler, with the Erl line
''' label of the failing statement.
''' </summary>
Public Module mOutlookSupportedFields
    ''' <summary>
    ''' Entries are separated by commas with uneven spacing, and one pair has no space at all.
    ''' LoadSupportFields trims every entry, so spacing here does not matter. IsRecurring appears
    ''' twice, and the ContainsKey check skips the second copy.
    ''' </summary>
    Private Const Outlook_Supported_fields As String = "ActualWork, AllDayEvent, AlternateRecipientAllowed, " &
    "Anniversary, AssistantName, AssistantTelephoneNumber, AutoForwarded, BCC, BillingInformation, Birthday, Business2TelephoneNumber, " &
    "BusinessAddress, BusinessAddressCity, BusinessAddressCountry, BusinessAddressPostalCode, BusinessAddressPostOfficeBox, BusinessAddressState, BusinessAddressStreet, " &
    "BusinessFaxNumber, BusinessHomePage, BusinessTelephoneNumber, BusyStatus,CallbackTelephoneNumber, CardData, CarTelephoneNumber, " &
    "Categories, cc, CheckSum, Children, Color, Companies, CompanyMainTelephoneNumber, CompanyName, " &
    "Complete, ComputerNetworkName, ConferenceServerAllowExternal, ConferenceServerPassword, ContactAccount, ContactNames, ConversationIndex, ConversationTopic, " &
    "CreationTime, CustomerID, DateCompleted, DeferredDeliveryTime, DelegationState, Delegator, DeleteAfterSubmit, Department, DLName, DueDate, Duration, " &
    "Email1Address, Email1AddressType, Email1DisplayName, Email1EntryID, Email2Address, Email2AddressType, Email2DisplayName, Email2EntryID, " &
    "Email3Address, Email3AddressType, Email3DisplayName, Email3EntryID, End, EntryID, ExpiryTime, FileAs, FirstName, " &
    "FlagDueBy, FlagIcon, FlagRequest, FlagStatus, FTPSite, FullName, Gender, GovernmentIDNumber, HasPicture, Height, HidePaperClip, Hobby, " &
    "Home2TelephoneNumber, HomeAddress, HomeAddressCity, HomeAddressCountry, HomeAddressPostalCode, HomeAddressPostOfficeBox, HomeAddressState, HomeAddressStreet, HomeFaxNumber, HomeTelephoneNumber, " &
    "IMAddress, Importance, Initials, InternetFreeBusyAddress, ISDNNumber, IsOnlineMeeting, IsRecurring, IsRecurring, JobTitle, Journal, Language, LastModificationTime, LastName, Left, Location, " &
    "MailingAddress, MailingAddressCity, MailingAddressCountry, MailingAddressPostalCode, MailingAddressPostOfficeBox, MailingAddressState, MailingAddressStreet, ManagerName, MeetingStatus, MeetingWorkspaceURL, MessageClass, MiddleName, Mileage, MobileTelephoneNumber, " &
    "NetMeetingAutoStart, NetMeetingDocPathName, NetMeetingOrganizerAlias, NetMeetingServer, NetMeetingType, NetShowURL, NickName, OfficeLocation, OptionalAttendees,  OrganizationalIDNumber, Organizer, OriginatorDeliveryReportRequested, OtherAddress, OtherAddressCity, OtherAddressCountry, OtherAddressPostalCode, OtherAddressPostOfficeBox, OtherAddressState, OtherAddressStreet, OtherFaxNumber, OtherTelephoneNumber, Owner, Ownership, " &
    "PagerNumber, PercentComplete, PersonalHomePage, PrimaryTelephoneNumber, Profession, RadioTelephoneNumber, ReadReceiptRequested, ReceivedByEntryID, ReceivedByName, ReceivedOnBehalfOfEntryID, ReceivedOnBehalfOfName, ReceivedTime, Recipients, RecipientReassignmentProhibited, ReferredBy, ReminderMinutesBeforeStart, ReminderOverrideDefault, ReminderPlaySound, ReminderSet, ReminderSoundFile, ReminderTime, ReplyRecipientNames, ReplyTime, RequiredAttendees, ResponseRequested, ResponseStatus, Role, SaveSentMessageFolder, SchedulePlusPriority, SelectedMailingAddress, SenderEmailAddress, SenderEmailType, SenderEntryID, SenderName, Sensitivity, Sent, SentOn, SentOnBehalfOfEmailAddress, SentOnBehalfOfEmailType, SentOnBehalfOfEntryID, SentOnBehalfOfName, Size, Spouse, Start, StartDate, Status, " &
    "StatusOnCompletionRecipients, StatusUpdateRecipients, Subject, Submitted, Suffix, " &
    "TeamTask, TelexNumber, Title, To, ToEmailAddress, Top, TotalWork, TTYTDDTelephoneNumber, " &
    "UnRead, User1, User2, User3, User4, VotingResponse, WebPage, Width, YomiCompanyName, YomiFirstName, YomiLastName"
    ''' <summary>
    ''' Keys and values are both the trimmed, lower-cased field name, because the whole list is
    ''' lower-cased before it is split. The dictionary is public and shared, so anything can read or
    ''' change it after loading.
    ''' </summary>
    Public dicSupportFields As New Dictionary(Of String, String)

    ''' <summary>
    ''' Lower-cases the list first, then splits it on commas. For example, " BusinessHomePage"
    ''' becomes "businesshomepage" for both key and value. Calling this again adds nothing new,
    ''' because existing keys are skipped.
    ''' </summary>
    Public Sub LoadSupportFields()
10:     Dim arrSupport_fields, dtmpField
20:
30:     On Error GoTo Err_Handler
40:     arrSupport_fields = Split(LCase(Outlook_Supported_fields), ",")
50:     For Each dtmpField In arrSupport_fields
60:         If Not dicSupportFields.ContainsKey(LCase(Trim(dtmpField))) Then
70:             dicSupportFields.Add(LCase(Trim(dtmpField)), Trim(dtmpField))
80:         End If
90:     Next

' The normal path falls through the loop to this label and exits before reaching the error
' handler.
Exit_Function:
100:    Exit Sub
' If a failure is reported here, the dictionary keeps whatever entries were added before the
' failing entry.
Err_Handler:
110:    subGlobalErrorHandler(Err, Erl, "modSupportFields.LoadSupportFields", "")
    End Sub

    ''' <summary>
    ''' Returns True only for the date-typed names listed in the cases. Some of these, such as
    ''' "endutc" and "taskstartdate", are not in the supported-fields string. Any other name,
    ''' including an empty string, gives False.
    ''' </summary>
    Public Function IsDateFieldOutlookInternal(ByVal strField As String) As Boolean

10:     On Error GoTo Err_Handler
        ' Starts as False so that a name matching no case returns False.
        Dim blnReturn As Boolean = False

20:     Select Case LCase(strField)
            ' strField is lower-cased before matching, so "SentOn", "senton" and "SENTON" all
            ' reach this case.
            Case "deferreddeliverytime", "expirytime", "receivedtime", "taskstartdate", "taskduedate", "taskcompletedate", "senton", "remindertime"
30:             blnReturn = True


40:         Case "end", "start", "endinendtimezone", "endutc", "replytime", "startinstarttimezone", "startutc"
50:             blnReturn = True


60:         Case "datecompleted", "startdate", "duedate", "datereceived", "creationtime", "lastmodificationtime"
70:             blnReturn = True


80:         Case "birthday", "anniversary"
90:             blnReturn = True

100:    End Select

Exit_Function:
        ' The success path returns the flag set by the Select.
        Return blnReturn
Err_Handler:
110:    subGlobalErrorHandler(Err, Erl, "modSupportFields.IsDateFieldOutlookInternal", "")
        ' Nothing converted to Boolean is False, so a caller cannot tell a failure from a non-date
        ' field.
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps a property type code to a label. For example, 5 gives "Date/Time" and 3 gives
    ''' "Numeric". An unmapped code such as 4 gives an empty string. There is no error handling
    ''' here, because the method only compares numbers.
    ''' </summary>
    Public Function GetDataType(ByVal intCode As Long) As String
        Dim strDateType As String
        strDateType = ""
        Select Case intCode
            Case 0 'OlUserPropertyType.olOutlookInternal
                strDateType = "Outlook Internal"
            Case 14 'OlUserPropertyType.olCurrency
                strDateType = "Currency"
            Case 5 'OlUserPropertyType.olDateTime
                strDateType = "Date/Time"
            Case 7 'OlUserPropertyType.olDuration
                strDateType = "Duration"
            Case 18 'OlUserPropertyType.olFormula
                strDateType = "Formula"
            Case 11 'OlUserPropertyType.olKeywords
                strDateType = "Keywords"
            Case 3 'OlUserPropertyType.olNumber
                strDateType = "Numeric"
            Case 12 'OlUserPropertyType.olPercent
                strDateType = "Percent"
            Case 1 'OlUserPropertyType.olText
                strDateType = "Text"
            Case 6  'OlUserPropertyType.olYesNo
                strDateType = "Yes/No"
            Case 19 'OlUserPropertyType.olCombination
                strDateType = "Combination"
            ' Codes 1000000, 2000000, 3000000 and 20 have no OlUserPropertyType comment beside
            ' them, so only the labels in this Select define what they mean.
            Case 1000000
                strDateType = "Note"
            Case 2000000
                strDateType = "Choice"
            Case 3000000
                strDateType = "URL"
            Case 20
                strDateType = "Integer" 'spd internal type
            ' The empty Case Else leaves strDateType as "" for every unmapped code.
            Case Else
        End Select

        Return strDateType
    End Function

    ''' <summary>
    ''' Returns a new List each call, with values in the order they appear in the literal. For
    ''' example, "Importance" is lower-cased to "importance" and gives Normal, High, Low. An
    ''' unmatched name shows a message box naming the field and returns Nothing, so callers must
    ''' check for Nothing before using the list.
    ''' </summary>
    Public Function GetChoiceList(ByVal strOutlookField As String) As List(Of String)
10:     Dim strInternalType As List(Of String)
        ' Stays Nothing for the Case Else branch and for any error that happens before an
        ' assignment.
        strInternalType = Nothing
20:     On Error GoTo Err_Handler

30:     Select Case LCase(strOutlookField)
            ' Each branch splits a pipe-delimited literal, so a label containing spaces, such as
            ' "Out of Office", stays one list item.
            Case "importance"
40:             strInternalType = New List(Of String)(Split("Normal|High|Low", "|"))

50:         Case "flagstatus"
60:             strInternalType = New List(Of String)(Split("Complete|Marked|None", "|"))

70:         Case "flagicon"
80:             strInternalType = New List(Of String)(Split("Purple|Orange|Green|Yellow|Blue|Red|None", "|"))

90:         Case "sensitivity"
100:            strInternalType = New List(Of String)(Split("Personal|Private|Confidential|Normal", "|"))

110:        Case "bodyformat"
120:            strInternalType = New List(Of String)(Split("Plain|HTML|Rich Text|Unspecified", "|"))
130:        Case "busystatus"
140:            strInternalType = New List(Of String)(Split("Tentative|Busy|Out of Office|Free", "|"))
150:        Case "downloadstate"
160:            strInternalType = New List(Of String)(Split("Full Item|Header Only", "|"))

170:        Case "status"
180:            strInternalType = New List(Of String)(Split("In Progress|Completed|Waiting|Deferred|Not Started", "|"))

190:        Case "meetingstatus"
200:            strInternalType = New List(Of String)(Split("Meeting|Received|Canceled|Non-Meeting", "|"))

210:        Case "netmeetingtype"
220:            strInternalType = New List(Of String)(Split("Net Show|Exchange Conferencing|Net Meeting", "|"))

230:        Case "gender"
240:            strInternalType = New List(Of String)(Split("Female|Male|Unspecified", "|"))

250:        Case "selectedmailingaddress"
260:            strInternalType = New List(Of String)(Split("Home|Business|Other|None", "|"))

270:        Case "delegationstate"
280:            strInternalType = New List(Of String)(Split("Delegation Unknown|Delegation Accepted|Delegation Declined|Not Delegated", "|"))

290:        Case "ownership"
300:            strInternalType = New List(Of String)(Split("Delegated Task|Own Task|New Task", "|"))

310:        Case "responsestatus"
320:            strInternalType = New List(Of String)(Split("Organized|Tentative|Accepted|Declined|Not Responded|None", "|"))

330:        Case "recurrencestate"
340:            strInternalType = New List(Of String)(Split("Appointment Occurrence|Appointment Master|Appointment Exception|Appointment Not Recurring|None", "|"))

350:        Case Else
360:            MsgBox("strOutlookField:" & strOutlookField)
370:    End Select
Exit_Function:
        ' Returns the list built by the matching case, or Nothing if no case matched.
        Return strInternalType
Err_Handler:
390:    subGlobalErrorHandler(Err, Erl, "Addin.GetChoiceList", "")
        ' After the global handler reports the error, callers get Nothing, the same result as an
        ' unmatched field name.
        Return Nothing
    End Function

End Module
