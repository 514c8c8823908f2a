' Turns Outlook items and their attachments into SharePoint list items through the SharePoint
' client object model (CSOM), and holds the shared helpers that work. A caller gets a
' cSharePointConnection from ConnectToSharePointListCommonCode or GetSharePointConnection, which
' build it from the globally selected configured list and cache authenticated ones by site URL.
' PerformSharePointOperation or UpdateCaseBodyInSharePoint then adds, updates or deletes the item.
' After that, attachments are matched against what the server already holds, uploaded, and their
' temporary copies deleted. The rest builds CAML and field-schema XML with '*' standing in for
' double quotes, formats dates as UTC, and cleans file and field names.
Imports Microsoft.Office.Interop

Public Module mSharePoint
''' <summary>
''' Text constants; CONST_CONTAINS is the operator name that the two GetLogicalOperationSymbol
''' functions turn into the Contains element.
''' </summary>
Public Const CONST_NEW_FIELD As String = "[NEW LIST FIELD]"
Public Const CONST_CONTAINS As String = "Contains"
''' <summary>
''' The letters T and Z are not .NET custom format specifiers, so they are written as they stand
''' between the date and time parts and at the end.
''' </summary>
Public Const SHAREPOINT_DATE_FORMAT As String = "yyyy-MM-ddTHH:mm:ssZ"
Public Enum SharePointUserProfileData
    DisplayName
    Email
    LoginName
    JobTitle
    Department
    IsSiteAdmin
    IsActive
    MobilePhone
    GUID
    TimeZone
    Time24
End Enum

''' <summary>
''' Site template choices numbered from 0 to 9; nothing in this module reads them.
''' </summary>
Public Enum SharePointSiteType
    BlankSite = 0
    TeamSite = 1
    DocumentWorkspace = 2
    BasicMeetingWorkspace = 3
    BlankMeetingWorkspace = 4
    DecisionMeetingWorkspace = 5
    SocialMeetingWorkspace = 6
    MultipageMeetingWorkspace = 7
    Blog = 8
    GroupWorkSite = 9
End Enum

''' <summary>
''' Members take their numbers straight from CSOM ListTemplateType, so a value can be cast to
''' ListTemplateType when a list is created.
''' </summary>
Public Enum enCreateListType
    GenericList = Microsoft.SharePoint.Client.ListTemplateType.GenericList   'Custom List
    IssueTracking = Microsoft.SharePoint.Client.ListTemplateType.IssueTracking
    Announcements = Microsoft.SharePoint.Client.ListTemplateType.Announcements
    Contacts = Microsoft.SharePoint.Client.ListTemplateType.Contacts
    Events = Microsoft.SharePoint.Client.ListTemplateType.Events
    Tasks = Microsoft.SharePoint.Client.ListTemplateType.Tasks
End Enum
''' <summary>
''' Numbers match the ListTemplateType values enCreateListType takes for the same names (GenericList
''' 100, Tasks 107, IssueTracking 1100), plus extra list kinds; Others = 0 is the catch-all for
''' anything not listed.
''' </summary>
Public Enum enSharePointListType
    Others = 0
    GenericList = 100   'Custom List
    IssueTracking = 1100
    Announcements = 104
    Contacts = 105
    Events = 106
    Tasks = 107
    GanttTasks = 150
    Survey = 102
    Links = 103
    DiscussionBoard = 108
End Enum
''' <summary>
''' Chooses which branch PerformSharePointOperation runs; the attachment helpers act only for
''' UpdateListItem.
''' </summary>
Public Enum SharePointActionMode
    NewLisItem
    UpdateListItem
    DeleteListItem
End Enum
''' <summary>
''' Caps the character length of generated file names, not the size of files:
''' getSharePointFriendlyFileName keeps name plus extension within it, and the WithoutDot variant
''' keeps to it minus 4.
''' </summary>
Private Const SHAREPOINT_FILE_SIZE_LIMIT_LENGTH As Integer = 128 'was 250 - however, URL limit with folders caused a problem
''' <summary>
''' Categories produced by GetErrorType from the current VB error; None means no error was pending.
''' </summary>
Public Enum CSOMErrorType
    None
    WrongUserNamePassword
    NotEnoughRights
    ListDontExist
    InvalidURL
    ServerNoFormsAuthentication

    Others

End Enum

''' <summary>
''' Module-level state, so every caller in the process shares one set of credentials and
''' authentication modes.
''' </summary>
Public UserName As String
Public Password As String
Public AuthenticationMode As SPAuthenticationMode
Public PreviousAuthenticationMode As SPAuthenticationMode


''' <summary>
''' Classifies the pending VB error for the connection code; the result is None only when err.Number
''' is 0, and otherwise starts as Others until a rule below matches.
''' </summary>
Public Function GetErrorType(ByVal err As ErrObject) As CSOMErrorType
    Dim lErrNum As Long

    GetErrorType = CSOMErrorType.None
    lErrNum = err.Number
    If lErrNum = 0 Then Exit Function

    Dim ex As Exception
    ' Others is set first, so a server error whose type name is not listed below, or a CSOM
    ' runtime error that is not a ServerException, still reports Others.
    GetErrorType = CSOMErrorType.Others

    ex = err.GetException()

    ' Errors raised by the CSOM runtime are told apart by the server-side exception type; all
    ' other errors are told apart by their message text.
    If ex.Source = "Microsoft.SharePoint.Client.Runtime" Then
        Dim se As Microsoft.SharePoint.Client.ServerException = Nothing
        se = TryCast(err.GetException(), Microsoft.SharePoint.Client.ServerException)
        If se IsNot Nothing Then
            If se.ServerErrorTypeName <> "" Then
                ' Compared in lower case, so "System.UnauthorizedAccessException" in any casing
                ' gives NotEnoughRights, and an ArgumentException is read as the list not
                ' existing.
                Select Case LCase(se.ServerErrorTypeName)
                    Case LCase("System.UnauthorizedAccessException")
                        GetErrorType = CSOMErrorType.NotEnoughRights
                    Case LCase("System.ArgumentException")
                        GetErrorType = CSOMErrorType.ListDontExist
                End Select
            Else
                ' With no server type name, the message text alone decides: a mention of "forms
                ' authentication" gives ServerNoFormsAuthentication.
                If InStr(ex.Message, "forms authentication") > 0 Then
                    GetErrorType = CSOMErrorType.ServerNoFormsAuthentication
                Else
                    GetErrorType = CSOMErrorType.Others
                End If

            End If


        End If
        se = Nothing

    Else
        ' Message matching, for example a web exception whose text holds "(401)" gives
        ' WrongUserNamePassword; a failed host-name lookup gives InvalidURL.
        If InStr(ex.Message, "(401)") > 0 Then
            GetErrorType = CSOMErrorType.WrongUserNamePassword
        ElseIf InStr(ex.Message, "The remote name could not be resolved") > 0 Then
            GetErrorType = CSOMErrorType.InvalidURL
        Else
            GetErrorType = CSOMErrorType.Others
        End If

    End If
    ex = Nothing
End Function

''' <summary>
''' No return type is declared, so the result is an Object: either the empty string for the sentinel
''' years below, or the Date converted to UTC.
''' </summary>
Public Function GetSharePointDate(dtDate As Date)
    On Error GoTo L0
    ' Year 1 is Date.MinValue and 1899 is the year of the VB zero date; those years and 4501 are
    ' treated as "no date" and give "".
    If Year(dtDate) = 4501 Or Year(dtDate) = 1899 Or Year(dtDate) = 1 Then
        Return ""
    End If

    ' ConvertTimeToUtc reads the input by its Kind; a Local or Unspecified value is shifted by the
    ' machine's UTC offset.
    dtDate = TimeZoneInfo.ConvertTimeToUtc(dtDate)
    Return dtDate
L0:
    subGlobalErrorHandler(err, Erl, "mSharePoint.GetSharePointDate", "dtDate=" & dtDate)
