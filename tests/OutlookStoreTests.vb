Imports Microsoft.Office.Interop
Imports PeldeNor.SharePointPublisherHelperP

''' <summary>
''' The mailbox store as the add-in reaches it through Outlook's object model and the processor
''' through Redemption, whose objects cAMTLibLoader makes.
''' </summary>
Public Class OutlookStoreTests

    ''' <summary>Starts Outlook as the add-in's host does and sets the helper's globals as each part starts.</summary>
    Private Shared Sub StartOutlook(blnAddin As Boolean)
        oua = New Outlook.Application
        ounCurrNameSpace = oua.GetNamespace("MAPI")
        mVariables.blnAddinMode = blnAddin
        ' Both are cleared so that funcStartRedemption starts them again after blnAddinMode has
        ' changed.
        objRdoSession = Nothing
        objRedemption = Nothing
        Assert.True(funcStartRedemption())
    End Sub

    ''' <summary>
    ''' Runs once as the processor (False) and once as the add-in (True); both must see the same
    ''' items.
    ''' </summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub ProcessorAndAddinReachTheSameItemsOfAStoreMadeByHand(blnAddin As Boolean)
        Using objDialogs As New Dialogs()
            ' The store directory under the reset root is laid out as folders, so
            ' store\Inbox\Projects appears as \\Mailbox\Inbox\Projects.
            Dim strFolder As String = IO.Path.Combine(TestEnvironment.Reset(), "store", "Inbox", "Projects")
            IO.Directory.CreateDirectory(IO.Path.Combine(strFolder, "plan.files"))
            ' The item file holds "Name: value" header lines, a blank line, then the body; the
            ' sibling ".files" directory holds its attachments.
            IO.File.WriteAllText(IO.Path.Combine(strFolder, "plan.item"), "MessageClass: IPM.Note" & vbLf & "Subject: Plan" & vbLf & "SenderEmailAddress: ann@example.com" & vbLf &
                                 "To: Bob <bob@example.com>; carol@example.com" & vbLf & "User.SharePointList: Tasks" & vbLf & vbLf & "Line one" & vbLf & "Line two")
            IO.File.WriteAllText(IO.Path.Combine(strFolder, "plan.files", "notes.txt"), "notes")
            StartOutlook(blnAddin)
            Dim oufFolder As Outlook.MAPIFolder = funcFolderFromPath("\\Mailbox\Inbox\Projects")
            ' Items is indexed from 1.
            Dim ouiItem As Object = oufFolder.Items(1)

            Assert.True(StartRdoSession())
            Dim objFolder As Object = objRdoSession.GetFolderFromID(oufFolder.EntryID, oufFolder.StoreID)
            ' Opening the folder by ID and by path must give the same folder.
            Assert.Equal(objFolder.EntryID, funcFolderFromPathRDO(oufFolder.FolderPath).EntryID)
            Assert.Equal(1, objFolder.Items.Count)
            Dim objItem As Object = objRdoSession.GetMessageFromID(ouiItem.EntryID, oufFolder.StoreID)
            Assert.Equal("Plan", objItem.Subject)
            ' Body lines separated by LF in the file are read back with CR/LF.
            Assert.Equal("Line one" & vbCrLf & "Line two", objItem.Body)
            Assert.Equal(ouiItem.Body, objItem.Body)
            ' The "User." header becomes a user property, read here without the prefix.
            Assert.Equal("Tasks", GetFieldValueFromItemRDO(objItem, "SharePointList"))

            Dim strValue As Object = ""
            Assert.True(GetSafeFieldValue(objItem, "Recipients", strValue))
            ' Recipients come back as addresses only, joined by ";" with no spaces; the display
            ' name "Bob" is dropped.
            Assert.Equal("bob@example.com;carol@example.com", strValue)
            Assert.True(GetSafeFieldValue(objItem, "SenderEmailAddress", strValue))
            Assert.Equal("ann@example.com", strValue)

            ' Team settings are set before copying, since CopyAttachmentsToTicket runs against
            ' objTeamSettings.
            objTeamSettings = New cGlobalSettings With {.intRetainAttachmentsInSharePoint = -1}
            Dim dicAttachments As New Dictionary(Of String, cNameValuePair)
            CopyAttachmentsToTicket(objItem, dicAttachments, False)
            ' Size 5 is the length of "notes", and FieldValue is the path of the copied file.
            Assert.Equal(5, dicAttachments("notes.txt").Size)
            Assert.Equal("notes", IO.File.ReadAllText(dicAttachments("notes.txt").FieldValue))
            Assert.Empty(objDialogs.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub UserPropertyWrittenThroughOutlookIsReadThroughMAPIUtilsAndRDO()
        Using objDialogs As New Dialogs()
            TestEnvironment.Reset()
            StartOutlook(True)
            Dim ouiItem As Object = ounCurrNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Items.Add("IPM.Note")
            Dim oupProperties As Outlook.UserProperties = ouiItem.UserProperties
            subSetUserDefinedFieldValue(oupProperties, "SharePointItemID", "42")
            ' The date is stored with VariantType.Date so that it reads back as a date.
            subSetUserDefinedFieldValue(oupProperties, "SharePointPublished", #5/6/2024 7:08:09 AM#, VariantType.Date)
            ouiItem.Save()

            Assert.Equal("42", GetFieldValueFromItem(ouiItem, "SharePointItemID"))
            Assert.Equal(#5/6/2024 7:08:09 AM#, GetFieldValueFromItem(ouiItem, "SharePointPublished", vbDate))
            ' A property that was never set reads as "" when read as text.
            Assert.Equal("", GetFieldValueFromItem(ouiItem, "SharePointSite"))

            ' Restarted in processor mode to read the saved item through RDO.
            StartOutlook(False)
            Assert.True(StartRdoSession())
            Dim objItem As Object = objRdoSession.GetMessageFromID(ouiItem.EntryID, ouiItem.Parent.StoreID)
            Assert.Equal("42", GetFieldValueFromItemRDO(objItem, "SharePointItemID"))
            Assert.Equal(#5/6/2024 7:08:09 AM#, GetFieldValueFromItemRDO(objItem, "SharePointPublished", VariantType.Date))
            ' The missing property read as Integer gives 0.
            Assert.Equal(0, GetFieldValueFromItemRDO(objItem, "SharePointSite", VariantType.Integer))
            Assert.Empty(objDialogs.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub SafeBodyOfAnOutlookItemIsItsHtmlElseItsText()
        Using objDialogs As New Dialogs()
            TestEnvironment.Reset()
            StartOutlook(True)
            Dim ouiItem As Object = oua.CreateItem(Outlook.OlItemType.olMailItem)
            ouiItem.Body = "plain"
            ouiItem.HTMLBody = "<p>rich</p>"
            Assert.Equal("<p>rich</p>", GetSafeBodyFromOutlookItem(ouiItem))
            ' True asks for the plain text even though HTML is present.
            Assert.Equal("plain", GetSafeBodyFromOutlookItem(ouiItem, True))
            ouiItem.MessageClass = "IPM.Sharing"
            ' An IPM.Sharing item yields an empty body.
            Assert.Equal("", GetSafeBodyFromOutlookItem(ouiItem))
            Assert.Empty(objDialogs.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub FolderAndUserChosenInTheChoosersComeBackToTheSettings()
        TestEnvironment.Reset()
        StartOutlook(True)
        ' A saved contact gives the user chooser an entry to offer.
        With oua.CreateItem(Outlook.OlItemType.olContactItem)
            .FullName = "Dora Dean"
            .Email1Address = "dora@example.com"
            .CompanyName = "Dean Ltd"
            .Save()
        End With
        Dim lstOffered As New List(Of String)
        Dim fncFirst = Function(frm As System.Windows.Forms.Form)
                           Dim lstChoices = frm.Controls.OfType(Of System.Windows.Forms.ListBox)().Single()
                           lstOffered.AddRange(lstChoices.Items.Cast(Of String))
                           ' Each chooser is answered with its first entry, and every entry
                           ' offered is recorded in order.
                           lstChoices.SelectedIndex = 0
                           Return System.Windows.Forms.DialogResult.OK
                       End Function

        Using New Dialogs(fncFirst)
            Assert.Equal("\\Mailbox\Calendar", PickOutlookFolder(Nothing, 1).FolderPath)
            Dim objContact As cContact = GetUsersFromGAL_RDO(True)
            Assert.Equal("dora@example.com", objContact.Email)
            Assert.Equal("Dean Ltd", objContact.Company)
        End Using
        ' Shows the order of the offers: the folder chooser ran first, then the user chooser.
        Assert.Equal({"\\Mailbox\Calendar", "Dora Dean <dora@example.com>"}, lstOffered)
        Using New Dialogs()
            ' Without a handler choosing an entry, the folder picker returns Nothing.
            Assert.Null(PickOutlookFolder(Nothing, 1))
        End Using
    End Sub

End Class
