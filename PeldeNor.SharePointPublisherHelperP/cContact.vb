Imports Microsoft.SharePoint.Client


''' <summary>
''' Plain data holder for one contact. Every field is a public variable with no checks, so string
''' fields may hold Nothing. A new field also needs a matching Case in GetContactFieldValue, or
''' asking for it by name returns Nothing.
''' </summary>
Public Class cContact
    ''' <summary>
    ''' These first five fields have no Case in GetContactFieldValue. Asking for "SharePointUserID",
    ''' "FullName", "Email", "ContactNumber" or "Company" by name returns Nothing even when they are
    ''' set, so read them directly.
    ''' </summary>
    Public SharePointUserID As String
    ''' <summary>
    ''' FullName is stored on its own. Nothing in this class builds CompanyAndFullName,
    ''' FullNameAndCompany or the LastFirst fields from it, so changing FullName leaves those
    ''' combined strings as they were until a caller sets them too.
    ''' </summary>
    Public FullName As String
    ''' <summary>
    ''' Email and Email1Address are separate variables. GetContactFieldValue("Email") returns
    ''' Nothing, while GetContactFieldValue("Email1Address") returns whatever Email1Address holds,
    ''' so a caller reading by name sees only the numbered address fields.
    ''' </summary>
    Public Email As String
    Public ContactNumber As String
    ''' <summary>
    ''' Company has no Case but Companies does. For a contact with Company set and Companies left
    ''' unset, asking by name for "Company" and for "Companies" both return Nothing, even though one
    ''' of the two fields holds a value.
    ''' </summary>
    Public Company As String
    ''' <summary>
    ''' Account is the first field that GetContactFieldValue maps by name. From here to
    ''' YomiLastName, each field has a Case whose label is spelled exactly like the field, and the
    ''' Cases follow the same order as these declarations.
    ''' </summary>
    Public Account As String
    ''' <summary>
    ''' Date fields are value types. An unset one holds Date's default (1 January 0001, midnight)
    ''' rather than Nothing, so code that tests for "no date" must compare against that default.
    ''' </summary>
    Public Anniversary As Date
    ''' <summary>
    ''' The assistant fields are plain strings with no link to ManagerName or to any other contact.
    ''' They may hold an empty string or Nothing, and GetContactFieldValue passes either one through
    ''' unchanged.
    ''' </summary>
    Public AssistantName As String
    Public AssistantTelephoneNumber As String
    Public BillingInformation As String
    ''' <summary>
    ''' Birthday, like Anniversary, cannot be cleared to Nothing, because assigning Nothing to a
    ''' Date in VB sets it to the default value. A contact with no birthday and one born on 1
    ''' January 0001 therefore look the same.
    ''' </summary>
    Public Birthday As Date
    Public Body As String
    Public Business2TelephoneNumber As String
    ''' <summary>
    ''' BusinessAddress is held apart from its Street, City, State, PostalCode, Country and
    ''' PostOfficeBox parts. Nothing here joins the parts into it or splits it into them, so the
    ''' whole and the parts can disagree.
    ''' </summary>
    Public BusinessAddress As String
    Public BusinessAddressCity As String
    Public BusinessAddressCountry As String
    Public BusinessAddressPostalCode As String
    Public BusinessAddressPostOfficeBox As String
    Public BusinessAddressState As String
    Public BusinessAddressStreet As String
    ''' <summary>
    ''' BusinessCardLayoutXml is held only as text. Nothing in this class parses or checks it, so
    ''' whatever string is assigned is stored and later returned by name exactly as given.
    ''' </summary>
    Public BusinessCardLayoutXml As String
    Public BusinessCardType As String
    Public BusinessFaxNumber As String
    Public BusinessHomePage As String
    Public BusinessTelephoneNumber As String
    Public CallbackTelephoneNumber As String
    Public CarTelephoneNumber As String
    ''' <summary>
    ''' Categories is a single String. No code in this class splits it into parts, so any separator
    ''' convention belongs to the code that fills and reads it.
    ''' </summary>
    Public Categories As String
    Public Children As String
    Public Companies As String
    Public CompanyAndFullName As String
    Public CompanyLastFirstNoSpace As String
    Public CompanyLastFirstSpaceOnly As String
    Public CompanyMainTelephoneNumber As String
    Public ComputerNetworkName As String
    ''' <summary>
    ''' CreationTime is a Date while LastModificationTime is a String. Read by name, one comes back
    ''' as a boxed Date and the other as text or Nothing, so a caller comparing them must convert
    ''' one side first.
    ''' </summary>
    Public CreationTime As Date
    Public CustomerID As String
    Public Department As String
    ''' <summary>
    ''' Each of the three e-mail slots has four parallel fields: address, address type, display name
    ''' and entry ID. Nothing keeps a slot consistent, so Email2DisplayName may be set while
    ''' Email2Address is Nothing.
    ''' </summary>
    Public Email1Address As String
    Public Email1AddressType As String
    Public Email1DisplayName As String
    Public Email1EntryID As String
    Public Email2Address As String
    Public Email2AddressType As String
    Public Email2DisplayName As String
    Public Email2EntryID As String
    Public Email3Address As String
    Public Email3AddressType As String
    Public Email3DisplayName As String
    Public Email3EntryID As String
    ''' <summary>
    ''' EntryID and SharePointUserID are independent strings. Only EntryID can be read through
    ''' GetContactFieldValue.
    ''' </summary>
    Public EntryID As String
    Public FileAs As String
    Public FirstName As String
    Public FTPSite As String
    Public FullNameAndCompany As String
    Public GovernmentIDNumber As String
    Public Hobby As String
    Public Home2TelephoneNumber As String
    ''' <summary>
    ''' The Home group follows the same pattern as the Business address, and so do the Mailing and
    ''' Other groups below. Each group is seven independent strings, and each of them has its own
    ''' Case.
    ''' </summary>
    Public HomeAddress As String
    Public HomeAddressCity As String
    Public HomeAddressCountry As String
    Public HomeAddressPostalCode As String
    Public HomeAddressPostOfficeBox As String
    Public HomeAddressState As String
    Public HomeAddressStreet As String
    Public HomeFaxNumber As String
    Public HomeTelephoneNumber As String
    Public IMAddress As String
    Public Initials As String
    Public ISDNNumber As String
    Public JobTitle As String
    Public Language As String
    ''' <summary>
    ''' The LastFirst variants are stored values, not formatted on request. With LastName "Smith"
    ''' and FirstName "Ann", LastFirstNoSpace stays Nothing unless a caller assigns it.
    ''' </summary>
    Public LastFirstAndSuffix As String
    Public LastFirstNoSpace As String
    Public LastFirstNoSpaceAndSuffix As String
    Public LastFirstNoSpaceCompany As String
    Public LastFirstSpaceOnly As String
    Public LastFirstSpaceOnlyCompany As String
    ''' <summary>
    ''' Unlike CreationTime, this is held as a String. Asked for by name, it comes back as a String
    ''' or Nothing, never as a boxed Date.
    ''' </summary>
    Public LastModificationTime As String
    Public LastName As String
    Public LastNameAndFirstName As String
    Public MailingAddress As String
    Public MailingAddressCity As String
    Public MailingAddressCountry As String
    Public MailingAddressPostalCode As String
    Public MailingAddressPostOfficeBox As String
    Public MailingAddressState As String
    Public MailingAddressStreet As String
    Public ManagerName As String
    Public MessageClass As String
    Public MiddleName As String
    ''' <summary>
    ''' Mileage is a String, so a value such as "120 km" is kept as typed and returned by name as
    ''' text. No numeric parsing happens here.
    ''' </summary>
    Public Mileage As String
    Public MobileTelephoneNumber As String
    Public NetMeetingAlias As String
    Public NetMeetingServer As String
    Public NickName As String
    Public OfficeLocation As String
    Public OrganizationalIDNumber As String
    Public OtherAddress As String
    Public OtherAddressCity As String
    Public OtherAddressCountry As String
    Public OtherAddressPostalCode As String
    Public OtherAddressPostOfficeBox As String
    Public OtherAddressState As String
    Public OtherAddressStreet As String
    Public OtherFaxNumber As String
    Public OtherTelephoneNumber As String
    Public PagerNumber As String
    Public PersonalHomePage As String
    Public PrimaryTelephoneNumber As String
    Public Profession As String
    Public RadioTelephoneNumber As String
    Public ReferredBy As String
    Public Spouse As String
    Public Subject As String
    Public Suffix As String
    ''' <summary>
    ''' The three task dates share Anniversary's default rule. For a task with only TaskDueDate set,
    ''' TaskStartDate and TaskCompletedDate still return the default Date by name, not Nothing.
    ''' </summary>
    Public TaskCompletedDate As Date
    Public TaskDueDate As Date
    Public TaskStartDate As Date
    Public TaskSubject As String
    Public TelexNumber As String
    Public Title As String
    Public TTYTDDTelephoneNumber As String
    ''' <summary>
    ''' User1 through User4 are four free-form string slots. Each one has its own Case below and is
    ''' returned exactly as stored.
    ''' </summary>
    Public User1 As String
    Public User2 As String
    Public User3 As String
    Public User4 As String
    Public WebPage As String
    Public YomiCompanyName As String
    Public YomiFirstName As String
    Public YomiLastName As String

    ' Get Contact Field Value (By Field Name String)
    Public Function GetContactFieldValue(ByVal strField As String) As Object
        ' Returns the field named by strField as an Object. An unknown name or a Nothing name
        ' matches no Case and returns Nothing without raising an error.
        On Error GoTo ErrorHandler

        ' Starts as Nothing so that any name matching no Case yields a Nothing result.
        Dim objValue As Object = Nothing

        ' Matching is an exact text comparison under the file's Option Compare setting. With the
        ' default Binary setting, "firstname" does not match "FirstName", so callers must spell
        ' names exactly as these Case labels do.
        Select Case strField
            ' Every label is distinct, so at most one branch runs. The order of these Cases does
            ' not change the result; it only mirrors the declaration order above.
            Case "Account"
                objValue = Account
            Case "Anniversary"
                ' Date fields are boxed into the Object result, so for these names callers always
                ' get a Date, never Nothing.
                objValue = Anniversary
            Case "AssistantName"
                objValue = AssistantName
            Case "AssistantTelephoneNumber"
                objValue = AssistantTelephoneNumber
            Case "BillingInformation"
                objValue = BillingInformation
            Case "Birthday"
                ' For a contact whose Birthday was never assigned, this stores a boxed Date equal
                ' to Date.MinValue. A caller's IsNothing check on the result is therefore False,
                ' and only a comparison with that date shows the field is unset.
                objValue = Birthday
            Case "Body"
                objValue = Body
            Case "Business2TelephoneNumber"
                objValue = Business2TelephoneNumber
            Case "BusinessAddress"
                objValue = BusinessAddress
            Case "BusinessAddressCity"
                objValue = BusinessAddressCity
            Case "BusinessAddressCountry"
                objValue = BusinessAddressCountry
            Case "BusinessAddressPostalCode"
                objValue = BusinessAddressPostalCode
            Case "BusinessAddressPostOfficeBox"
                objValue = BusinessAddressPostOfficeBox
            Case "BusinessAddressState"
                objValue = BusinessAddressState
            Case "BusinessAddressStreet"
                objValue = BusinessAddressStreet
            Case "BusinessCardLayoutXml"
                objValue = BusinessCardLayoutXml
            Case "BusinessCardType"
                objValue = BusinessCardType
            Case "BusinessFaxNumber"
                objValue = BusinessFaxNumber
            Case "BusinessHomePage"
                objValue = BusinessHomePage
            Case "BusinessTelephoneNumber"
                objValue = BusinessTelephoneNumber
            Case "CallbackTelephoneNumber"
                objValue = CallbackTelephoneNumber
            Case "CarTelephoneNumber"
                objValue = CarTelephoneNumber
            Case "Categories"
                objValue = Categories
            Case "Children"
                objValue = Children
            Case "Companies"
                objValue = Companies
            Case "CompanyAndFullName"
                objValue = CompanyAndFullName
            Case "CompanyLastFirstNoSpace"
                objValue = CompanyLastFirstNoSpace
            Case "CompanyLastFirstSpaceOnly"
                objValue = CompanyLastFirstSpaceOnly
            Case "CompanyMainTelephoneNumber"
                objValue = CompanyMainTelephoneNumber
            Case "ComputerNetworkName"
                objValue = ComputerNetworkName
            Case "CreationTime"
                objValue = CreationTime
            Case "CustomerID"
                objValue = CustomerID
            Case "Department"
                objValue = Department
            Case "Email1Address"
                objValue = Email1Address
            Case "Email1AddressType"
                objValue = Email1AddressType
            Case "Email1DisplayName"
                objValue = Email1DisplayName
            Case "Email1EntryID"
                objValue = Email1EntryID
            Case "Email2Address"
                objValue = Email2Address
            Case "Email2AddressType"
                objValue = Email2AddressType
            Case "Email2DisplayName"
                objValue = Email2DisplayName
            Case "Email2EntryID"
                objValue = Email2EntryID
            Case "Email3Address"
                objValue = Email3Address
            Case "Email3AddressType"
                objValue = Email3AddressType
            Case "Email3DisplayName"
                objValue = Email3DisplayName
            Case "Email3EntryID"
                objValue = Email3EntryID
            Case "EntryID"
                objValue = EntryID
            Case "FileAs"
                objValue = FileAs
            Case "FirstName"
                ' FirstName can be read by name here, while FullName, which sits near it in
                ' meaning, has no Case and comes back as Nothing.
                objValue = FirstName
            Case "FTPSite"
                objValue = FTPSite
            Case "FullNameAndCompany"
                objValue = FullNameAndCompany
            Case "GovernmentIDNumber"
                objValue = GovernmentIDNumber
            Case "Hobby"
                objValue = Hobby
            Case "Home2TelephoneNumber"
                objValue = Home2TelephoneNumber
            Case "HomeAddress"
                objValue = HomeAddress
            Case "HomeAddressCity"
                objValue = HomeAddressCity
            Case "HomeAddressCountry"
                objValue = HomeAddressCountry
            Case "HomeAddressPostalCode"
                objValue = HomeAddressPostalCode
            Case "HomeAddressPostOfficeBox"
                objValue = HomeAddressPostOfficeBox
            Case "HomeAddressState"
                objValue = HomeAddressState
            Case "HomeAddressStreet"
                objValue = HomeAddressStreet
            Case "HomeFaxNumber"
                objValue = HomeFaxNumber
            Case "HomeTelephoneNumber"
                objValue = HomeTelephoneNumber
            Case "IMAddress"
                objValue = IMAddress
            Case "Initials"
                objValue = Initials
            Case "ISDNNumber"
                objValue = ISDNNumber
            Case "JobTitle"
                objValue = JobTitle
            Case "Language"
                objValue = Language
            Case "LastFirstAndSuffix"
                objValue = LastFirstAndSuffix
            Case "LastFirstNoSpace"
                objValue = LastFirstNoSpace
            Case "LastFirstNoSpaceAndSuffix"
                objValue = LastFirstNoSpaceAndSuffix
            Case "LastFirstNoSpaceCompany"
                objValue = LastFirstNoSpaceCompany
            Case "LastFirstSpaceOnly"
                objValue = LastFirstSpaceOnly
            Case "LastFirstSpaceOnlyCompany"
                objValue = LastFirstSpaceOnlyCompany
            Case "LastModificationTime"
                ' LastModificationTime goes into objValue as the String it holds, so this branch
                ' can yield Nothing while the CreationTime branch above cannot.
                objValue = LastModificationTime
            Case "LastName"
                objValue = LastName
            Case "LastNameAndFirstName"
                objValue = LastNameAndFirstName
            Case "MailingAddress"
                objValue = MailingAddress
            Case "MailingAddressCity"
                objValue = MailingAddressCity
            Case "MailingAddressCountry"
                objValue = MailingAddressCountry
            Case "MailingAddressPostalCode"
                objValue = MailingAddressPostalCode
            Case "MailingAddressPostOfficeBox"
                objValue = MailingAddressPostOfficeBox
            Case "MailingAddressState"
                objValue = MailingAddressState
            Case "MailingAddressStreet"
                objValue = MailingAddressStreet
            Case "ManagerName"
                objValue = ManagerName
            Case "MessageClass"
                objValue = MessageClass
            Case "MiddleName"
                objValue = MiddleName
            Case "Mileage"
                objValue = Mileage
            Case "MobileTelephoneNumber"
                objValue = MobileTelephoneNumber
            Case "NetMeetingAlias"
                objValue = NetMeetingAlias
            Case "NetMeetingServer"
                objValue = NetMeetingServer
            Case "NickName"
                objValue = NickName
            Case "OfficeLocation"
                objValue = OfficeLocation
            Case "OrganizationalIDNumber"
                objValue = OrganizationalIDNumber
            Case "OtherAddress"
                objValue = OtherAddress
            Case "OtherAddressCity"
                objValue = OtherAddressCity
            Case "OtherAddressCountry"
                objValue = OtherAddressCountry
            Case "OtherAddressPostalCode"
                objValue = OtherAddressPostalCode
            Case "OtherAddressPostOfficeBox"
                objValue = OtherAddressPostOfficeBox
            Case "OtherAddressState"
                objValue = OtherAddressState
            Case "OtherAddressStreet"
                objValue = OtherAddressStreet
            Case "OtherFaxNumber"
                objValue = OtherFaxNumber
            Case "OtherTelephoneNumber"
                objValue = OtherTelephoneNumber
            Case "PagerNumber"
                objValue = PagerNumber
            Case "PersonalHomePage"
                objValue = PersonalHomePage
            Case "PrimaryTelephoneNumber"
                objValue = PrimaryTelephoneNumber
            Case "Profession"
                objValue = Profession
            Case "RadioTelephoneNumber"
                objValue = RadioTelephoneNumber
            Case "ReferredBy"
                objValue = ReferredBy
            Case "Spouse"
                objValue = Spouse
            Case "Subject"
                objValue = Subject
            Case "Suffix"
                objValue = Suffix
            Case "TaskCompletedDate"
                objValue = TaskCompletedDate
            Case "TaskDueDate"
                objValue = TaskDueDate
            Case "TaskStartDate"
                objValue = TaskStartDate
            Case "TaskSubject"
                objValue = TaskSubject
            Case "TelexNumber"
                objValue = TelexNumber
            Case "Title"
                objValue = Title
            Case "TTYTDDTelephoneNumber"
                objValue = TTYTDDTelephoneNumber
            Case "User1"
                ' Each numbered User slot maps to its own field. A name such as "User5" matches no
                ' Case and falls through to the Nothing set before the Select.
                objValue = User1
            Case "User2"
                objValue = User2
            Case "User3"
                objValue = User3
            Case "User4"
                objValue = User4
            Case "WebPage"
                objValue = WebPage
            Case "YomiCompanyName"
                objValue = YomiCompanyName
            Case "YomiFirstName"
                objValue = YomiFirstName
            Case "YomiLastName"
                ' This is the final branch. After End Select, objValue holds either the field
                ' picked by name or the Nothing it started with.
                objValue = YomiLastName
        End Select

        ' The Exit Function that follows stops the normal path from running on into ErrorHandler,
        ' which would otherwise report an error that never happened.
        GetContactFieldValue = objValue

12:     Exit Function
ErrorHandler:
13:     Call subGlobalErrorHandler(Err, Erl, "Contact.GetContactFieldValue", "")
        ' The error is handled here and not raised again. The caller receives Nothing, the same
        ' result as for an unknown field name, and cannot tell the two cases apart.
        Exit Function
    End Function


End Class