End Function
''' <summary>
''' Wraps a FieldRef element for each non-empty field name in ViewFields, e.g. {"Title", ""} gives
''' &lt;ViewFields&gt;&lt;FieldRef Name="Title"/&gt;&lt;/ViewFields&gt;; Nothing or an empty list
''' gives just the empty ViewFields pair.
''' </summary>
Public Function GetFieldsXML(ByVal viewFields As List(Of String)) As String
    On Error GoTo L0
    Dim strResult As String
    Dim strField As String
    strResult = "<ViewFields>"

    If Not viewFields Is Nothing Then

        strField = ""
        For Each strField In viewFields
            If strField <> "" Then
                strResult = strResult & GetSharePointFieldXML(strField)
            End If
        Next

    End If

    strResult = strResult & "</ViewFields>"
    Return strResult
L0:
    subGlobalErrorHandler(err, Erl, "Global.GetFieldsXML", "")
End Function
''' <summary>
''' Returns the date as a CAML date string in SHAREPOINT_DATE_FORMAT; no time-zone conversion is
''' done here, unlike the string fallback, which goes through GetSharePointDate.
''' </summary>
Public Function GetSharePointDateCAML(dtDate As Date) As String
    'Important notice: SharePoint stores date in UTC date
    On Error Resume Next
    Dim strResult As String
    strResult = ""
    ' The Date is turned into text and parsed back under the current culture, then written with
    ' invariant separators. The invariant retry below runs only if this
    ' parse throws.
    strResult = DateTime.Parse(dtDate).ToString(SHAREPOINT_DATE_FORMAT, System.Globalization.DateTimeFormatInfo.InvariantInfo)

    ' First fallback: the same parse and format are tried once more after the error is cleared.
    If err.Number Then
        err.Clear()
        On Error Resume Next
    
        strResult = DateTime.Parse(dtDate).ToString(SHAREPOINT_DATE_FORMAT, System.Globalization.DateTimeFormatInfo.InvariantInfo)

        If err.Number Then
            err.Clear()
            ' Last fallback: the Date is handed over as text, and
            ' GetSharePointDateFormatFromString converts it to UTC and parses it with explicit
            ' culture patterns.
            strResult = GetSharePointDateFormatFromString(dtDate)
        End If
    End If

    Return strResult
    Exit Function

L0:
    subGlobalErrorHandler(err, Erl, "SharePoint.GetSharePointDateCAML", "")
End Function
''' <summary>
''' Parses a date string into SHAREPOINT_DATE_FORMAT after converting it to UTC; gives "" when
''' neither culture pattern matches, or when GetSharePointDate returns "" for a sentinel year.
''' </summary>
Public Function GetSharePointDateFormatFromString(dtDate As String) As String
    On Error GoTo L1

    Dim dtResult As String
    Dim strCultureDateFormat As String
    Dim strCultureTimeFormat As String
    Dim strCultureDateTimeFormat As String
    dtResult = ""
    ' Empty culture patterns fall back to US-style short date and long time, so the combined
    ' pattern is never just a space.
    strCultureDateFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
    If strCultureDateFormat = "" Then strCultureDateFormat = "M/d/yyyy"

    strCultureTimeFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern
    If strCultureTimeFormat = "" Then strCultureTimeFormat = "h:mm:ss tt"

    strCultureDateTimeFormat = strCultureDateFormat & " " & strCultureTimeFormat
    ' Assigning the Object result of GetSharePointDate to a String turns the UTC Date back into
    ' current-culture text; VB leaves out the time part when it is exactly midnight, which is why
    ' a date-only pattern is tried second.
    Dim dt As String = GetSharePointDate(CDate(dtDate))
    On Error Resume Next
    ' Full date-and-time pattern first; e.g. with "M/d/yyyy" and "h:mm:ss tt" the pattern is
    ' "M/d/yyyy h:mm:ss tt".
    dtResult = Date.ParseExact(dt, strCultureDateTimeFormat, System.Globalization.DateTimeFormatInfo.InvariantInfo).ToString(SHAREPOINT_DATE_FORMAT, System.Globalization.DateTimeFormatInfo.InvariantInfo)
    If err.Number Then
        err.Clear()
        On Error Resume Next
        ' Date-only retry for values whose text had no time part; the result then carries
        ' 00:00:00.
        dtResult = Date.ParseExact(dt, strCultureDateFormat, System.Globalization.DateTimeFormatInfo.InvariantInfo).ToString(SHAREPOINT_DATE_FORMAT, System.Globalization.DateTimeFormatInfo.InvariantInfo)
    End If
    ' dtResult keeps "" when both ParseExact calls fail, because Resume Next skips the assignment.
    Return dtResult
    Exit Function
L1:
    subGlobalErrorHandler(err, Erl, "SharePoint.GetSharePointDateFormatFromString", "dtDate=" & dtDate)

End Function
''' <summary>
''' Looks up the SharePoint field mapped to an Outlook field name in the selected configured list;
''' gives "" when there is no selected list, no mappings, or no entry for the name.
''' </summary>
Public Function GetSharePointFieldName(strOutlookFieldName As String) As String
    On Error GoTo L0
    Dim strResult As String
    strResult = ""
    If Not objSelectedConfigureList Is Nothing Then
        If Not objSelectedConfigureList.Mappings Is Nothing Then
            ' The ContainsKey guard means an unmapped name returns "" rather than reaching
            ' GetSharePointField.
            If objSelectedConfigureList.Mappings.dicList.ContainsKey(strOutlookFieldName) Then
                strResult = objSelectedConfigureList.Mappings.GetSharePointField(strOutlookFieldName)
            End If
        End If
    End If
    Return strResult
L0:
    subGlobalErrorHandler(err, Erl, "SharePoint.GetFieldName", strOutlookFieldName)
End Function
Public Const CASE_ID_CID As String = "**X**"
Public Const LIST_ACTUAL_NAME As String = "LIST_ACTUAL_NAME"
''' <summary>
''' Takes part of a list view URL, lower-cased, for comparing view paths.
''' </summary>
Public Function GetListViewURLRelative(strRawUrl As String) As String
    'returns "/lists/{listname}/" OR "/customlistname.aspx"
    On Error GoTo L0
    Dim lngPosition As Long
    Dim strResult As String
    strResult = ""
    '-----------------------
    'https://CompanyName.sharepoint.com/sites/SiteName/Lists/Cases/AllItems.aspx OR
    'https://CompanyName.sharepoint.com/sites/SiteName/Lists/Cases/{SomeLeafName}.aspx

    lngPosition = InStr(LCase(strRawUrl), "/lists/")
    If lngPosition > 0 Then
        ' Right keeps the text from the slash of "/lists/" to the end, e.g.
        ' ".../sites/S/Lists/Cases/AllItems.aspx" gives "/lists/cases/allitems.aspx".
        strResult = Microsoft.VisualBasic.Right(strRawUrl, Len(strRawUrl) - (lngPosition - 1))
    End If


    ' Without "/lists/" the whole raw URL is returned, lower-cased.
    If strResult = "" Then strResult = strRawUrl
    Return LCase(strResult)

L0:
    subGlobalErrorHandler(err, Erl, "SharePoint.GetListViewURLRelative", "")
End Function

''' <summary>
''' Maps the Outlook-side type names to CSOM field types; an unmatched name leaves the function at
''' the default FieldType value (0). Both "Numeric" and "Number" map to Number, and "LookupMulti"
''' maps to Lookup.
''' </summary>
Public Function GetEquivalentSharePointDataType(strOutlookDataType As String) As Microsoft.SharePoint.Client.FieldType
    Select Case strOutlookDataType
        Case CONST_YES_NO_TYPE
            GetEquivalentSharePointDataType = Microsoft.SharePoint.Client.FieldType.Boolean
        Case CONST_TEXT_TYPE
            GetEquivalentSharePointDataType = Microsoft.SharePoint.Client.FieldType.Text
        Case CONST_DATE_TIME_TYPE
            GetEquivalentSharePointDataType = Microsoft.SharePoint.Client.FieldType.DateTime
        Case CONST_NUMERIC_TYPE, CONST_NUMBER_TYPE
            GetEquivalentSharePointDataType = Microsoft.SharePoint.Client.FieldType.Number
        Case CONST_CURRENCY_TYPE
            GetEquivalentSharePointDataType = Microsoft.SharePoint.Client.FieldType.Currency
        Case CONST_NOTE_TYPE
            GetEquivalentSharePointDataType = Microsoft.SharePoint.Client.FieldType.Note
        Case CONST_CHOICE_TYPE
            GetEquivalentSharePointDataType = Microsoft.SharePoint.Client.FieldType.Choice
        Case CONST_USER_TYPE
            GetEquivalentSharePointDataType = Microsoft.SharePoint.Client.FieldType.User
        Case CONST_LOOKUP_TYPE
            GetEquivalentSharePointDataType = Microsoft.SharePoint.Client.FieldType.Lookup

    End Select

End Function
''' <summary>
''' Carries the settings of one list field between callers; SchemaXML holds field XML such as
''' NewFieldSP or ChoicesValuesSP build.
''' </summary>
Public Class SPFieldUpdate
    Public InternalName As String
    Public DisplayName As String
    Public DataType As Microsoft.SharePoint.Client.FieldType
    Public ChoiceList As List(Of String)
    Public MultipleValues As Boolean
    Public FillInChoice As Boolean
    Public blnMultiSelect As Boolean
    Public RichText As Boolean
    Public FullHTML As Boolean
    Public SchemaXML As String
End Class
Public Const CONST_SP_DATE_TIME_TYPE As String = "DateTime"
Public Const CONST_SP_BOOLEAN_TYPE As String = "Boolean"
Public Const CONST_DATE_TIME_TYPE As String = "Date/Time"
Public Const CONST_CURRENCY_TYPE As String = "Currency"
Public Const CONST_NUMBER_TYPE As String = "Number"
Public Const CONST_TEXT_TYPE As String = "Text"
Public Const CONST_YES_NO_TYPE As String = "Yes/No"
Public Const CONST_NOTE_TYPE As String = "Note"
Public Const CONST_USER_TYPE As String = "User"
Public Const CONST_USER_MULTI_TYPE As String = "UserMulti"
Public Const CONST_LOOKUP_TYPE As String = "LookupMulti"
Public Const CONST_CHOICE_TYPE As String = "Choice"
Public Const CONST_NUMERIC_TYPE As String = "Numeric"
''' <summary>
''' 100 is also the number enSharePointListType gives to GenericList.
''' </summary>
Public APP_SETTINGS_LIST_TYPE As Microsoft.SharePoint.Client.ListTemplateType = 100
Public Domain As String = ""
Public LastChosenAuthenticationMode As Integer = 0
Public Cancelled As Boolean = False
Public blnNotEnoughCredential As Boolean = False
''' <summary>
''' Picks the Note attributes NewFieldSP writes: plain text, rich text, or rich text in FullHtml
''' mode.
''' </summary>
Public Enum SPNoteFieldType
    Plain
    RichTextOnly
    RichTextFullHtml
End Enum

