''' <summary>
''' Turns one address-book entry into a cContact record, choosing one of two read paths by the
''' entry's Type. Entries of type "EX" go through GetSMTPAddressFromEX, and the property tags are
''' read only when the record it hands back has no Email. Any other entry is read through the object
''' its GetContact returns, one property at a time. Both paths set Email to the first non-blank
''' trimmed value from an ordered list of three sources. Nearly every read runs under On Error
''' Resume Next, so a value that cannot be read is skipped rather than ending the copy, and the
''' error handler covers only the setup before that point.
''' </summary>
Public Module mRedemption

#Region "Email"

    ''' <summary>
    ''' Builds a cContact from an address-book entry. For a Nothing entry, it returns the empty
    ''' cContact created below.
    ''' </summary>
    Private Function GetContactInfoFromGALUser(ByVal objAddressEntry As Object) As cContact

        ' The only statements this handler covers are the two declarations below. If constructing
        ' the empty cContact fails, control reaches ErrorHandler with oContactInfo still Nothing,
        ' and the function returns Nothing.
        On Error GoTo ErrorHandler

        ' Declared at function scope, not inside the branch that sets it, so the exit block can
        ' clear it whichever path ran, including the path that never assigns it.
        Dim objContact As Object = Nothing
        ' Created before any branch, so a Nothing entry, or a non-EX entry whose GetContact gives
        ' Nothing, returns this record with its initial values. In the EX branch this instance is
        ' replaced when GetSMTPAddressFromEX succeeds. If that call fails, its error is skipped
        ' and this instance is kept.
        Dim oContactInfo As New cContact

        ' From here every failed read is skipped and the next line runs, so a property the entry
        ' lacks leaves that member at its prior value instead of stopping the copy. This replaces
        ' the handler set above, so failures after this point do not reach ErrorHandler.
        On Error Resume Next
        ' Type, Fields and GetContact are late-bound calls on an Object. A member the entry does
        ' not have raises a run-time error, which Resume Next skips, and execution moves on to the
        ' next statement.
        If Not objAddressEntry Is Nothing Then

            ' Only entries of type "EX" are read through property tags. Every other type is
            ' treated as a personal contact and read through GetContact.
            If objAddressEntry.Type = "EX" Then

                'handle Exchange User

                oContactInfo = GetSMTPAddressFromEX(objAddressEntry)

                ' Every member assignment below writes into the record GetSMTPAddressFromEX
                ' returned, not into the instance created at the top. Members this branch does not
                ' assign, such as FirstName, LastName, EntryID, Categories and the Email2 and
                ' Email3 sets, keep whatever that call left in them.
                With oContactInfo

                    ' The property-tag reads below run only when the returned record has no Email.
                    ' If it already has one, the record is returned as it came back, with none of
                    ' these fields filled here.
                    If .Email = "" Then

                        ' In this branch the display name comes from the entry itself, and it is
                        ' set only when no Email came back.
                        .FullName = objAddressEntry.Name
                        ' The address falls back through three tags in order, and the first one
                        ' that is non-blank after Trim wins. Only Email is trimmed; every other
                        ' field is copied as read.
                        .Email = Trim(objAddressEntry.Fields(PR_SMTP_ADDRESS_A))

                        If .Email = "" Then
                            ' This second read runs only when the first tag gave a blank or
                            ' failed, so an entry that has the first tag never has this one read.
                            .Email = Trim(objAddressEntry.Fields(&H800F101E))
                            If .Email = "" Then
                                ' This is the last fallback. If all three tags are blank or fail,
                                ' Email stays "" and the record is returned with an empty address.
                                .Email = Trim(objAddressEntry.Fields(&HC1F001E))
                            End If
                        End If


                        ' These reads run whether or not the fallback above found an address. A
                        ' record whose Email stays blank still gets every field below that the
                        ' entry can supply.
                        .Company = objAddressEntry.Fields(PR_COMPANY_NAME_A)
                        .Account = objAddressEntry.Fields(&H3A00001E)
                        ' Anniversary and Birthday are assigned exactly as the tag read returns
                        ' them, with no check or conversion done here. If the assignment raises an
                        ' error, Resume Next leaves each one at its prior value.
                        .Anniversary = objAddressEntry.Fields(&H3A410040)
                        .AssistantName = objAddressEntry.Fields(&H3A30001E)
                        .AssistantTelephoneNumber = objAddressEntry.Fields(&H3A2E001E)
                        .Birthday = objAddressEntry.Fields(&H3A420040)
                        .Body = objAddressEntry.Fields(&H1000001E)

                        ' Each business-address part is read from its own tag. No combined
                        ' BusinessAddress value is built in this branch, so that member is left as
                        ' GetSMTPAddressFromEX set it.
                        .BusinessAddressCity = objAddressEntry.Fields(&H3A27001E)
                        .BusinessAddressCountry = objAddressEntry.Fields(&H3A26001E)
                        .BusinessAddressPostalCode = objAddressEntry.Fields(&H3A2A001E)
                        .BusinessAddressPostOfficeBox = objAddressEntry.Fields(&H3A2B001E)
                        .BusinessAddressState = objAddressEntry.Fields(&H3A28001E)
                        .BusinessAddressStreet = objAddressEntry.Fields(&H3A29001E)

                        .BusinessFaxNumber = objAddressEntry.Fields(&H3A24001E)
                        .BusinessHomePage = objAddressEntry.Fields(&H3A51001E)
                        .BusinessTelephoneNumber = objAddressEntry.Fields(PR_BUSINESS_TELEPHONE_NUMBER_A)
                        .Business2TelephoneNumber = objAddressEntry.Fields(PR_BUSINESS2_TELEPHONE_NUMBER_A)

                        .CallbackTelephoneNumber = objAddressEntry.Fields(&H3A02001E)
                        .CarTelephoneNumber = objAddressEntry.Fields(&H3A1E001E)

                        .Children = objAddressEntry.Fields(&H3A58101E)
                        .CompanyMainTelephoneNumber = objAddressEntry.Fields(&H3A57001E)
                        .ComputerNetworkName = objAddressEntry.Fields(&H3A49001E)
                        ' CreationTime and LastModificationTime come from the address entry's own
                        ' tags. In the contact branch they come from the contact object instead,
                        ' so the same member can describe different objects depending on the path.
                        .CreationTime = objAddressEntry.Fields(&H30070040)
                        .CustomerID = objAddressEntry.Fields(&H3A4A001E)
                        .Department = objAddressEntry.Fields(&H3A18001E)

                        ' Only the Email1 set is filled in this branch, and Email1Address is
                        ' stored untrimmed, so it can differ from Email, which was trimmed and may
                        ' have come from a different tag.
                        .Email1Address = objAddressEntry.Fields(&H3003001E)
                        .Email1AddressType = objAddressEntry.Fields(&H3002001E)
                        .Email1DisplayName = objAddressEntry.Fields(&H39FF001E)

                        .FTPSite = objAddressEntry.Fields(&H3A4C001E)
                        .GovernmentIDNumber = objAddressEntry.Fields(&H3A07001E)

                        .Hobby = objAddressEntry.Fields(&H3A43001E)
                        .Home2TelephoneNumber = objAddressEntry.Fields(&H3A2F001E)

                        .HomeAddressCity = objAddressEntry.Fields(&H3A59001E)
                        .HomeAddressCountry = objAddressEntry.Fields(&H3A5A001E)
                        .HomeAddressPostalCode = objAddressEntry.Fields(&H3A5B001E)
                        .HomeAddressPostOfficeBox = objAddressEntry.Fields(&H3A5E001E)
                        .HomeAddressState = objAddressEntry.Fields(&H3A5C001E)
                        .HomeAddressStreet = objAddressEntry.Fields(&H3A5D001E)

                        .HomeFaxNumber = objAddressEntry.Fields(&H3A25001E)
                        .HomeTelephoneNumber = objAddressEntry.Fields(PR_HOME_TELEPHONE_NUMBER_A)

                        .Initials = objAddressEntry.Fields(&H3A0A001E)
                        .ISDNNumber = objAddressEntry.Fields(&H3A2D001E)

                        .JobTitle = objAddressEntry.Fields(&H3A17001E)
                        ' Language is assigned straight from its tag with no mapping. Whatever the
                        ' tag holds is stored as is.
                        .Language = objAddressEntry.Fields(&H81780003)
                        .LastModificationTime = objAddressEntry.Fields(&H30080040)

                        .MailingAddress = objAddressEntry.Fields(&H3A15001E)
                        ' This reads the same tag as BusinessAddressPostalCode, so the two fields
                        ' hold the same value.
                        .MailingAddressPostalCode = objAddressEntry.Fields(&H3A2A001E)
                        .ManagerName = objAddressEntry.Fields(&H3A4E001E)
                        .MessageClass = objAddressEntry.Fields(&H1A001E)

                        .MiddleName = objAddressEntry.Fields(&H3A44001E)
                        .MobileTelephoneNumber = objAddressEntry.Fields(PR_MOBILE_TELEPHONE_NUMBER_A)

                        .NickName = objAddressEntry.Fields(&H3A4F001E)

                        .OfficeLocation = objAddressEntry.Fields(&H3A19001E)
                        .OrganizationalIDNumber = objAddressEntry.Fields(&H3A10001E)

                        .OtherAddressCity = objAddressEntry.Fields(&H3A5F001E)
                        .OtherAddressCountry = objAddressEntry.Fields(&H3A60001E)
                        .OtherAddressPostalCode = objAddressEntry.Fields(&H3A61001E)
                        .OtherAddressPostOfficeBox = objAddressEntry.Fields(&H3A64001E)
                        .OtherAddressState = objAddressEntry.Fields(&H3A62001E)
                        .OtherAddressStreet = objAddressEntry.Fields(&H3A63001E)

                        .OtherTelephoneNumber = objAddressEntry.Fields(&H3A1F001E)
                        .PagerNumber = objAddressEntry.Fields(&H3A21001E)

                        .PersonalHomePage = objAddressEntry.Fields(&H3A50001E)
                        .PrimaryTelephoneNumber = objAddressEntry.Fields(PR_PRIMARY_TELEPHONE_NUMBER_A)
                        .Profession = objAddressEntry.Fields(&H3A46001E)

                        .RadioTelephoneNumber = objAddressEntry.Fields(&H3A1D001E)
                        .ReferredBy = objAddressEntry.Fields(&H3A47001E)

                        .Spouse = objAddressEntry.Fields(&H3A48001E)

                        ' Subject is read from the entry like any other field and is not derived
                        ' from FullName or Email.
                        .Subject = objAddressEntry.Fields(&H37001E)

                        ' Suffix is read on its own. No combined name forms, such as those copied
                        ' in the contact branch, are built here.
                        .Suffix = objAddressEntry.Fields(&H8C44001E)


                        .TelexNumber = objAddressEntry.Fields(&H3A2C001E)
                        ' This reads the same tag as JobTitle, so Title and JobTitle hold the same
                        ' value.
                        .Title = objAddressEntry.Fields(&H3A17001E)

                        .TTYTDDTelephoneNumber = objAddressEntry.Fields(&H3A4B001E)

                    End If

                End With

            Else
                'handle smtp user
                objContact = objAddressEntry.GetContact

                ' If the entry has no contact behind it, nothing is copied and the record stays as
                ' it was created.
                If objContact IsNot Nothing Then
                    ' This record is the instance created at the top, so any member the contact
                    ' cannot supply stays at cContact's initial value.
                    With oContactInfo

                        ' The three contact addresses are tried in order, and the first non-blank
                        ' one after Trim becomes Email. Email1Address to Email3Address are also
                        ' copied below untrimmed, so they can differ from Email by surrounding
                        ' spaces.
                        .Email = Trim(objContact.Email1Address)

                        If .Email = "" Then
                            .Email = Trim(objContact.Email2Address)
                        End If

                        ' If all three contact addresses are blank, Email ends as "". The caller
                        ' gets a record with a name and other details but no address.
                        If .Email = "" Then
                            .Email = Trim(objContact.Email3Address)
                        End If

                        ' FullName is taken after the Email fallback. It is filled even when all
                        ' three addresses are blank.
                        .FullName = objContact.FullName
                        ' The contact's CompanyName feeds the record's Company member, so the two
                        ' sides use different names for the same value.
                        .Company = objContact.CompanyName
                        .Account = objContact.Account
                        .Anniversary = objContact.Anniversary
                        .AssistantName = objContact.AssistantName
                        .AssistantTelephoneNumber = objContact.AssistantTelephoneNumber
                        ' BillingInformation is filled only in this branch. An EX entry never sets
                        ' it here.
                        .BillingInformation = objContact.BillingInformation
                        .Birthday = objContact.Birthday
                        .Body = objContact.Body

                        .Business2TelephoneNumber = objContact.Business2TelephoneNumber
                        ' Both the whole BusinessAddress and its separate parts are copied as the
                        ' contact holds them. Nothing here checks that the whole agrees with the
                        ' parts.
                        .BusinessAddress = objContact.BusinessAddress
                        .BusinessAddressCity = objContact.BusinessAddressCity
                        .BusinessAddressCountry = objContact.BusinessAddressCountry
                        .BusinessAddressPostalCode = objContact.BusinessAddressPostalCode
                        .BusinessAddressPostOfficeBox = objContact.BusinessAddressPostOfficeBox
                        .BusinessAddressState = objContact.BusinessAddressState
                        .BusinessAddressStreet = objContact.BusinessAddressStreet
                        .BusinessCardLayoutXml = objContact.BusinessCardLayoutXml
                        .BusinessCardType = objContact.BusinessCardType
                        .BusinessFaxNumber = objContact.BusinessFaxNumber
                        .BusinessHomePage = objContact.BusinessHomePage
                        .BusinessTelephoneNumber = objContact.BusinessTelephoneNumber

                        .CallbackTelephoneNumber = objContact.CallbackTelephoneNumber
                        .CarTelephoneNumber = objContact.CarTelephoneNumber
                        ' Categories is copied as a single value, as the contact returns it, and
                        ' is not split or parsed.
                        .Categories = objContact.Categories
                        .Children = objContact.Children
                        .Companies = objContact.Companies
                        .CompanyAndFullName = objContact.CompanyAndFullName
                        .CompanyLastFirstNoSpace = objContact.CompanyLastFirstNoSpace
                        .CompanyLastFirstSpaceOnly = objContact.CompanyLastFirstSpaceOnly
                        .CompanyMainTelephoneNumber = objContact.CompanyMainTelephoneNumber
                        .ComputerNetworkName = objContact.ComputerNetworkName
                        .CreationTime = objContact.CreationTime
                        .CustomerID = objContact.CustomerID
                        .Department = objContact.Department
                        .Email1Address = objContact.Email1Address
                        .Email1AddressType = objContact.Email1AddressType
                        .Email1DisplayName = objContact.Email1DisplayName
                        .Email1EntryID = objContact.Email1EntryID
                        .Email2Address = objContact.Email2Address
                        .Email2AddressType = objContact.Email2AddressType
                        .Email2DisplayName = objContact.Email2DisplayName
                        .Email2EntryID = objContact.Email2EntryID
                        .Email3Address = objContact.Email3Address
                        .Email3AddressType = objContact.Email3AddressType
                        .Email3DisplayName = objContact.Email3DisplayName
                        .Email3EntryID = objContact.Email3EntryID

                        ' EntryID is taken from the contact object, not from the address entry
                        ' passed in.
                        .EntryID = objContact.EntryID
                        .FileAs = objContact.FileAs
                        .FirstName = objContact.FirstName
                        .FTPSite = objContact.FTPSite
                        .FullNameAndCompany = objContact.FullNameAndCompany

                        .GovernmentIDNumber = objContact.GovernmentIDNumber

                        .Hobby = objContact.Hobby
                        .Home2TelephoneNumber = objContact.Home2TelephoneNumber
                        .HomeAddress = objContact.HomeAddress
                        .HomeAddressCity = objContact.HomeAddressCity
                        .HomeAddressCountry = objContact.HomeAddressCountry
                        .HomeAddressPostalCode = objContact.HomeAddressPostalCode
                        .HomeAddressPostOfficeBox = objContact.HomeAddressPostOfficeBox
                        .HomeAddressState = objContact.HomeAddressState
                        .HomeAddressStreet = objContact.HomeAddressStreet
                        .HomeFaxNumber = objContact.HomeFaxNumber
                        .HomeTelephoneNumber = objContact.HomeTelephoneNumber

                        .IMAddress = objContact.IMAddress
                        .Initials = objContact.Initials
                        .ISDNNumber = objContact.ISDNNumber

                        .JobTitle = objContact.JobTitle

                        .Language = objContact.Language
                        ' These combined name forms are copied as the contact already presents
                        ' them. Nothing here builds them from FirstName, LastName or Suffix, so
                        ' they are not recomputed if those parts change later.
                        .LastFirstAndSuffix = objContact.LastFirstAndSuffix
                        .LastFirstNoSpace = objContact.LastFirstNoSpace
                        .LastFirstNoSpaceAndSuffix = objContact.LastFirstNoSpaceAndSuffix
                        .LastFirstNoSpaceCompany = objContact.LastFirstNoSpaceCompany
                        .LastFirstSpaceOnly = objContact.LastFirstSpaceOnly
                        .LastFirstSpaceOnlyCompany = objContact.LastFirstSpaceOnlyCompany
                        .LastModificationTime = objContact.LastModificationTime
                        .LastName = objContact.LastName
                        .LastNameAndFirstName = objContact.LastNameAndFirstName
                        .MailingAddress = objContact.MailingAddress
                        .MailingAddressCity = objContact.MailingAddressCity
                        .MailingAddressCountry = objContact.MailingAddressCountry
                        .MailingAddressPostalCode = objContact.MailingAddressPostalCode
                        .MailingAddressPostOfficeBox = objContact.MailingAddressPostOfficeBox
                        .MailingAddressState = objContact.MailingAddressState
                        .MailingAddressStreet = objContact.MailingAddressStreet

                        .ManagerName = objContact.ManagerName
                        .MessageClass = objContact.MessageClass
                        .MiddleName = objContact.MiddleName
                        .Mileage = objContact.Mileage
                        .MobileTelephoneNumber = objContact.MobileTelephoneNumber

                        .NetMeetingAlias = objContact.NetMeetingAlias
                        .NetMeetingServer = objContact.NetMeetingServer
                        .NickName = objContact.NickName

                        .OfficeLocation = objContact.OfficeLocation
                        .OrganizationalIDNumber = objContact.OrganizationalIDNumber
                        .OtherAddress = objContact.OtherAddress
                        .OtherAddressCity = objContact.OtherAddressCity
                        .OtherAddressCountry = objContact.OtherAddressCountry
                        .OtherAddressPostalCode = objContact.OtherAddressPostalCode
                        .OtherAddressPostOfficeBox = objContact.OtherAddressPostOfficeBox
                        .OtherAddressState = objContact.OtherAddressState
                        .OtherAddressStreet = objContact.OtherAddressStreet
                        .OtherFaxNumber = objContact.OtherFaxNumber
                        .OtherTelephoneNumber = objContact.OtherTelephoneNumber

                        .PagerNumber = objContact.PagerNumber
                        .PersonalHomePage = objContact.PersonalHomePage
                        .PrimaryTelephoneNumber = objContact.PrimaryTelephoneNumber
                        .Profession = objContact.Profession

                        .RadioTelephoneNumber = objContact.RadioTelephoneNumber
                        .ReferredBy = objContact.ReferredBy

                        .Spouse = objContact.Spouse
                        .Subject = objContact.Subject
                        .Suffix = objContact.Suffix

                        ' The task fields are copied like the others. For a contact that has no
                        ' values in them, the record gets whatever the contact returns, or keeps
                        ' its initial values if the read fails.
                        .TaskCompletedDate = objContact.TaskCompletedDate
                        .TaskDueDate = objContact.TaskDueDate
                        .TaskStartDate = objContact.TaskStartDate
                        .TaskSubject = objContact.TaskSubject
                        .TelexNumber = objContact.TelexNumber
                        .Title = objContact.Title
                        .TTYTDDTelephoneNumber = objContact.TTYTDDTelephoneNumber
                        ' User1 to User4 are copied one to one in order, with no transformation.
                        .User1 = objContact.User1
                        .User2 = objContact.User2
                        .User3 = objContact.User3
                        .User4 = objContact.User4
                        .WebPage = objContact.WebPage
                        .YomiCompanyName = objContact.YomiCompanyName
                        .YomiFirstName = objContact.YomiFirstName
                        .YomiLastName = objContact.YomiLastName

                    End With
                End If


            End If
        End If
        ' Clears any error left by the last skipped read, so the caller does not see a leftover
        ' Err state from a field that was simply absent.
        Err.Clear()
' This block is reached in two ways: by falling through after Err.Clear, or by the Resume from
' ErrorHandler. Both paths clear the locals and return the record.
ErrorHandlerExit:

        ' These parameters are passed ByVal, so this clears only the local references. The
        ' caller's reference to the entry is not affected.
        objAddressEntry = Nothing
        ' Clearing objContact drops the reference to the contact object here rather than leaving
        ' it until the function ends. It is Nothing on the EX path and on the Nothing-entry path.
        objContact = Nothing
        ' On the EX path this is the object GetSMTPAddressFromEX returned, or the starting
        ' instance if that call failed. On every other path it is the starting instance, possibly
        ' filled from the contact.
        Return oContactInfo

        Exit Function

' Only errors raised while the GoTo handler is active arrive here, which means only failures in
' the setup before On Error Resume Next. Field reads never reach this label.
ErrorHandler:
        ' Reports through the shared handler, then resumes at the exit block, so the function
        ' still returns whatever oContactInfo holds at that point.
        subGlobalErrorHandler(Err, Erl, "modImportUsers.GetContactInfoFromGALUser", "")
        ' Resume clears the pending error and continues at the exit block, so the caller gets the
        ' return value with no error raised to it.
        Resume ErrorHandlerExit

    End Function

#End Region


End Module
