' Keeps a set of cOutlookField entries in dicList, keyed by field name, and moves them between
' fixed built-in lists, a saved delimited string, a list box and a two-dimensional array. The
' Get...Fields methods (through AddToList) and FromString both fill dicList, and neither replaces
' an existing name, so whichever source runs first decides that entry's settings. ToStringValues
' and FromString read and write the same record layout, while ToListBox and ToArray leave dicList
' unchanged. Each procedure numbers its statements so that Erl() can tell subGlobalErrorHandler
' which statement failed.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic

Public Class cOutlookFields

    ''' <summary>
    ''' Keys are compared case-sensitively by the default string comparer, so "Subject" and
    ''' "subject" would be two entries. Being public, the dictionary can also be filled directly
    ''' without the duplicate checks in AddToList and FromString.
    ''' </summary>
    Public dicList As New Dictionary(Of String, cOutlookField)

    ''' <summary>
    ''' Appends the names without clearing lstFields first, so calling this twice lists every name
    ''' twice. If it fails partway, the names already added stay in the box.
    ''' </summary>
    Public Sub ToListBox(ByRef lstFields As ListBox)
10:     On Error GoTo ErrorHandler

20:     For Each objField In dicList.Values
30:         lstFields.Items.Add(objField.FieldName)
40:     Next

50:     Exit Sub
' Erl() gives the numeric label of the failing statement (10 to 60 here), and that number is what
' subGlobalErrorHandler receives, so renumbering the labels changes it.
ErrorHandler:
60:     Call subGlobalErrorHandler(Err, Erl(), "cOutlookFields.ToListBox", "")
    End Sub
    ''' <summary>
    ''' Returns an Object array with one row per dictionary entry and four columns: name,
    ''' GetDataType(FieldType), SharePointField and GetBoolean(CInt(UserDefined)). Rows are sized
    ''' from dicList.Count, but lngCount advances only for entries that are not Nothing. With three
    ''' entries where one is Nothing, rows 0 and 1 are filled and row 2 stays empty. An empty
    ''' dictionary gives ReDim (-1, 3), an array with no rows.
    ''' </summary>
    Public Function ToArray()

10:     Dim lngCount As Integer
20:     Dim arrFields = Nothing
30:     Dim objItem As cOutlookField
40:
50:     On Error GoTo ErrorHandler

60:     ReDim arrFields(dicList.Count - 1, 3)
70:     For Each objItem In dicList.Values
80:         If Not objItem Is Nothing Then
90:             arrFields(lngCount, 0) = objItem.FieldName
100:            arrFields(lngCount, 1) = GetDataType(objItem.FieldType)
110:            arrFields(lngCount, 2) = objItem.SharePointField
120:            arrFields(lngCount, 3) = GetBoolean(CInt(objItem.UserDefined))
130:            lngCount = lngCount + 1
140:        End If
150:    Next
160:    ToArray = arrFields
170:    Exit Function
ErrorHandler:
180:    Call subGlobalErrorHandler(Err, Erl(), "cSPFields.ToArray", "")
        ' ToArray is assigned only after the loop, so an error caught here makes the function
        ' return Nothing, not a partly filled array.
        Exit Function
    End Function

    ''' <summary>
    ''' Splits the text on ':' into records and each record on ';' into name, type, user-defined
    ''' flag and SharePoint column. It merges into dicList without clearing it. Missing parts are
    ''' tolerated. For "Subject;1", reading arrItem(3) and arrItem(2) both fail and Resume Next
    ''' skips them, so only the name and type are set. For "A;1;-1", only the column is skipped.
    ''' Once the first record reaches Resume Next, it stays in force for the rest of the call, so
    ''' later errors continue silently instead of reaching ErrorHandler.
    ''' </summary>
    Public Sub FromString(StringToParse As String)
10:     Dim arrList As Object
20:     Dim strItem As Object
30:     Dim arrItem As Object
40:     On Error GoTo ErrorHandler
50:     Dim objItem As cOutlookField