''' <summary>
''' Builds a Choice or MultiChoice field schema. Names are wrapped in '*', which the Replace at the
''' end turns into double quotes, so any '*' inside the display name or the choices also ends up as
''' a quote.
''' </summary>
Public Function ChoicesValuesSP(strName As String, strDisplayName As String, ByVal VarList As List(Of String), Optional blnMultiSelect As Boolean = False) As String
    On Error GoTo L0
    Dim strResult As String = ""
    Dim strFillIn As String
    Dim strFormat As String
    Dim strType As String
    Dim blnFillInChoice As Boolean
    If IsDBNull(VarList) Then Exit Function

    If blnFillInChoice Then
        strFillIn = "FillInChoice=*TRUE*"
    Else
        strFillIn = "FillInChoice=*FALSE*"
    End If

    If blnMultiSelect Then
        strFormat = "Format=*Checkboxes*"
        strType = "Type=*MultiChoice*"
    Else
        strFormat = "Format=*Dropdown*"
        strType = "Type=*Choice*"
    End If
    Dim strNameAttr As String = ""

    If strName = "" Then
        strNameAttr = ""
    Else
        strNameAttr = " Name=*" & strName & "*"
    End If


    ' With strName "" no Name attribute is written, e.g. DisplayName "Status" single-select gives
    ' <Field Type="Choice" DisplayName="Status" Format="Dropdown" FillInChoice="FALSE"
    ' Required="FALSE" Indexed="FALSE" RowOrdinal="0" >.
    strResult = "<Field " & strType & strNameAttr & " DisplayName=*" & strDisplayName & "* " & strFormat & " " & strFillIn & " Required=*FALSE* Indexed=*FALSE* RowOrdinal=*0* >"

    ' UBound of an empty array is -1, so an empty list gives a field with no Default and no
    ' CHOICES; a list that is Nothing fails on ToArray and goes to the error handler.
    If UBound(VarList.ToArray) <> -1 Then

        ' The first entry becomes the default even if it is blank, while blank entries are left
        ' out of CHOICES; e.g. {"Open","Closed"} gives Default Open and two CHOICE elements.
        strResult = strResult & "<Default>" & fncHTMLEncode(VarList(0)) & "</Default><CHOICES>"
        Dim strChoice As String
        For Each strChoice In VarList
            If Trim(strChoice) <> "" Then
                strResult = strResult & "<CHOICE>" & fncHTMLEncode(strChoice) & "</CHOICE>"
            End If

        Next
        strResult = strResult & "</CHOICES>"
    End If

    strResult = strResult & "</Field>"
    ' Runs after all the text is joined, so every '*' placeholder above becomes a double quote at
    ' once.
    strResult = Replace(strResult, "*", Chr(34))
    ChoicesValuesSP = strResult
    Exit Function
L0:
    subGlobalErrorHandler(err, Erl, "mSharePoint.ChoicesValuesSP", "")
End Function

''' <summary>
''' Returns field-schema XML for creating a list field of the given type. Name is written only when
''' blnSameNameAndDisplayName is set, except in the Lookup branch, which always writes Name and
''' StaticName.
''' </summary>
Public Function NewFieldSP(FieldName As String, DataType As Microsoft.SharePoint.Client.FieldType _
                  , Optional blnSameNameAndDisplayName As Boolean = False _
                  , Optional NoteType As SPNoteFieldType = SPNoteFieldType.RichTextOnly) As String
    On Error GoTo L0
    Dim strResult As String = ""
    Dim NameAttr As String = ""
    If blnSameNameAndDisplayName Then NameAttr = " Name=*" & FieldName & "*"
    ' Lookup fields point at the same list (List="Self"), allow several values, and show the
    ' SharePoint field mapped to the Outlook "Subject" field; with no mapping ShowField is empty.
    If DataType = Microsoft.SharePoint.Client.FieldType.Lookup Then

        '<Field Type=*LookupMulti* DisplayName=*Flags* Required=*FALSE* Mult=*TRUE* List=*Self* ShowField=*EventTimeUtils* StaticName=*DeviceLocalTimeZone* Name=*DeviceLocalTimeZone* />

        Dim strShowField As String = GetSharePointFieldName("Subject")


        strResult = "<Field Type=*LookupMulti* DisplayName=*" & FieldName & "* Required=*FALSE* Mult=*TRUE* List=*Self* ShowField=*" & strShowField & "* StaticName=*" & FieldName & "* Name=*" & FieldName & "* />"

    ElseIf DataType = Microsoft.SharePoint.Client.FieldType.Note Then
        '<Field Type="Note" DisplayName="Notes" RichText="TRUE" RichTextMode="FullHtml" Required="FALSE" Sortable="FALSE" RestrictedMode="TRUE" IsolateStyles="TRUE" />
        Dim strNotesType As String = ""
        ' A NoteType outside the three members leaves strNotesType empty, so the function returns
        ' "".
        Select Case NoteType
            Case SPNoteFieldType.Plain
                strNotesType = "RichText=*FALSE*"
            Case SPNoteFieldType.RichTextOnly
                strNotesType = "RichText=*TRUE* EnforceUniqueValues=*FALSE* Indexed=*FALSE* NumLines=*10*"
            Case SPNoteFieldType.RichTextFullHtml
                strNotesType = "RichText=*TRUE* RichTextMode=*FullHtml* RestrictedMode=*TRUE* IsolateStyles=*TRUE* EnforceUniqueValues=*FALSE* Indexed=*FALSE* NumLines=*10*"
        End Select
        If strNotesType <> "" Then
            strResult = "<Field Type=*Note* " & NameAttr & " DisplayName=*" & FieldName & "* " & strNotesType & " Required=*FALSE* />"
        End If
    ElseIf DataType = Microsoft.SharePoint.Client.FieldType.User Then
        ' User fields are always created as UserMulti with Mult TRUE, which matches the UserMulti
        ' string GetEquivalentSharePointDataTypeStringFromEnum returns for User.
        strResult = "<Field Type=*UserMulti*" & NameAttr & " DisplayName=*" & FieldName & "* AllowDeletion=*TRUE* Sealed=*FALSE* Mult=*TRUE*/>"

    ElseIf DataType = Microsoft.SharePoint.Client.FieldType.Choice Then
        ' Choice fields start with the single LANG_NONE option and go through ChoicesValuesSP with
        ' no internal name, so blnSameNameAndDisplayName has no effect here.
        Dim ChoiceList As New List(Of String)
        ChoiceList.Add(LANG_NONE)
        strResult = ChoicesValuesSP("", FieldName, ChoiceList)

    Else

        ' Every other type uses the string mapping, e.g. Number with blnSameNameAndDisplayName
        ' gives <Field Type="Number" Name="Qty" DisplayName="Qty" AllowDeletion="TRUE"
        ' Sealed="FALSE" />.
        Dim strType As String = ""
        strType = GetEquivalentSharePointDataTypeStringFromEnum(DataType)
        strResult = "<Field Type=*" & strType & "*" & NameAttr & " DisplayName=*" & FieldName & "* AllowDeletion=*TRUE* Sealed=*FALSE* />"
    End If
    ' For the Choice branch the quotes were already put in by ChoicesValuesSP, so this second
    ' Replace finds no '*' left to change.
    strResult = Replace(strResult, "*", Chr(34))

    Return strResult
    Exit Function
L0:
    subGlobalErrorHandler(err, Erl, "SharePoint.NewField", "")


End Function
''' <summary>
''' Gives the schema Type attribute for a CSOM field type. It does not undo
''' GetEquivalentSharePointDataType: "Yes/No" maps to Boolean, which comes back as "Boolean", and
''' "Date/Time" comes back as "DateTime".
''' </summary>
Public Function GetEquivalentSharePointDataTypeStringFromEnum(SPType As Microsoft.SharePoint.Client.FieldType) As String

    Select Case SPType
        Case Microsoft.SharePoint.Client.FieldType.Boolean
            Return CONST_SP_BOOLEAN_TYPE
        Case Microsoft.SharePoint.Client.FieldType.Text
            Return CONST_TEXT_TYPE
        Case Microsoft.SharePoint.Client.FieldType.DateTime
            Return CONST_SP_DATE_TIME_TYPE
        Case Microsoft.SharePoint.Client.FieldType.Number
            Return CONST_NUMBER_TYPE
        Case Microsoft.SharePoint.Client.FieldType.Currency
            Return CONST_CURRENCY_TYPE
        Case Microsoft.SharePoint.Client.FieldType.Note
            Return CONST_NOTE_TYPE
        Case Microsoft.SharePoint.Client.FieldType.Choice
            Return CONST_CHOICE_TYPE
        ' User becomes the multi-user type string, not "User".
        Case Microsoft.SharePoint.Client.FieldType.User
            Return CONST_USER_MULTI_TYPE
        Case Microsoft.SharePoint.Client.FieldType.Lookup
            Return CONST_LOOKUP_TYPE
        ' Unlisted types fall back to Text, so NewFieldSP never writes an empty Type attribute.
        Case Else
            Return CONST_TEXT_TYPE
    End Select

End Function
''' <summary>
''' Encodes only the three characters that would break XML element content, for choice values in
''' ChoicesValuesSP.
''' </summary>
Public Function fncHTMLEncode(strToEncode As String) As String
    On Error Resume Next
    'standard function to encode text to HTML
    Dim strResult As String
    strResult = strToEncode
    ' "&" must be replaced first. Doing it later would turn the "&lt;" and "&gt;" just produced
    ' into "&amp;lt;" and "&amp;gt;". Quotes are not encoded.
    strResult = Replace(strResult, "&", "&amp;")
    strResult = Replace(strResult, "<", "&lt;")
    strResult = Replace(strResult, ">", "&gt;")
    Return strResult
    Err.Clear()
End Function
''' <summary>
''' Connects using the site URL, list name and GUID of the global objSelectedConfigureList; when no
''' list is selected the property access fails and control goes to the error handler.
''' </summary>
Public Function AssignSharePointPathAndName(Optional blnNewConnection As Boolean = False) As cSharePointConnection

    'Creates SharePoint Connection object based on the selected configured list

    On Error GoTo L0


    Dim strSiteURL As String = ""
    Dim strListName As String = ""
    Dim strGUID As String = ""

    strSiteURL = objSelectedConfigureList.ListSiteURL
    strListName = objSelectedConfigureList.ListName
    strGUID = objSelectedConfigureList.ListGUID

    Return GetSharePointConnection(strSiteURL, strListName, strGUID, blnNewConnection)

    Exit Function

L0:
    subGlobalErrorHandler(err, Erl, "SharePoint.AssignSharePointPathAndName", "")
End Function

''' <summary>
''' Returns a connection for the site URL, taken from the cache or created here; as the note above
''' says, the client context is not opened here.
''' </summary>
Public Function GetSharePointConnection(ByVal Url As String, Optional ListName As String = "", Optional ListGUID As String = "", Optional blnNewConnection As Boolean = False) As cSharePointConnection

    'Important - does not open the Client Context and web objects!! Wait for OpenContextAndWeb function
    '=========================================
    'Creates the SharePoint Connection object if necessary and fills with the settings it contains
    '=========================================
    On Error GoTo L0


    Dim objSharePointConnection As cSharePointConnection = Nothing
    Dim FURL As String = ""
    If Url <> "" Then
        ' The cache key is the fncClearEndSlash result plus "/"; an empty Url stays "" and is used
        ' as its own key.
        FURL = fncClearEndSlash(Url) & "/"

    End If

    ' A forced new connection skips the cache both ways: it is neither looked up nor stored.
    If blnNewConnection Then
        objSharePointConnection = New cSharePointConnection(FURL, ListName, ListGUID)
    Else

        ' The cached object is shared, so overwriting ServerPath, ListName and ListGUID here
        ' changes them for every holder of that connection; empty arguments leave the old list
        ' settings in place.
        If dicSharePointConnections.ContainsKey(FURL) Then
            objSharePointConnection = dicSharePointConnections.Item(FURL)
            With objSharePointConnection
                .ServerPath = FURL
                If ListName <> "" Then .ListName = ListName
                If ListGUID <> "" Then .ListGUID = ListGUID
            End With
        Else
            objSharePointConnection = New cSharePointConnection(FURL, ListName, ListGUID)
            ' Only authenticated connections are cached, so a failed sign-in is retried on the
            ' next call instead of being reused.
            If objSharePointConnection.blnAuthenticated Then
                dicSharePointConnections.Add(FURL, objSharePointConnection)
            End If
        End If


    End If

    'Now we can open it if everything is OK
    Return objSharePointConnection

    Exit Function
L0:
    subGlobalErrorHandler(err, Erl, "mSharePointCodes.GetSharePointConnection", "")
End Function
''' <summary>
''' Writes a body field back to an existing item and then uploads attachments. The result is True
''' when a connection exists and nothing needed sending, otherwise True only if UpdateListItems
''' returned the item.
''' </summary>
Public Function UpdateCaseBodyInSharePoint(TicketID As Integer _
                               , objBodyNamePair As cNameValuePair _
                               , blnIncludeBodyUpdate As Boolean _
                               , Optional dicAttachments As Dictionary(Of String, cNameValuePair) = Nothing) As Boolean

    Dim blnSharePointItemIDUpdated As Boolean
    Dim lngSharePointItemCount As Integer

    On Error GoTo L0

    Dim blnResult As Boolean = False
    Dim errMessage As String = ""
    Dim strListName As String
    Dim strGUID As String
    Dim strListCheck As String

    Dim objSharePoint As cSharePointConnection
    Dim SharePointItem As Microsoft.SharePoint.Client.ListItem = Nothing
    errMessage = ""
    blnResult = False
    Dim dicFieldsToBeSent As New Dictionary(Of String, cNameValuePair)
    ' Uses the selected configured list; without a connection the function returns False without
    ' trying anything.
    objSharePoint = ConnectToSharePointListCommonCode()
    If Not objSharePoint Is Nothing Then
        blnResult = True
        strListName = objSharePoint.ListName
        strGUID = objSharePoint.ListGUID

        ' The GUID is preferred over the name for identifying the list to the attachment helpers.
        If strGUID <> "" Then
            strListCheck = strGUID
        Else
            strListCheck = strListName
        End If
        If Not objSharePoint Is Nothing Then
            If blnIncludeBodyUpdate Then
                If Not objBodyNamePair Is Nothing Then

                    ' If the value is not empty
                    If Trim(objBodyNamePair.FieldValue) <> "" Then
                        ' The **X** token becomes the ticket ID, e.g. "Case **X** updated" with
                        ' TicketID 42 gives "Case 42 updated".
                        Dim strFieldBodyValue As String = Replace(CStr(objBodyNamePair.FieldValue), CASE_ID_CID, TicketID)

                        ' The LIST_ACTUAL_NAME token takes the global strActualInnerListName when
                        ' set, otherwise the list name after FilterOutSymbolsFromListName.
                        If strActualInnerListName <> "" Then
                            strFieldBodyValue = Replace(strFieldBodyValue, LIST_ACTUAL_NAME, strActualInnerListName)
                        Else
                            strFieldBodyValue = Replace(strFieldBodyValue, LIST_ACTUAL_NAME, FilterOutSymbolsFromListName(strListName))
                        End If

                        ' The caller's name-value pair is changed in place, so it keeps the
                        ' substituted text after the call.
                        objBodyNamePair.FieldValue = strFieldBodyValue

                        dicFieldsToBeSent.Add(objBodyNamePair.FieldName, objBodyNamePair)
                    End If
                End If
            End If

            If dicFieldsToBeSent.Count > 0 Then
                blnResult = False
                ' blnSharePointItemIDUpdated and errMessage are filled by the call; both are then
                ' handed to AttachFilesToSharePointItem.
                SharePointItem = objSharePoint.UpdateListItems(TicketID, dicFieldsToBeSent, blnSharePointItemIDUpdated, lngSharePointItemCount, errMessage)
                If SharePointItem IsNot Nothing Then
                    blnResult = True
                End If
                If blnResult = True Then
                    If Not dicAttachments Is Nothing Then
                        ' errMessage goes in the ListRelativeServerPath slot, and
                        ' AttachFilesToSharePointItem uploads only when that is not empty.
                        AttachFilesToSharePointItem(objSharePoint, SharePointItem, SharePointActionMode.UpdateListItem, strListCheck, TicketID, dicAttachments, blnSharePointItemIDUpdated, errMessage)

                    End If
                End If
            End If
        End If
    End If


    ' If neither an update nor a body was sent, the True set when the connection was found stands.
    Return blnResult

    Exit Function
L0:
    subGlobalErrorHandler(err, Erl, "SharePoint.UpdateCaseBodyInSharePoint", "")