60:     arrList = Split(StringToParse, ":")

70:     For Each strItem In arrList
80:         arrItem = Split(strItem, ";")
90:         objItem = New cOutlookField
100:        With objItem
110:            .FieldName = arrItem(0)
120:            On Error Resume Next
130:            .FieldType = arrItem(1)
140:            .SharePointField = arrItem(3)
150:            .UserDefined = CInt(arrItem(2))
160:            Err.Clear()
170:        End With
            ' Drops records with an empty name, which covers an empty input, a trailing ':' and
            ' '::'. For a duplicate name the first record wins: "A;1;0;X:A;1;0;Y" stores A mapped
            ' to X.
            If objItem.FieldName <> "" AndAlso Not dicList.ContainsKey(objItem.FieldName) Then
180:            dicList.Add(objItem.FieldName, objItem)
190:        End If
200:    Next
210:    objItem = Nothing
220:    Exit Sub
ErrorHandler:
230:    Call subGlobalErrorHandler(Err, Erl(), "OutlookFields.SetString", "")
    End Sub

    ''' <summary>
    ''' Writes name;type;user-defined;SharePoint column for each field, joined by ":", for example
    ''' "Subject;1;0;Title:Custom;1;-1;". CInt(True) is -1, and FromString reads that back as True.
    ''' FromString reads the SharePoint column back from the fourth part. An empty list gives
    ''' "".
    ''' </summary>
    Public Function ToStringValues() As String
10:     Dim objItem As cOutlookField
20:     Dim strTempString As String
30:
40:     Dim StringToParse As String = ""
50:     On Error GoTo ErrorHandler

60:     If (dicList.Count > 0) Then
70:         For Each objItem In dicList.Values
80:             If Not objItem Is Nothing Then

90:                 With objItem
100:                    strTempString = .FieldName & ";"
110:                    strTempString = strTempString & .FieldType & ";"
120:                    strTempString = strTempString & CInt(.UserDefined)
                        ' Neither ';' nor ':' is escaped, so FromString gets the same fields back
                        ' only when no part contains either character. A SharePointField that was
                        ' never set is written as an empty fourth part, so it is read back as "".
                        strTempString = strTempString & ";" & .SharePointField
130:                End With


                    ' Every record contains at least three ';' and so is never empty, which makes
                    ' a non-empty StringToParse a reliable sign that a ':' separator is needed.
                    If StringToParse <> "" Then