End Function
''' <summary>
''' Deletes the item with this ID from the selected list; returns False when no connection is made.
''' </summary>
Public Function DeleteItemFromSharePoint(ByRef itemID As Integer) As Boolean
    On Error GoTo L0
    Dim objSharePoint As cSharePointConnection = Nothing
    objSharePoint = ConnectToSharePointListCommonCode()
    If Not objSharePoint Is Nothing Then
        DeleteItemFromSharePoint = objSharePoint.DeleteListItem(itemID)
    End If
    Exit Function
L0:
    subGlobalErrorHandler(err, Erl, "SharePoint.DeleteItemFromSharePoint", "")
End Function

''' <summary>
''' Runs one add, update or delete on the selected list and then syncs attachments. It returns the
''' item ID (the new ID for an add), or 0 when there is no connection or the operation fails.
''' </summary>
Public Function PerformSharePointOperation(ByRef ActionMode As SharePointActionMode _
                                     , dicFieldsToUpdate As Dictionary(Of String, cNameValuePair) _
                                     , ByRef dictAttachments As Dictionary(Of String, cNameValuePair) _
                                     , Optional ExistingTicketID As Integer = 0 _
                                     , Optional ByRef dictAttachmentsToRemove As Dictionary(Of String, cNameValuePair) = Nothing _
                                     , Optional blnNewAttachmentsFromDisk As Boolean = False) As Integer


    On Error GoTo L1

    Dim blnSharePointItemIDUpdated As Boolean = False
    Dim errorMessage As String = ""
    Dim blnOperationSuccess As Boolean = False
    Dim intNewTicketID As Integer = 0
    Dim SharePointItem As Microsoft.SharePoint.Client.ListItem = Nothing
    Dim objSharepoint As cSharePointConnection = Nothing
    objSharepoint = ConnectToSharePointListCommonCode()
    ' Leaving here returns 0, the function's default value.
    If objSharepoint Is Nothing Then Exit Function


    '------At this point we can check if objSelectedConfigureList. The main Case List object contains the Settings (List Name, List Title etc.)
    Dim strListName As String = ""
    Dim strGUID As String = ""
    Dim strListCheck As String = ""
    strListName = objSharepoint.ListName
    strGUID = objSharepoint.ListGUID
    If strGUID <> "" Then
        strListCheck = strGUID
    Else
        strListCheck = strListName
    End If

    ' Cleared before the operation; if it is still empty after the operation, it falls back to the
    ' list name and is saved to the registry.
    strActualInnerListName = ""
    If ActionMode = SharePointActionMode.NewLisItem Then
        SharePointItem = objSharepoint.AddNewListItem(dicFieldsToUpdate, blnOperationSuccess, errorMessage)
        If SharePointItem IsNot Nothing Then
            intNewTicketID = SharePointItem.Id
        End If

        ' For an add, ExistingTicketID is replaced by the new ID, or by 0 when AddNewListItem
        ' returned no item; later attachment calls use it.
        ExistingTicketID = intNewTicketID

    ElseIf ActionMode = SharePointActionMode.UpdateListItem Then
        SharePointItem = objSharepoint.UpdateListItems(ExistingTicketID, dicFieldsToUpdate, blnSharePointItemIDUpdated, intNewTicketID, errorMessage)
        blnOperationSuccess = SharePointItem IsNot Nothing
        ' A positive ID from UpdateListItems replaces the caller's ID for the rest of the function
        ' and for the return value.
        If intNewTicketID > 0 Then ExistingTicketID = intNewTicketID

    ElseIf ActionMode = SharePointActionMode.DeleteListItem Then
        'The order of delete operation is important. We cannot use any operator that requires the record data to exist on the backend Sharepoint list
        blnOperationSuccess = objSharepoint.DeleteListItem(ExistingTicketID)

    End If

    ' The attachment work below runs only when blnOperationSuccess is True. In this function
    ' the delete and update calls set it directly, and the same variable is also passed to
    ' AddNewListItem. If it stays False, the function returns 0 and leaves attachments untouched.
    If blnOperationSuccess Then

        ' The name saved as CaseActualListName is never empty once an operation has succeeded.
        If strActualInnerListName = "" Then strActualInnerListName = strListName

        WriteSettingToRegistry("", "CaseActualListName", strActualInnerListName)

        Dim dicAttachmentsToDelete As New Dictionary(Of String, SharePointAttachment)
        If Not dictAttachments Is Nothing Then
            'IMPORTANT  - DO NOT COPY THE FOLLOWING IF BLOCK TO SharePointActionMode.NewListItem!
            If ActionMode <> SharePointActionMode.DeleteListItem Then
                ' Server-side matching runs only for updates where UpdateListItems gave no new ID
                ' and set blnSharePointItemIDUpdated.
                If ActionMode = SharePointActionMode.UpdateListItem And intNewTicketID <= 0 Then

                    If blnSharePointItemIDUpdated Then


                        Dim ExistingAttachments As Dictionary(Of String, SharePointAttachment) = Nothing
                        Dim attachment As cNameValuePair
                        Dim ExistingAttachment As SharePointAttachment
                        Dim strAttachmentNameToCompare As String = ""

                        ' Server attachments are matched against the keys of dictAttachments by
                        ' lower-case file name, the same key form CopyAttachmentsToTicket uses.
                        ExistingAttachments = objSharepoint.GetAttachmentsFromListItem(ExistingTicketID, False, "")

                        If Not ExistingAttachments Is Nothing Then

                            If ExistingAttachments.Count > 0 Then
                                ' E.g. the server has a.pdf (100 bytes) and b.txt and the local
                                ' set has a.pdf (120 bytes) and c.png: both server files are
                                ' deleted, and a.pdf and c.png are uploaded.
                                For Each ExistingAttachment In ExistingAttachments.Values
                                    strAttachmentNameToCompare = LCase(fncGetFileName(ExistingAttachment.FileUrl))
                                    If dictAttachments.ContainsKey(strAttachmentNameToCompare) Then
                                        'Since this value exists on the server, we take it off the list to re attach
                                        attachment = dictAttachments.Item(strAttachmentNameToCompare)
                                        If Not attachment Is Nothing Then
                                            'if offered file attachment has >0 byte size and different size than existing attachment
                                            'on the server having same name, then we need to delete the one on the server
                                            'so that we resend 
                                            If attachment.Size <> ExistingAttachment.FileSize And attachment.Size > 0 Then
                                                ' A local copy whose size is above 0 and different
                                                ' wins: the server file is deleted so that the local
                                                ' one is uploaded again.
                                                dicAttachmentsToDelete.Add(ExistingAttachment.FileUrl, ExistingAttachment)
                                            Else
                                                ' Same name and same size, or a local size of 0: the
                                                ' upload is dropped and the temporary file deleted;
                                                ' a failed delete is ignored.
                                                On Error Resume Next
                                                My.Computer.FileSystem.DeleteFile(attachment.FieldValue)
                                                err.Clear()
                                                dictAttachments.Remove(strAttachmentNameToCompare)
                                            End If
                                        End If
                                    Else
                                        ' A server attachment no longer in the local set is
                                        ' deleted from the item.
                                        dicAttachmentsToDelete.Add(ExistingAttachment.FileUrl, ExistingAttachment)
                                    End If
                                Next

                                If dicAttachmentsToDelete.Count > 0 Then
                                    'delete the attachments that exist on backend but don't exist in front end
                                    RemoveFilesFromSharePointItem(objSharepoint, ActionMode, strListCheck, ExistingTicketID, dicAttachmentsToDelete)
                                End If
                            End If

                        End If

                    End If
                End If

                ' Restores the main handler, since the Resume Next set in the loop above would
                ' otherwise stay in force for the uploads.
                On Error GoTo L1

                ' Whichever branch is taken, AddAttachmentThroughCSOM runs only when errorMessage
                ' is non-empty; errorMessage is passed as its third argument.
                If dictAttachments.Count > 0 Then

                    If blnSharePointItemIDUpdated Then

                        If errorMessage <> "" Then
                            objSharepoint.AddAttachmentThroughCSOM(SharePointItem, strListName, errorMessage, ExistingTicketID, dictAttachments)
                        End If

                    Else

                        If errorMessage <> "" Then
                            objSharepoint.AddAttachmentThroughCSOM(SharePointItem, strListName, errorMessage, ExistingTicketID, dictAttachments)
                        End If

                    End If


                    Dim attachment As cNameValuePair
                    ' Every temporary file left in the upload set is deleted after the upload,
                    ' with errors ignored.
                    For Each attachment In dictAttachments.Values
                        If My.Computer.FileSystem.FileExists(attachment.FieldValue) Then
                            On Error Resume Next
                            My.Computer.FileSystem.DeleteFile(attachment.FieldValue)
                            err.Clear()
                        End If
                    Next

                End If
                ' RemoveFilesFromSharePointItem acts only for UpdateListItem, so these removals do
                ' nothing after an add.
                If Not dictAttachmentsToRemove Is Nothing Then
                    If dictAttachmentsToRemove.Count > 0 Then
                        'IMPORTANT  - DO NOT COPY THE FOLLOWING IF BLOCK TO SharePointActionMode.NewListItem!
                        RemoveFilesFromSharePointItem(objSharepoint, ActionMode, strListCheck, ExistingTicketID, dictAttachmentsToRemove)
                    End If
                End If
            End If
        End If
        ' On success the function returns here, even for a delete, with the attachment work
        ' skipped.
        Return ExistingTicketID
    End If

    Exit Function

L1:
    subGlobalErrorHandler(err, Erl, "SharePoint.SharePointOperation", "")
End Function

''' <summary>
''' Uploads local attachments to an item during an update; in any other mode it does nothing. Unlike
''' PerformSharePointOperation it never deletes server files: it only drops uploads that are already
''' on the server.
''' </summary>
Public Sub AttachFilesToSharePointItem(objSharePoint As cSharePointConnection _
                                       , SharePointItem As Microsoft.SharePoint.Client.ListItem _
                                       , iOperationMode As SharePointActionMode _
                                       , ListID As String, itemID As Integer _
                                       , dictAttachments As Dictionary(Of String, cNameValuePair) _
                                       , Optional blnHasAttachments As Boolean = False _
                                       , Optional ListRelativeServerPath As String = "")

    On Error GoTo L0

    'attach the files at end

    If iOperationMode = SharePointActionMode.UpdateListItem Then
        ' blnHasAttachments turns on the comparison with the item's current attachments on the
        ' server.
        Dim attachment As cNameValuePair
        'delete attachments first and then only attach

        If blnHasAttachments Then
            Dim ExistingAttachment As SharePointAttachment
            Dim strAttachmentNameToCompare As String
            Dim ExistingAttachments As Dictionary(Of String, SharePointAttachment) = Nothing
            ExistingAttachments = objSharePoint.GetAttachmentsFromListItem(itemID, False, "")
            If Not ExistingAttachments Is Nothing Then
                If ExistingAttachments.Count > 0 Then
                    For Each ExistingAttachment In ExistingAttachments.Values
                        strAttachmentNameToCompare = LCase(fncGetFileName(ExistingAttachment.FileUrl))
                        If dictAttachments.ContainsKey(strAttachmentNameToCompare) Then

                            attachment = dictAttachments.Item(strAttachmentNameToCompare)
                            If Not attachment Is Nothing Then
                                ' A different, non-zero local size leaves the file in the upload
                                ' set; otherwise it is dropped as already on the server.
                                If attachment.Size <> ExistingAttachment.FileSize And attachment.Size > 0 Then
                                Else
                                    ' Files with a CID are kept on disk and only dropped from the
                                    ' upload set; other temporary files are deleted as well.
                                    If attachment.CID = "" Then
                                        On Error Resume Next
                                        My.Computer.FileSystem.DeleteFile(attachment.FieldValue)
                                        err.Clear()
                                    End If
                                    dictAttachments.Remove(strAttachmentNameToCompare)

                                End If
                            End If
                        End If

                    Next

                End If

            End If
        End If

        ' Restores the main handler after the Resume Next that may have been set in the loop.
        On Error GoTo L0


        If dictAttachments.Count > 0 Then

            If blnHasAttachments Then

                ' Both branches upload the same way, and only when ListRelativeServerPath is
                ' non-empty; with it empty the dictionary is still cleaned up below.
                If ListRelativeServerPath <> "" Then
                    objSharePoint.AddAttachmentThroughCSOM(SharePointItem, ListID, ListRelativeServerPath, itemID, dictAttachments)
                End If
            Else

                If ListRelativeServerPath <> "" Then
                    objSharePoint.AddAttachmentThroughCSOM(SharePointItem, ListID, ListRelativeServerPath, itemID, dictAttachments)
                End If

            End If

            ' After the upload, temporary files without a CID are deleted; those with a CID stay
            ' on disk.
            For Each attachment In dictAttachments.Values
                If My.Computer.FileSystem.FileExists(attachment.FieldValue) Then
                    If attachment.CID = "" Then
                        On Error Resume Next
                        My.Computer.FileSystem.DeleteFile(attachment.FieldValue)
                        err.Clear()

                    End If
                End If
            Next

        End If

    End If

    Exit Sub

L0:
    subGlobalErrorHandler(err, Erl, "SharePoint.AttachFilesToSharePointItem", "")
End Sub
''' <summary>
''' Overload for attachments given as name-value pairs; it forwards only for UpdateListItem.
''' </summary>
Public Sub RemoveFilesFromSharePointItem(objSharePoint As cSharePointConnection _
                                         , iOperationMode As SharePointActionMode _
                                         , ListID As String, TicketID As Integer _
                                         , dictAttachmentsToRemove As Dictionary(Of String, cNameValuePair))
    On Error GoTo L0


    If iOperationMode = SharePointActionMode.UpdateListItem Then
        objSharePoint.DeleteAttachmentsFromListItem(TicketID, dictAttachmentsToRemove, ListID)
    End If

    Exit Sub

L0:
    subGlobalErrorHandler(err, Erl, "SharePoint.RemoveFilesFromSharePointItem", "")
End Sub

''' <summary>
''' Overload for attachments read from the server; it also forwards only for UpdateListItem.
''' </summary>
Public Sub RemoveFilesFromSharePointItem(objSharePoint As cSharePointConnection _
                                        , iOperationMode As SharePointActionMode _
                                        , ListID As String, TicketID As Integer _
                                        , dictAttachmentsToRemove As Dictionary(Of String, SharePointAttachment))
    On Error GoTo L0


    If iOperationMode = SharePointActionMode.UpdateListItem Then
        objSharePoint.DeleteAttachmentsFromListItem(TicketID, dictAttachmentsToRemove, ListID)
    End If

    Exit Sub

L0:
    subGlobalErrorHandler(err, Erl, "SharePoint.RemoveFilesFromSharePointItem", "")
End Sub
''' <summary>
''' Saves the source item's attachments into a new temporary folder and adds them to
''' dictAttachments, keyed by lower-case file name; it returns the folder path, or "" when the
''' source is Nothing or has no readable Attachments.
''' </summary>
Public Function CopyAttachmentsToTicket(ByRef ouiSource As Object _
                                        , ByRef dictAttachments As Dictionary(Of String, cNameValuePair) _
                                        , Optional blnIncludeMSG As Boolean = True) As String
    'ouiSource may be Outlook classic or Redemption safe item or Outlook New
    Dim objAttachment As Object = Nothing
    Dim strTicketAttachmentFolder As String
        Dim attachments As Object
        Dim attachmentCopied As cNameValuePair
        Dim strSavedFileName As String = ""
        Dim strSourceFileName As String
        Dim strCID As String = ""
        Dim blnKeepAttachment As Boolean = False

    On Error Resume Next

    ' The source is late-bound, so any Outlook or Redemption item with an Attachments collection
    ' works; Resume Next covers members a given object does not have.
    If ouiSource Is Nothing Then
        CopyAttachmentsToTicket = ""
        Exit Function
    End If

    attachments = ouiSource.Attachments

    If err.Number <> 0 Then
        err.Clear()
        CopyAttachmentsToTicket = ""

        Exit Function
    End If

    ' The folder is Temp plus a 7-character random name; any folder already at that path is
    ' deleted with its contents first.
    strTicketAttachmentFolder = fncClearEndSlash(My.Computer.FileSystem.SpecialDirectories.Temp) & "\" & GenerateRandomString(7)
    On Error Resume Next
    If My.Computer.FileSystem.DirectoryExists(strTicketAttachmentFolder) Then
        My.Computer.FileSystem.DeleteDirectory(strTicketAttachmentFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
    End If


    My.Computer.FileSystem.CreateDirectory(strTicketAttachmentFolder)

    err.Clear()
    On Error Resume Next

    ' A Nothing attachment ends the loop, so attachments after it are not copied.
    If attachments.Count > 0 Then

        'loop thru' the attachments and add it to the Sharepoint item
        For Each objAttachment In attachments


            If objAttachment Is Nothing Then Exit For


            'Add attachment FileName and its FieldValue (temp file path) to Sharepoint item
            blnKeepAttachment = True
            strCID = ""
            ' The value read from this property becomes the attachment's CID; an empty result
            ' means it is not an embedded image.
            strCID = Trim(objAttachment.Fields(&H3712001E))

            ' The team settings decide what is kept: intRetainAttachmentsInSharePoint = 0 drops
            ' all attachments, but a CID image follows intRetainImagesInSharePoint instead.
            If objTeamSettings.intRetainAttachmentsInSharePoint = 0 Then blnKeepAttachment = False
            ' E.g. attachments off and images on: an embedded picture is kept while a PDF is
            ' dropped.
            If strCID <> "" And IsImageFile(objAttachment.FileName) Then
                If objTeamSettings.intRetainImagesInSharePoint = 0 Then
                    blnKeepAttachment = False
                Else
                    blnKeepAttachment = True
                End If
            End If

            If blnKeepAttachment Then
                attachmentCopied = New cNameValuePair
                On Error Resume Next
                ' Names are cleaned before saving, so the path on disk and the dictionary key use
                ' the same cleaned name.
                strSavedFileName = getSharePointFriendlyFileName(objAttachment.FileName)
                strSourceFileName = strTicketAttachmentFolder & "\" & strSavedFileName
                Dim intSuffix As Integer = 0
                Dim strBaseName As String = strSavedFileName
                ' E.g. a second "report.pdf" becomes "1-report.pdf", a third "2-report.pdf"; the
                ' hyphen survives the cleaning.
                Do While My.Computer.FileSystem.FileExists(strSourceFileName)
                    intSuffix = intSuffix + 1
                    strSavedFileName = getSharePointFriendlyFileName(intSuffix & "-" & strBaseName)
                    strSourceFileName = strTicketAttachmentFolder & "\" & strSavedFileName
                Loop

                ' Two attachments whose cleaned names match would share one path, so the later
                ' one is given a numbered name and saved beside the first.
                objAttachment.SaveAsFile(strSourceFileName)

                err.Clear()
                On Error Resume Next
                If My.Computer.FileSystem.FileExists(strSourceFileName) Then
                    With attachmentCopied
                        .FieldValue = strSourceFileName
                        .FieldName = strSavedFileName
                        .CID = strCID
                        .Size = objAttachment.Size
                    End With
                    On Error Resume Next
                    ' Keys are lower-case names; a clash is skipped, so the first file with a name
                    ' wins.
                    If Not dictAttachments.ContainsKey(LCase(attachmentCopied.FieldName)) Then
                        dictAttachments.Add(LCase(attachmentCopied.FieldName), attachmentCopied)
                    End If
                    err.Clear()
                End If

            End If

            ReleaseCOM(objAttachment)
            objAttachment = Nothing

        Next

    End If

    ' The whole item is added as .msg only when the team setting asks for it and the caller passes
    ' blnIncludeMSG; under Resume Next a key clash makes the Add do nothing.
    If blnIncludeMSG Then
        If objTeamSettings.intUploadOutlookItemAsMSG Then
            attachmentCopied = CopyMSGAttachmentToDictionary(ouiSource, strTicketAttachmentFolder)
            If Not attachmentCopied Is Nothing Then
                dictAttachments.Add(LCase(attachmentCopied.FieldName), attachmentCopied)
            End If

        End If
    End If
    err.Clear()
    objAttachment = Nothing
        attachments = Nothing

    ' Callers use the returned folder to find or remove the temporary copies.
    Return strTicketAttachmentFolder

    Exit Function

L0:
    subGlobalErrorHandler(err, Erl, "SharePoint.CopyAttachmentsToTicket", "")
End Function

''' <summary>
''' Saves the whole item as an .msg file in the given folder and returns a pair with its path and
''' name, or Nothing when the item is Nothing or the file was not written; Size and CID are not set.
''' </summary>
Public Function CopyMSGAttachmentToDictionary(ByVal objSafeItem As Object _
                            , strTempTicketFolder As String) As cNameValuePair
    'Input param objSafeItem is Redemption- Safe item
    On Error GoTo L1

    Dim strSavedFileName As String
        Dim strSourceFileName As String
        Dim attachmentCopied As cNameValuePair = Nothing

    On Error Resume Next

    If Not objSafeItem Is Nothing Then
            On Error Resume Next
            ' The name is the received time in the team date format, " - ", and the subject,
            ' cleaned, then ".msg"; e.g. subject "Re: Order #5" ends in " - Re- Order 5.msg".
            strSavedFileName = getSharePointFriendlyFileNameWithoutDot(Format(objSafeItem.ReceivedTime, objTeamSettings.strDateTimeFormat) & " - " & objSafeItem.Subject) & ".msg"
            ' Items without a ReceivedTime raise an error, so the current time is used instead.
            If err.Number Then
                err.Clear()
                strSavedFileName = getSharePointFriendlyFileNameWithoutDot(Format(Now, objTeamSettings.strDateTimeFormat) & " - " & objSafeItem.Subject) & ".msg"
            End If

            strSourceFileName = fncClearEndSlash(strTempTicketFolder) & "\" & strSavedFileName

            On Error Resume Next
            objSafeItem.SaveAs(strSourceFileName, Outlook.OlSaveAsType.olMSG)
            err.Clear()
            ' Success is judged by the file existing on disk, since errors from SaveAs are
            ' cleared.
            If My.Computer.FileSystem.FileExists(strSourceFileName) Then
                On Error Resume Next
                attachmentCopied = New cNameValuePair
                With attachmentCopied
                    .FieldValue = strSourceFileName
                    .FieldName = strSavedFileName

                End With
            End If

        End If


    Return attachmentCopied

    Exit Function

L1:
    subGlobalErrorHandler(err, Erl, "SharePoint.CopyMSGAttachmentToDictionary", "")
End Function

''' <summary>
''' Cleans a file name for upload: strips the listed characters from the base name, turns ':' and
''' '.' into '-', and cuts it so that name plus extension fits SHAREPOINT_FILE_SIZE_LIMIT_LENGTH.
''' </summary>
Public Function getSharePointFriendlyFileName(ByVal strFileName As String) As String
    ' The extension is kept as returned by GetExtensionNameWithoutDotFromFileName, uncleaned, with
    ' a dot put back in front.
    Dim strExtension = Trim(GetExtensionNameWithoutDotFromFileName(strFileName))
    If strExtension <> "" Then
        strExtension = "." & strExtension
    End If
    'Key letters : / \ : * ? " < > | #

    getSharePointFriendlyFileName = GetFileNameWithoutExtension(strFileName)

    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, "(", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, "[", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, "~", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, "#", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, "%", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, "&", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, "*", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, "{", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, "}", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, "<", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, ">", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, "?", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, "/", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, "\", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, "+", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, "|", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, """", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, "]", "")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, ")", "")
    ' Dots inside the base name become hyphens, so the only dot left is the one before the
    ' extension; e.g. a base "Q3 (final).v2" with extension "docx" gives "Q3 final-v2.docx".
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, ":", "-")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, ".", "-")
    getSharePointFriendlyFileName = Replace(getSharePointFriendlyFileName, """", "")

    ' E.g. ".docx" is 5 characters, so the base name is cut to 123 characters.
    Dim intLengthAllowed As Integer = SHAREPOINT_FILE_SIZE_LIMIT_LENGTH - Len(strExtension)

    If Len(getSharePointFriendlyFileName) > intLengthAllowed Then
        getSharePointFriendlyFileName = Left(getSharePointFriendlyFileName, intLengthAllowed)
    End If

    getSharePointFriendlyFileName = getSharePointFriendlyFileName & strExtension

End Function
''' <summary>
''' Cleans the whole string the same way as getSharePointFriendlyFileName, but with no extension
''' handling; dots become hyphens.
''' </summary>
Public Function getSharePointFriendlyFileNameWithoutDot(ByVal strFileName As String) As String
    'Key letters : / \ : * ? " < > | #

    getSharePointFriendlyFileNameWithoutDot = strFileName

    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, "(", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, "[", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, "~", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, "#", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, "%", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, "&", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, "*", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, "{", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, "}", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, "<", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, ">", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, "?", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, "/", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, "\", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, "+", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, "|", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, """", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, "]", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, ")", "")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, ":", "-")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, ".", "-")
    getSharePointFriendlyFileNameWithoutDot = Replace(getSharePointFriendlyFileNameWithoutDot, """", "")
    

    ' Four characters are held back for the ".msg" that CopyMSGAttachmentToDictionary appends.
    Const intLengthAllowed As Integer = SHAREPOINT_FILE_SIZE_LIMIT_LENGTH - 4

    If Len(getSharePointFriendlyFileNameWithoutDot) > intLengthAllowed Then
        getSharePointFriendlyFileNameWithoutDot = Left(getSharePointFriendlyFileNameWithoutDot, intLengthAllowed)
    End If

End Function

''' <summary>
''' Removes only the characters Windows forbids in file names, turning ':' into '-'; dots and length
''' are left alone.
''' </summary>
Public Function GetValidWindowsFileName(ByVal strRawFileName As String) As String
    On Error Resume Next

    Dim strValidWindowsFileName As String
    strValidWindowsFileName = Replace(strRawFileName, ":", "-")
    strValidWindowsFileName = Replace(strValidWindowsFileName, "?", "")
    strValidWindowsFileName = Replace(strValidWindowsFileName, "/", "")
    strValidWindowsFileName = Replace(strValidWindowsFileName, "\", "")
    strValidWindowsFileName = Replace(strValidWindowsFileName, "*", "")
    strValidWindowsFileName = Replace(strValidWindowsFileName, "<", "")
    strValidWindowsFileName = Replace(strValidWindowsFileName, ">", "")
    strValidWindowsFileName = Replace(strValidWindowsFileName, "|", "")
    strValidWindowsFileName = Replace(strValidWindowsFileName, """", "")
    strValidWindowsFileName = Replace(strValidWindowsFileName, """", "")
    ' A name that is empty after cleaning is replaced by the GetRandom(100000, 999999) result, so
    ' the caller always gets some text.
    If strValidWindowsFileName = "" Then strValidWindowsFileName = GetRandom(100000, 999999)

    GetValidWindowsFileName = strValidWindowsFileName

End Function

''' <summary>
''' True when any attachment has a CID, i.e. was saved as an embedded image; an empty dictionary
''' gives False, and Nothing goes to the error handler.
''' </summary>
Public Function ContainsEmbeddedImage(ByVal dicAttachments As Dictionary(Of String, cNameValuePair)) As Boolean

    On Error GoTo L0

    Dim attachmentValue As cNameValuePair
    For Each attachmentValue In dicAttachments.Values
        If attachmentValue.CID <> "" Then
            ContainsEmbeddedImage = True
            Exit For
        End If
    Next
    Exit Function
L0:
    subGlobalErrorHandler(err, Erl, "SharePoint.ContainsEmbeddedImage", "")
End Function

''' <summary>
''' E.g. "Title" gives &lt;FieldRef Name="Title"/&gt;; the name is not encoded.
''' </summary>
Public Function GetSharePointFieldXML(ByVal strField As String) As String
    GetSharePointFieldXML = Replace("<FieldRef Name=*" & strField & "*/>", "*", Chr(34))