140:                    StringToParse = StringToParse & ":" & strTempString
150:                Else
160:                    StringToParse = strTempString
170:                End If
180:            End If
190:        Next
200:    End If
210:    ToStringValues = StringToParse
220:    objItem = Nothing
230:    Exit Function
' The result is assigned only after the loop, so an error caught here returns Nothing rather than
' "" or a partial string.
ErrorHandler:
240:    Call subGlobalErrorHandler(Err, Erl(), "cOutlookFields.ToString", "")
    End Function

    ''' <summary>
    ''' Lowercases the name before comparing, so "Body", "BODY" and "HTMLBody" all give True. Any
    ''' other name leaves the default False.
    ''' </summary>
    Private Function IsBodyField(strFieldName As String) As Boolean
        If LCase(strFieldName) = "body" Or LCase(strFieldName) = "htmlbody" Then
            IsBodyField = True
        End If
    End Function

    ''' <summary>
    ''' Adds this kind's built-in names, each with its numeric type code stored as text;
    ''' CStr(2000000L) stores "2000000". Because AddToList skips names already present, running this
    ''' after FromString keeps the saved mappings, and running it twice adds nothing.
    ''' </summary>
    Public Sub GetMailFields()
        AddToList("BCC", CStr(1))
        AddToList("BillingInformation", CStr(1))
        AddToList("Categories", CStr(1))
        AddToList("CC", CStr(1))
        AddToList("ConversationTopic", CStr(1))
        AddToList("CreationTime", CStr(5))
        AddToList("FlagRequest", CStr(1))
        AddToList("Importance", CStr(2000000L))
        AddToList("LastModificationTime", CStr(5))
        AddToList("MessageClass", CStr(1))
        AddToList("ReceivedByName", CStr(1))
        AddToList("ReceivedTime", CStr(5))
        AddToList("Recipients", CStr(1))
        AddToList("SenderEmailAddress", CStr(1))
        AddToList("SenderName", CStr(1))
        AddToList("SentOn", CStr(5))
        AddToList("SentOnBehalfOfName", CStr(1))
        AddToList("Size", CStr(3))
        AddToList("Subject", CStr(1))
        AddToList("To", CStr(1))
    End Sub

    ''' <summary>
    ''' Every name here is also in GetMailFields, so calling this after GetMailFields adds no
    ''' entries.
    ''' </summary>
    Public Sub GetPostFields()
        AddToList("ReceivedTime", CStr(5))
        AddToList("SenderName", CStr(1))
        AddToList("BillingInformation", CStr(1))
        AddToList("Categories", CStr(1))
        AddToList("SentOn", CStr(5))
        AddToList("ConversationTopic", CStr(1))
        AddToList("CreationTime", CStr(5))
        AddToList("SenderEmailAddress", CStr(1))
        AddToList("Importance", CStr(2000000L))
        AddToList("LastModificationTime", CStr(5))
        AddToList("MessageClass", CStr(1))
        AddToList("Size", CStr(3))
        AddToList("Subject", CStr(1))
    End Sub


    ''' <summary>
    ''' Names shared with other lists, such as Subject, keep whichever entry was added first.
    ''' </summary>
    Public Sub GetAppontmentFields()
        AddToList("AllDayEvent", CStr(6))
        AddToList("BillingInformation", CStr(1))
        AddToList("BusyStatus", CStr(2000000L))
        AddToList("Categories", CStr(1))
        AddToList("ConversationTopic", CStr(1))
        AddToList("CreationTime", CStr(5))
        AddToList("Duration", CStr(3))
        AddToList("End", CStr(5))
        AddToList("Importance", CStr(2000000L))
        AddToList("IsRecurring", CStr(6))
        AddToList("LastModificationTime", CStr(5))
        AddToList("Location", CStr(1))
        AddToList("MeetingStatus", CStr(2000000L))
        AddToList("MeetingWorkspaceURL", CStr(1))
        AddToList("MessageClass", CStr(1))
        AddToList("OptionalAttendees", CStr(1))
        AddToList("Organizer", CStr(1))
        AddToList("Recipients", CStr(1))
        AddToList("ReplyTime", CStr(5))
        AddToList("RequiredAttendees", CStr(1))
        AddToList("ResponseRequested", CStr(6))
        AddToList("ResponseStatus", CStr(2000000L))
        AddToList("Size", CStr(3))
        AddToList("Start", CStr(5))
        AddToList("Subject", CStr(1))
    End Sub

    Public Sub GetTaskFields()
        AddToList("ActualWork", CStr(3))
        AddToList("BillingInformation", CStr(1))
        AddToList("Categories", CStr(1))
        AddToList("Complete", CStr(6))
        AddToList("ContactNames", CStr(1))
        AddToList("ConversationTopic", CStr(1))
        AddToList("CreationTime", CStr(5))
        AddToList("DateCompleted", CStr(5))
        AddToList("DelegationState", CStr(2000000L))
        AddToList("Delegator", CStr(1))
        AddToList("DueDate", CStr(5))
        AddToList("Importance", CStr(2000000L))
        AddToList("LastModificationTime", CStr(5))
        AddToList("MessageClass", CStr(1))
        AddToList("Owner", CStr(1))
        AddToList("Ownership", CStr(2000000L))
        AddToList("PercentComplete", CStr(3))
        AddToList("Recipients", CStr(1))
        AddToList("Role", CStr(1))
        AddToList("SchedulePlusPriority", CStr(1))
        AddToList("Size", CStr(3))
        AddToList("StartDate", CStr(5))
        AddToList("Status", CStr(2000000L))
        AddToList("Subject", CStr(1))
        AddToList("TeamTask", CStr(6))
        AddToList("TotalWork", CStr(3))
    End Sub

    ''' <summary>
    ''' Holds the GetMailFields names plus ExpiryTime and ReceivedOnBehalfOfName, so after
    ''' GetMailFields only those two are added.
    ''' </summary>
    Public Sub GetJournalFields()
        AddToList("BCC", CStr(1))
        AddToList("BillingInformation", CStr(1))
        AddToList("Categories", CStr(1))
        AddToList("CC", CStr(1))
        AddToList("ConversationTopic", CStr(1))
        AddToList("CreationTime", CStr(5))
        AddToList("ExpiryTime", CStr(5))
        AddToList("FlagRequest", CStr(1))
        AddToList("Importance", CStr(2000000L))
        AddToList("LastModificationTime", CStr(5))
        AddToList("MessageClass", CStr(1))
        AddToList("ReceivedByName", CStr(1))
        AddToList("ReceivedOnBehalfOfName", CStr(1))
        AddToList("ReceivedTime", CStr(5))
        AddToList("Recipients", CStr(1))
        AddToList("SenderEmailAddress", CStr(1))
        AddToList("SenderName", CStr(1))
        AddToList("SentOn", CStr(5))
        AddToList("SentOnBehalfOfName", CStr(1))
        AddToList("Size", CStr(3))
        AddToList("Subject", CStr(1))
        AddToList("To", CStr(1))
    End Sub


    ''' <summary>
    ''' Of the 92 names, all but six pass the code 1.
    ''' </summary>
    Public Sub GetContactFields()
        AddToList("BusinessAddressCity", CStr(1))
        AddToList("BusinessAddressCountry", CStr(1))
        AddToList("BusinessAddressPostalCode", CStr(1))
        AddToList("BusinessAddressPostOfficeBox", CStr(1))
        AddToList("BusinessAddressState", CStr(1))
        AddToList("BusinessAddressStreet", CStr(1))
        AddToList("BusinessFaxNumber", CStr(1))
        AddToList("BusinessHomePage", CStr(1))
        AddToList("BusinessTelephoneNumber", CStr(1))
        AddToList("CallbackTelephoneNumber", CStr(1))
        AddToList("CarTelephoneNumber", CStr(1))
        AddToList("Categories", CStr(1))
        AddToList("Children", CStr(1))
        AddToList("CompanyMainTelephoneNumber", CStr(1))
        AddToList("CompanyName", CStr(1))
        AddToList("ComputerNetworkName", CStr(1))
        AddToList("CreationTime", CStr(5))
        AddToList("CustomerID", CStr(1))
        AddToList("Department", CStr(1))
        AddToList("Email1Address", CStr(1))
        AddToList("Email1AddressType", CStr(1))
        AddToList("Email1DisplayName", CStr(1))
        AddToList("Email2Address", CStr(1))
        AddToList("Email2AddressType", CStr(1))
        AddToList("Email2DisplayName", CStr(1))
        AddToList("Email3Address", CStr(1))
        AddToList("Email3AddressType", CStr(1))
        AddToList("Email3DisplayName", CStr(1))
        AddToList("FileAs", CStr(1))
        AddToList("FirstName", CStr(1))
        AddToList("FTPSite", CStr(1))
        AddToList("FullName", CStr(1))
        AddToList("Gender", CStr(2000000L))
        AddToList("GovernmentIDNumber", CStr(1))
        AddToList("Home2TelephoneNumber", CStr(1))
        AddToList("HomeAddress", CStr(1))
        AddToList("HomeAddressCity", CStr(1))
        AddToList("HomeAddressCountry", CStr(1))
        AddToList("HomeAddressPostalCode", CStr(1))
        AddToList("HomeAddressPostOfficeBox", CStr(1))
        AddToList("HomeAddressState", CStr(1))
        AddToList("HomeAddressStreet", CStr(1))
        AddToList("HomeFaxNumber", CStr(1))
        AddToList("HomeTelephoneNumber", CStr(1))
        AddToList("IMAddress", CStr(1))
        AddToList("Importance", CStr(2000000L))
        AddToList("Initials", CStr(1))
        AddToList("InternetFreeBusyAddress", CStr(1))
        AddToList("ISDNNumber", CStr(1))
        AddToList("JobTitle", CStr(1))
        AddToList("Journal", CStr(6))
        AddToList("Language", CStr(1))
        AddToList("LastModificationTime", CStr(5))
        AddToList("LastName", CStr(1))
        AddToList("MailingAddress", CStr(1))
        AddToList("MailingAddressCity", CStr(1))
        AddToList("MailingAddressCountry", CStr(1))
        AddToList("MailingAddressPostalCode", CStr(1))
        AddToList("MailingAddressPostOfficeBox", CStr(1))
        AddToList("MailingAddressState", CStr(1))
        AddToList("MailingAddressStreet", CStr(1))
        AddToList("ManagerName", CStr(1))
        AddToList("MessageClass", CStr(1))
        AddToList("MiddleName", CStr(1))
        AddToList("MobileTelephoneNumber", CStr(1))
        AddToList("NetMeetingServer", CStr(1))
        AddToList("NickName", CStr(1))
        AddToList("OfficeLocation", CStr(1))
        AddToList("OrganizationalIDNumber", CStr(1))
        AddToList("OtherAddress", CStr(1))
        AddToList("OtherAddressCity", CStr(1))
        AddToList("OtherAddressCountry", CStr(1))
        AddToList("OtherAddressPostalCode", CStr(1))
        AddToList("OtherAddressPostOfficeBox", CStr(1))
        AddToList("OtherAddressState", CStr(1))
        AddToList("OtherAddressStreet", CStr(1))
        AddToList("OtherFaxNumber", CStr(1))
        AddToList("OtherTelephoneNumber", CStr(1))
        AddToList("PagerNumber", CStr(1))
        AddToList("PersonalHomePage", CStr(1))
        AddToList("PrimaryTelephoneNumber", CStr(1))
        AddToList("Profession", CStr(1))
        AddToList("RadioTelephoneNumber", CStr(1))
        AddToList("ReferredBy", CStr(1))
        AddToList("SelectedMailingAddress", CStr(2000000L))
        AddToList("Spouse", CStr(1))
        AddToList("Subject", CStr(1))
        AddToList("Suffix", CStr(1))
        AddToList("TelexNumber", CStr(1))
        AddToList("Title", CStr(1))
        AddToList("TTYTDDTelephoneNumber", CStr(1))
        AddToList("WebPage", CStr(1))
    End Sub


    ''' <summary>
    ''' Adds the name only when that exact key is absent, so an existing entry keeps its
    ''' SharePointField and UserDefined values. Unlike FromString, this does not reject an empty
    ''' name.
    ''' </summary>
    Public Sub AddToList(strName As String, strDataType As String)
10:     Dim objItem As cOutlookField
20:     On Error GoTo ErrorHandler

30:     objItem = New cOutlookField
40:     With objItem
50:         .FieldName = strName
60:         .FieldType = strDataType
            ' CInt(False) is 0, so ToStringValues writes these entries as, for example,
            ' "Size;3;0;".
            .UserDefined = False
70:     End With
80:     If Not dicList.ContainsKey(objItem.FieldName) Then
90:         dicList.Add(objItem.FieldName, objItem)
100:    End If
110:    objItem = Nothing

120:    Exit Sub

ErrorHandler:
130:    Call subGlobalErrorHandler(Err, Erl(), "OutlookFields.AddToList", "")
    End Sub

End Class