End Function


''' <summary>
''' Connects for the globally selected configured list.
''' </summary>
Public Function ConnectToSharePointListCommonCode(Optional blnNewConnection As Boolean = False) As cSharePointConnection

    'Uses the selected configured list and creates or connects to SharePoint Connection and returns it
    On Error GoTo L0

    Return AssignSharePointPathAndName(blnNewConnection)

    Exit Function

L0:
    subGlobalErrorHandler(err, Erl, "SharePoint.ConnectToSharePointListCommonCode", "")

End Function

''' <summary>
''' Connects for a list given by site URL, name and optional GUID instead of the selected configured
''' list.
''' </summary>
Public Function ConnectToSharePointListCommonCode(strSiteURL As String, strListName As String, Optional strGUID As String = "", Optional blnNewConnection As Boolean = False) As cSharePointConnection
    'Uses given parameters and connects to SharePoint Connection and returns it

    On Error GoTo L0

    Return GetSharePointConnection(strSiteURL, strListName, strGUID, blnNewConnection)

    Exit Function

L0:
    subGlobalErrorHandler(err, Erl, "SharePoint.ConnectToSharePointListCommonCode 2", "")

End Function
''' <summary>
''' Splits a pasted SharePoint URL into the site URL, returned with its trailing slash, and the list
''' name, set only for "/lists/" URLs. The first rule that matches wins, in this order: lists,
''' _layouts, forms, sitepages, .aspx.
''' </summary>
Public Function GetSiteURLAndListName(strRawURL As String, Optional ByRef strListName As String = "") As String
    'Returns the site URL and provides list name
    On Error GoTo L0
    Dim strSiteURL As String

    Dim intPosition As Integer
    Dim intNextPosition As Integer


    '-----------------------
    'https://CompanyName.sharepoint.com/sites/SiteName/Lists/Cases/AllItems.aspx OR
    'https://CompanyName.sharepoint.com/sites/SiteName/Lists/Cases/Forms/Edit.aspx?PageView=Shared&ID=21 (<---Forms----)
    'https://CompanyName.sharepoint.com/sites/SiteName/Lists/Cases/{SomeLeafName}.aspx
    'https://CompanyName.sharepoint.com/sites/SiteName/{SomeLeafName}.aspx
    'Site root URl: https://CompanyName.sharepoint.com/sites/SiteName/

    '----------------Case 1: /lists/ Modern URL
    intPosition = InStr(LCase(strRawURL), "/lists/")
    ' A URL holding both "/lists/" and "/forms/" is handled here, since this rule comes first.
    If intPosition > 0 Then
        ' Left up to the match position keeps the slash, e.g.
        ' ".../sites/S/Lists/Cases/AllItems.aspx" gives ".../sites/S/" and list "Cases".
        strSiteURL = Left(strRawURL, intPosition)
        intNextPosition = InStr(intPosition + 7, strRawURL, "/")

        '-----Attention - There can be a possibility where the user has not clicked on a the {ListName} but just put "/Lists/" in the URL
        If intNextPosition = 0 Then
            ' With nothing after the list name, a slash is added so that Mid has an end;
            ' ".../Lists/My%20Cases" gives "My Cases". The ByVal copy is changed, not the caller's
            ' string.
            strRawURL = strRawURL & "/"
            intNextPosition = InStr(intPosition + 7, strRawURL, "/")
        End If

        ' The name starts 7 characters past the match, which is the length of "/lists/".
        strListName = Mid(strRawURL, intPosition + 7, intNextPosition - (intPosition + 7))
        'replace %20 with spaces
        strListName = Replace(strListName, "%20", " ")
        Return strSiteURL
        Exit Function

    End If

    '----------------Case 2: /_layouts/ URL
    intPosition = InStr(LCase(strRawURL), "/_layouts/")
    ' Layout pages keep everything up to and including the slash before "_layouts".
    If intPosition > 0 Then
        strSiteURL = Left(strRawURL, intPosition)
        Return strSiteURL
        Exit Function

    End If

    '-------------------------------- Case "X" : Old /Infopath/ form from legacy SharePoint 2007 URLs
    intPosition = InStr(LCase(strRawURL), "/forms/")
    ' The part before "/forms/" is cut back to its last slash, e.g. ".../sites/S/Shared
    ' Documents/Forms/AllItems.aspx" gives ".../sites/S/".
    If intPosition > 0 Then
        strSiteURL = Left(strRawURL, intPosition - 1)
        intNextPosition = InStrRev(strSiteURL, "/")
        strSiteURL = Left(strRawURL, intNextPosition)
        Return strSiteURL
        Exit Function

    End If

    '----------------Case 3: /sitepages/ Modern URL
    intPosition = InStr(LCase(strRawURL), "/sitepages/")
    ' Also matches "/sitepages" with no slash after it, e.g. a URL ending at that segment.
    If intPosition = 0 Then
        intPosition = InStr(LCase(strRawURL), "/sitepages")
    End If
    If intPosition > 0 Then
        strSiteURL = Left(strRawURL, intPosition)
        Return strSiteURL
        Exit Function

    End If

    '--------------------Case 4 : Other URLs
    intPosition = InStrRev(LCase(strRawURL), ".aspx")
    ' Any other ".aspx" URL is cut after its last slash; a URL matching no rule is returned
    ' unchanged, and strListName keeps whatever the caller passed.
    If intPosition > 0 Then
        intPosition = InStrRev(LCase(strRawURL), "/")
        If intPosition > 0 Then
            strSiteURL = Left(strRawURL, intPosition)
            Return strSiteURL
            Exit Function
        End If

    End If

    '----------------

    Return strRawURL
    Exit Function

L0:
    subGlobalErrorHandler(err, Erl, "SharePoint.URLAndList", "")
End Function
''' <summary>
''' Gives the CAML opening element for an operator; it pairs with GetLogicalOperationSymbolClosing
''' for the same text, e.g. "&lt;=" gives "&lt;Leq&gt;" and "&lt;/Leq&gt;". Unknown operators give
''' "".
''' </summary>
Public Function GetLogicalOperationSymbolOpening(strLogicalOperator As String) As String
    GetLogicalOperationSymbolOpening = ""
    Select Case strLogicalOperator
        Case "<"
            GetLogicalOperationSymbolOpening = "<Lt>"
        Case ">"
            GetLogicalOperationSymbolOpening = "<Gt>"
        Case "="
            GetLogicalOperationSymbolOpening = "<Eq>"
        Case "<="
            GetLogicalOperationSymbolOpening = "<Leq>"
        Case ">="
            GetLogicalOperationSymbolOpening = "<Geq>"
        Case "<>"
            GetLogicalOperationSymbolOpening = "<Neq>"

        Case CONST_CONTAINS
            GetLogicalOperationSymbolOpening = "<Contains>"
        Case "IsNull"
            GetLogicalOperationSymbolOpening = "<IsNull>"
        Case "IsNotNull"
            GetLogicalOperationSymbolOpening = "<IsNotNull>"

    End Select
End Function
''' <summary>
''' Closing counterpart of GetLogicalOperationSymbolOpening; both must be called with the same
''' operator text for the element to be well formed.
''' </summary>
Public Function GetLogicalOperationSymbolClosing(strLogicalOperator As String) As String
    'AND, OR, <>, =, >=, <= , Contains

    GetLogicalOperationSymbolClosing = ""
    Select Case strLogicalOperator
        Case "<"
            GetLogicalOperationSymbolClosing = "</Lt>"
        Case ">"
            GetLogicalOperationSymbolClosing = "</Gt>"
        Case "="
            GetLogicalOperationSymbolClosing = "</Eq>"
        Case "<="
            GetLogicalOperationSymbolClosing = "</Leq>"
        Case ">="
            GetLogicalOperationSymbolClosing = "</Geq>"
        Case "<>"
            GetLogicalOperationSymbolClosing = "</Neq>"

        Case CONST_CONTAINS
            GetLogicalOperationSymbolClosing = "</Contains>"
        Case "IsNull"
            GetLogicalOperationSymbolClosing = "</IsNull>"
        Case "IsNotNull"
            GetLogicalOperationSymbolClosing = "</IsNotNull>"

    End Select
End Function
''' <summary>
''' Removes hexadecimal character-reference text that matches the pattern, ignoring case; other text
''' is returned as it is.
''' </summary>
Public Function StripIllegalXMLChars(ByVal Content As String) As String
    ' removes character references to characters that are not allowed in XML
    ' see http://www.w3.org/TR/REC-xml/#charsets
    Dim result As String = Content
    Dim Regex_String As String = String.Empty
    ' Matches "#x" followed by one of the listed hex forms, e.g. "#x7F" or "#xFFFE"; "#x85" is not
    ' matched because 5 is left out of the 8x range.
    Regex_String = "#x((10?|[2-F])FFF[EF]|FDD[0-9A-F]|7F|8[0-46-9A-F]|9[0-9A-F])"

    Dim Regex_Xml As New System.Text.RegularExpressions.Regex( _
        Regex_String, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    If (Regex_Xml.IsMatch(result)) Then
        Return Regex_Xml.Replace(result, String.Empty)
    End If
    Return result
End Function
''' <summary>
''' Removes every listed punctuation mark and all spaces, with no replacements, e.g. "Due Date
''' (UTC)" gives "DueDateUTC" and "Ref_No." gives "RefNo".
''' </summary>
Public Function GetSharePointFriendlyFieldName(ByVal strFieldName As String) As String
    Dim strResult As String
    strResult = strFieldName
    strResult = Replace(strResult, "(", "")
    strResult = Replace(strResult, "[", "")
    strResult = Replace(strResult, "~", "")
    strResult = Replace(strResult, "#", "")
    strResult = Replace(strResult, "%", "")
    strResult = Replace(strResult, "&", "")
    strResult = Replace(strResult, "*", "")
    strResult = Replace(strResult, "{", "")
    strResult = Replace(strResult, "}", "")
    strResult = Replace(strResult, "<", "")
    strResult = Replace(strResult, ">", "")
    strResult = Replace(strResult, "?", "")
    strResult = Replace(strResult, "/", "")
    strResult = Replace(strResult, "\", "")
    strResult = Replace(strResult, "+", "")
    strResult = Replace(strResult, "|", "")
    strResult = Replace(strResult, """", "")
    strResult = Replace(strResult, "]", "")
    strResult = Replace(strResult, ")", "")
    strResult = Replace(strResult, ":", "")
    strResult = Replace(strResult, ";", "")
    strResult = Replace(strResult, "!", "")
    strResult = Replace(strResult, "@", "")
    strResult = Replace(strResult, "$", "")
    strResult = Replace(strResult, "^", "")
    strResult = Replace(strResult, ",", "")
    strResult = Replace(strResult, ".", "")
    strResult = Replace(strResult, "-", "")
    strResult = Replace(strResult, "_", "")
    ' Spaces go last, so names such as "A - B" lose both the hyphen and the spaces around it.
    strResult = Replace(strResult, " ", "")


    Return strResult

End Function

''' <summary>
''' Suggests a list field name for an Outlook field; the space removal here is also done by
''' GetSharePointFriendlyFieldName, so the result is the same as calling that directly.
''' </summary>
Public Function GetCandidateSharePointFieldNameFromOutlookFieldName(ByVal OutlookFieldName As String) As String
    'List field names should not have spaces, open-closed parentheses, et all. So remove these for pre-populated List Fields
    On Error GoTo L0

    Dim strFieldName As String
    strFieldName = Replace(OutlookFieldName, " ", "")

    strFieldName = GetSharePointFriendlyFieldName(strFieldName)


    Return strFieldName

    Exit Function

L0:
    subGlobalErrorHandler(err, Erl, "mSharePointCodes.GetCandidateSharePointFieldNameFromOutlookFieldName", "")

End Function
Public Enum AutoCreateFieldsMode
    All
    UserChosenFields
End Enum
''' <summary>
''' Maps Outlook task, appointment and contact folders to the Tasks, Events and Contacts list types;
''' every other item type gets a custom GenericList.
''' </summary>
Public Function GetSharPointListTypeFromOutlookFolderType(OutlookItemType As Outlook.OlItemType) As enCreateListType
    On Error GoTo L0
    'olTaskItem, olAppointmentItem, olContactItem, olAnyItem
    Dim ListType As enCreateListType
    Select Case OutlookItemType
        Case Outlook.OlItemType.olTaskItem
            ListType = enCreateListType.Tasks
        Case Outlook.OlItemType.olAppointmentItem
            ListType = enCreateListType.Events
        Case Outlook.OlItemType.olContactItem
            ListType = enCreateListType.Contacts
        Case Else
            ListType = enCreateListType.GenericList
    End Select

    Return ListType
    Exit Function
L0:
    subGlobalErrorHandler(err, Erl, "mSharePointCodes.GetSharPointListTypeFromOutlookFolderType", "")
End Function

''' <summary>
''' Stored in AuthenticationMode and PreviousAuthenticationMode above.
''' </summary>
Public Enum SPAuthenticationMode
    Office365
    DefaultCredentials
    Forms
    NTLM
End Enum
End Module
