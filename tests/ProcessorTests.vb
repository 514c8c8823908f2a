Imports System.IO
Imports System.IO.Pipes
Imports Microsoft.Office.Interop
Imports Microsoft.SharePoint.Client
Imports PeldeNor.SharePointPublisherHelperP
Imports PeldeNor.SharePointPublisherHelperP.mVariables
Imports Processor = PeldeNor.SharePointPublisherProcessP.mMain

''' <summary>
''' The processor's jobs, started as the add-in starts it: its own process, the fields on the
''' command line, the answers on the pipe PeldeNor.DPOS. Each test has a SharePoint host of its own
''' with the list Cases (Subject mapped to Title), configured for the Inbox, and the sign-in saved.
''' </summary>
Public Class ProcessorTests

    ''' <summary>
    ''' Guid "N" format is 32 hex digits with no hyphens, so the host name holds only letters,
    ''' digits, "-" and dots.
    ''' </summary>
    Private ReadOnly strHost As String = "portal-" & Guid.NewGuid().ToString("N") & ".example"
    Private ReadOnly strSite As String
    Private ReadOnly strKey As String
    Private ReadOnly oufInbox As Outlook.MAPIFolder

    Public Sub New()
        ' Reset must come first: it sets SHAREPOINT_STANDIN_ROOT, which the next line reads, and
        ' it clears the registry values that SaveCredential and WriteSettings below fill again.
        TestEnvironment.Reset()
        ' The site's folder has to exist under the server root before GetWebSite can read the
        ' site; a site with no folder fails to read.
        Directory.CreateDirectory(Path.Combine(Environment.GetEnvironmentVariable("SHAREPOINT_STANDIN_ROOT"), strHost, "sites", "team"))
        strSite = "http://" & strHost & "/sites/team"
        ' The shared sign-in values are blanked and set to the program's own account, so
        ' SaveCredential stores that sign-in for the site and neither this process nor the
        ' processor has to ask for it.
        UserName = "" : Password = "" : Domain = "" : AuthenticationMode = SPAuthenticationMode.DefaultCredentials
        SaveCredential(strSite)
        Dim objSite As New cSharePointConnection(strSite & "/"), strGUID As String = ""
        ' The site is read before the list is created, the same order NewList in SharePointTests
        ' follows.
        Assert.True(objSite.GetWebSite(New Dictionary(Of String, cField), New Dictionary(Of String, cField), True, "", 0))
        Assert.True(objSite.CreateNewList("Cases", "", ListTemplateType.GenericList, strGUID))

        oufInbox = New Outlook.Application().GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
        ' The entry binds the Inbox, by EntryID and folder path, and message class IPM.Note to the
        ' Cases list on this site; Mappings starts empty and gets its one pair next.
        Dim objList As New cConfiguredList With {.EntryID = oufInbox.EntryID, .strFolderPath = oufInbox.FolderPath, .strMessageClass = "IPM.Note",
            .strMailPostType = "0", .strFormType = "0", .ListSiteURL = strSite, .ListName = "Cases", .ListGUID = strGUID, .Mappings = New cMappings}
        ' Subject to Title is the only mapping, so a published item's Title is the mail's subject
        ' and other columns are left alone.
        objList.Mappings.dicList.Add("Subject", New cMapping With {.OutlookField = "Subject", .SharePointField = "Title"})
        ' The same key is sent to the processor as the list key in Fields and looked up again in
        ' StartAsMain, so all three must agree.
        strKey = GetKeyNameFolder(oufInbox.EntryID, strSite, "Cases")
        ' -1 is the integer form of True in VB, so both flags are set; the first test depends on
        ' attachments being kept on the list item.
        objTeamSettings = New cGlobalSettings With {.intRetainAttachmentsInSharePoint = -1, .intHideProgressBar = -1}
        objTeamSettings.objConfiguredLists.DicList.Add(strKey, objList)
        ' The settings and the configured lists are written separately; the processor, running as
        ' a process of its own, and StartAsMain's ReadSettings both read them back from there, not
        ' from this object.
        objTeamSettings.WriteSettings()
        objTeamSettings.SaveConfiguredList("ConfiguredLists", objTeamSettings.objConfiguredLists.ToStringValues)
    End Sub

    ''' <summary>
    ''' Returned as Object, so the tests use the mail through late binding; an attachment is written
    ''' to the temp folder with the text "content of " and its name, which the tests compare with
    ''' what SharePoint returns.
    ''' </summary>
    Private Function NewMail(strSubject As String, Optional strAttachment As String = "") As Object
        Dim ouiMail = oufInbox.Items.Add("IPM.Note")
        ouiMail.Subject = strSubject
        If strAttachment <> "" Then
            Dim strFile As String = Path.Combine(Path.GetTempPath(), strAttachment)
            IO.File.WriteAllText(strFile, "content of " & strAttachment)
            ouiMail.Attachments.Add(strFile)
        End If
        ' Saving gives the new item its EntryID, which Fields and GetMessageFromID need.
        ouiMail.Save()
        Return ouiMail
    End Function

    ''' <summary>
    ''' The fields as the add-in sends them: action, user, e-mail, folder path, store, folder, items,
    ''' list key, common flag, SharePoint ID, skip flag, item type.
    ''' </summary>
    Private Function Fields(intAction As enActionMode, strItems As String, Optional intSharePointID As Integer = 0, Optional intSkip As Integer = 0) As String
        ' Twelve fields and an empty last element, so the joined string ends with "|"; an ID of 0
        ' becomes an empty field, which the delete test relies on for its no-ID case, and any
        ' space, e.g. in the folder path, is sent as "*".
        Return Replace(Join({CStr(CInt(intAction)), "user", "user@example.com", oufInbox.FolderPath, oufInbox.StoreID, oufInbox.EntryID, strItems, strKey, "0",
            If(intSharePointID = 0, "", CStr(intSharePointID)), CStr(intSkip), CStr(CInt(Outlook.OlItemType.olMailItem)), ""}, "|"), " ", "*")
    End Function

    ''' <summary>
    ''' Runs the action and returns the messages sent on the pipe meanwhile, each without its
    ''' trailing "|".
    ''' </summary>
    Private Shared Function Listen(objAction As Action) As List(Of String)
        ' Filled only by the listener thread and read after the Join below.
        Dim colMessages As New List(Of String)
        Dim thrListener As New Threading.Thread(
            Sub()
                Dim objPipe As New NamedPipeServerStream("PeldeNor.DPOS", PipeDirection.In, NamedPipeServerStream.MaxAllowedServerInstances)
                Do
                    ' Each client connects, writes one line and goes, so each pass reads exactly
                    ' one message.
                    objPipe.WaitForConnection()
                    Dim strLine As String = New StreamReader(objPipe).ReadLine()
                    ' The next instance listens before this one closes, or Mono loses a message sent between them.
                    Dim objNext As New NamedPipeServerStream("PeldeNor.DPOS", PipeDirection.In, NamedPipeServerStream.MaxAllowedServerInstances)
                    objPipe.Dispose()
                    objPipe = objNext
                    ' "END" is written by this method itself once the action has returned, so it
                    ' stops the loop after every message the action sent.
                    If strLine = "END" Then Exit Do
                    ' The last character, the "|" each message ends with, is cut off: "5|/tmp/r|"
                    ' becomes "5|/tmp/r".
                    colMessages.Add(Left(strLine, Len(strLine) - 1))
                Loop
                objPipe.Dispose()
            End Sub) With {.IsBackground = True}
        ' The listener starts before the action so that the pipe has a server while the action
        ' sends.
        thrListener.Start()
        objAction()
        ' The end marker goes through a connection of its own, opened only after the action has
        ' finished; Connect gives up after five seconds.
        Using objEnd As New NamedPipeClientStream(".", "PeldeNor.DPOS", PipeDirection.Out)
            objEnd.Connect(5000)
            Using objWriter As New StreamWriter(objEnd)
                objWriter.WriteLine("END")
            End Using
        End Using
        ' Waits at most five seconds for the listener to see "END" before the collected messages
        ' are returned.
        thrListener.Join(5000)
        Return colMessages
    End Function

    ''' <summary>
    ''' Starts the processor and returns the messages it sent.
    ''' </summary>
    Private Function RunProcessor(strFields As String) As List(Of String)
        ' The processor's executable is expected next to the test assembly.
        Dim strProcessor As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SharePointPublisherProcessP.exe")
        Return Listen(
            Sub()
                ' The executable and the whole field string are passed to mono as two quoted
                ' arguments, so the fields reach the processor as a single command-line argument.
                Using objProcess = Process.Start(New ProcessStartInfo("mono", """" & strProcessor & """ """ & strFields & """") With {.UseShellExecute = False})
                    ' Two minutes at most; a processor that hangs fails the test here, inside
                    ' Listen, before "END" is sent.
                    Assert.True(objProcess.WaitForExit(120000), "the processor ends")
                End Using
            End Sub)
    End Function

    ''' <summary>
    ''' The processor's state as Main sets it for the Inbox and its list, in this process.
    ''' </summary>
    Private Sub StartAsMain()
        ' These are the shared variables the processor module reads, set here so that its methods
        ' can be called directly in this test process.
        strRootFolderPath = oufInbox.FolderPath : RootFolderStoreID = oufInbox.StoreID : RootFolderEntryID = oufInbox.EntryID
        SelectedKey = strKey : blnCommonList = False
        ' Redemption and the RDO session are started before the settings are read; tests that call
        ' StartAsMain use objRdoSession afterwards and close it with subShutdownRdoSession.
        funcStartRedemption()
        StartRdoSession()
        objTeamSettings = New cGlobalSettings
        objTeamSettings.ReadSettings(False)
        ' The configured list is looked up by the key written in the constructor; tests may change
        ' this object in memory without saving it.
        objSelectedConfigureList = objTeamSettings.GetConfigureListFromKey(strKey)
    End Sub

    ''' <summary>
    ''' The result file a message names, as its fields; the processor leaves it for the add-in.
    ''' </summary>
    Private Shared Function ResultFields(strMessage As String) As String()
        ' The second field of a message is the path of a result file; its contents, not the
        ' message, hold the item's fields, again split on "|".
        Return Split(IO.File.ReadAllText(Split(strMessage, "|")(1)), "|")
    End Function

    ''' <summary>
    ''' A fresh ClientContext for each read, so the value is whatever the server holds now; for a
    ''' deleted item ExecuteQuery throws ServerException.
    ''' </summary>
    Private Function ReadItem(intID As Integer) As ListItem
        Dim objReader As New ClientContext(strSite)
        Dim objItem As ListItem = objReader.Web.Lists.GetByTitle("Cases").GetItemById(intID)
        objReader.Load(objItem)
        objReader.ExecuteQuery()
        Return objItem
    End Function

    <Fact>
    Public Sub PublishesAnItemWithItsAttachmentThenUpdatesIt()
        Dim ouiMail = NewMail("Quarterly report", "notes.txt")

        ' The single mail's EntryID is the whole items field.
        Dim colMessages = RunProcessor(Fields(enActionMode.SF_TO_SHAREPOINT, ouiMail.EntryID))

        Dim strMessage As String = Assert.Single(colMessages)
        Assert.StartsWith(CInt(enActionMode.BATCH_UPDATE_SUCCESS) & "|", strMessage)
        ' The third field is the SharePoint ID the processor gave the item: 1, as the first item
        ' of a new list.
        Assert.Equal({ouiMail.EntryID, oufInbox.StoreID, "1", strKey, "0", CStr(CInt(Outlook.OlItemType.olMailItem)), "0", "0", ""}, ResultFields(strMessage))
        Assert.Equal("Quarterly report", ReadItem(1)("Title"))
        Dim objAttachment = Assert.Single(New cSharePointConnection(strSite, "Cases").GetAttachmentsFromListItem(1, True, "").Values)
        ' FileLocalPath is the local copy of the attachment, so its text shows the upload carried
        ' the file's contents.
        Assert.Equal("content of notes.txt", IO.File.ReadAllText(objAttachment.FileLocalPath))

        ' The add-in tags the item with what the answer says; the next run updates the same list item.
        subSetUserDefinedFieldValue(ouiMail.UserProperties, "SharePointItemID", "1")
        subSetUserDefinedFieldValue(ouiMail.UserProperties, "SharePointList", "Cases")
        subSetUserDefinedFieldValue(ouiMail.UserProperties, "SharePointSite", strSite)
        ouiMail.Subject = "Quarterly report, final"
        Dim strAddendum As String = Path.Combine(Path.GetTempPath(), "addendum.txt")
        IO.File.WriteAllText(strAddendum, "content of addendum.txt")
        ouiMail.Attachments.Add(strAddendum)
        ouiMail.Save()

        ' Sent with the OWA_NEW_APPOINTMENT action; because the user properties now name item 1 of
        ' Cases on this site, the run answers UPDATE_SUCCESS and keeps ID 1 instead of adding a
        ' second item.
        strMessage = Assert.Single(RunProcessor(Fields(enActionMode.OWA_NEW_APPOINTMENT, ouiMail.EntryID)))

        Assert.StartsWith(CInt(enActionMode.UPDATE_SUCCESS) & "|", strMessage)
        Assert.Equal("1", ResultFields(strMessage)(2))
        Assert.Equal("Quarterly report, final", ReadItem(1)("Title"))
        ' The update brings the item's attachments along.
        Assert.Equal({"content of addendum.txt", "content of notes.txt"}, New cSharePointConnection(strSite, "Cases").GetAttachmentsFromListItem(1, True, "").Values.Select(Function(a) IO.File.ReadAllText(a.FileLocalPath)).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub PublishesAPlainTextMailsBodyAsHTMLWithoutAnErrorReport()
        Dim objContext As New ClientContext(strSite)
        objContext.Web.Lists.GetByTitle("Cases").Fields.AddFieldAsXml("<Field Type=""Note"" Name=""HTMLBody"" DisplayName=""HTMLBody"" RichText=""TRUE""/>", False, AddFieldOptions.AddFieldInternalNameHint)
        objContext.ExecuteQuery()
        Dim ouiMail = NewMail("Plain text")
        ouiMail.Body = "first line" & vbCrLf & "a < b"
        ouiMail.Save()
        StartAsMain()
        ' The pair is added only to the in-memory configuration, which works because ToSharePoint
        ' runs in this process.
        objSelectedConfigureList.Mappings.dicList.Add("HTMLBody", New cMapping With {.OutlookField = "HTMLBody", .SharePointField = "HTMLBody"})
        ' Without an answer function any dialog would be cancelled and recorded in Seen, so an
        ' empty Seen shows none was shown.
        Using objDialogs As New Dialogs()

        Listen(Sub() Processor.ToSharePoint(objRdoSession.GetMessageFromID(ouiMail.EntryID, oufInbox.StoreID), , , , oufInbox.StoreID, ouiMail.EntryID))

        Assert.Empty(objDialogs.Seen)
        ' The line break has become <br> and "<" is escaped as &lt;; \s* allows white space after
        ' the <br>.
        Assert.Matches("<body>first line<br>\s*a &lt; b</body>", CStr(ReadItem(1)("HTMLBody")))

        ' A mail with no body at all has a blank HTMLBody, and no pair for the column.
        Dim ouiEmpty = NewMail("No body")
        Listen(Sub() Processor.ToSharePoint(objRdoSession.GetMessageFromID(ouiEmpty.EntryID, oufInbox.StoreID), , , , oufInbox.StoreID, ouiEmpty.EntryID))

        Assert.Empty(objDialogs.Seen)
        ' The second published item gets ID 2.
        Assert.Equal("No body", ReadItem(2)("Title"))
        End Using
        subShutdownRdoSession()
    End Sub

    <Fact>
    Public Sub DeletesTheItemFromSharePoint()
        ' The mail is published first so that list item 1 exists to delete.
        Dim ouiMail = NewMail("To withdraw")
        Assert.Single(RunProcessor(Fields(enActionMode.SF_TO_SHAREPOINT, ouiMail.EntryID)))

        Dim strMessage As String = Assert.Single(RunProcessor(Fields(enActionMode.DELETE_FROM_SHAREPOINT, ouiMail.EntryID, 1)))

        Assert.StartsWith(CInt(enActionMode.SEND_DELETE_ACTION) & "|", strMessage)
        ' The result file holds the mail's EntryID, its store, the deleted ID and an empty last
        ' field.
        Assert.Equal({ouiMail.EntryID, oufInbox.StoreID, "1", ""}, ResultFields(strMessage))
        Assert.Throws(Of ServerException)(Sub() ReadItem(1))
        ' Without a SharePoint ID nothing is deleted and nothing is answered.
        Assert.Empty(RunProcessor(Fields(enActionMode.DELETE_FROM_SHAREPOINT, ouiMail.EntryID)))
    End Sub

    <Fact>
    Public Sub PublishesAWholeFolderSkippingPublishedItems()
        ' SharePointItemID 9 marks the mail as published before, although no such item exists on
        ' the server.
        Dim ouiPublished = NewMail("published before")
        subSetUserDefinedFieldValue(ouiPublished.UserProperties, "SharePointItemID", "9")
        ouiPublished.Save()
        NewMail("first")
        NewMail("second")

        ' No items field and a skip flag of 1: the processor walks the whole folder itself.
        Dim colMessages = RunProcessor(Fields(enActionMode.PUBLISH_FOLDER, "", , 1))

        ' Each item published answers for itself; the batch ends with a message of its own.
        Assert.Equal(3, colMessages.Count)
        Assert.Equal(CStr(CInt(enActionMode.BATCH_FINISH_NO_NOTICE)), colMessages(2))
        ' Both answers have "-1" as their eighth result field.
        Assert.All(colMessages.Take(2), Sub(s) Assert.Equal("-1", ResultFields(s)(7)))
        ' Only two items reach the list, so the one marked as published was skipped; OrderBy makes
        ' the check independent of publishing order.
        Assert.Equal({"first", "second"}, {ReadItem(1)("Title"), ReadItem(2)("Title")}.OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub MappingSavedInTheGridIsStoredAndAnnounced()
        ' StartAsMain loads objSelectedConfigureList, which the mapping form edits below.
        StartAsMain()
        Dim colMessages = Listen(
            Sub()
                ' The user edits the Inbox's list: Title now takes the sender's name, and saves.
                Using objDialogs As New Dialogs(
                    Function(frmDialog)
                        ' Column 0 of the grid holds the Outlook field and column 2 the SharePoint
                        ' field it maps to.
                        Dim objSheet = CType(frmDialog.Controls.Find("FPS", True)(0), FarPoint.Win.Spread.FpSpread).ActiveSheet
                        For intRow As Integer = 0 To objSheet.RowCount - 1
                            Select Case objSheet.GetText(intRow, 0)
                                ' A blank SharePoint field drops the mapping: after saving, only
                                ' SenderName remains.
                                Case "Subject" : objSheet.SetText(intRow, 2, "")
                                Case "SenderName" : objSheet.SetText(intRow, 2, "Title")
                            End Select
                        Next
                        CType(frmDialog.Controls.Find("cmdSave", True)(0), Button).PerformClick()
                        ' None leaves the form's DialogResult alone, because the Save button has
                        ' closed the form already.
                        Return DialogResult.None
                    End Function)
                    fChooseList = New fChooseSharePointList
                    fMappingDialog = New fMappings With {.ConfigureListSetting = objSelectedConfigureList}
                    fMappingDialog.LoadForm()
                    fMappingDialog.ShowDialog()
                    ' The mapping form is the only dialog shown, so saving raised no message box.
                    Assert.Equal({"fMappings"}, objDialogs.Seen.Select(Function(s) s.Split(":"c)(0)))
                End Using
            End Sub)

        ' Saving the mapping sends exactly one message on the pipe, "0" once its trailing "|" is
        ' cut.
        Assert.Equal({"0"}, colMessages)
        ' A fresh settings object read back from the registry shows the change was stored, not
        ' only kept in memory.
        Dim objSaved As New cGlobalSettings
        objSaved.ReadSettings(False)
        Assert.Equal({"SenderName"}, objSaved.GetConfigureListFromKey(strKey).Mappings.dicList.Keys)
        Assert.Equal("Title", objSaved.GetConfigureListFromKey(strKey).Mappings.GetSharePointField("SenderName"))
    End Sub

    <Fact>
    Public Sub SupportsMailPostsMeetingsAppointmentsTasksContactsAndJournalsOnly()
        For Each strClass In {"IPM.Note", "IPM.Note.SMIME", "IPM.Post", "IPM.Schedule.Meeting.Request", "IPM.Appointment", "IPM.Task", "IPM.Contact", "IPM.Activity"}
            ' IPM.Note.SMIME is accepted, so classes derived from a supported class pass too.
            Assert.True(Processor.IsSupportedOutlookItem(New With {.MessageClass = strClass}), strClass)
        Next
        ' IPM.Schedule.Meeting.Canceled is refused while IPM.Schedule.Meeting.Request is accepted,
        ' so the check does more than match the meeting prefix.
        For Each strClass In {"IPM.StickyNote", "IPM.Schedule.Meeting.Canceled", "IPM.DistList", "IPM.Document"}
            Assert.False(Processor.IsSupportedOutlookItem(New With {.MessageClass = strClass}), strClass)
        Next
    End Sub

    <Fact>
    Public Sub AnItemPublishedToAnotherListIsRepublishedOnlyWhereAllowedAndSkippedOnRequest()
        ' The properties point at item 4 of another list, Archive, on the same site, so the mail
        ' counts as published elsewhere.
        Dim ouiMail = NewMail("published elsewhere")
        subSetUserDefinedFieldValue(ouiMail.UserProperties, "SharePointItemID", "4")
        subSetUserDefinedFieldValue(ouiMail.UserProperties, "SharePointList", "Archive")
        subSetUserDefinedFieldValue(ouiMail.UserProperties, "SharePointSite", strSite)
        ouiMail.Save()
        StartAsMain()
        Dim rdoMail = objRdoSession.GetMessageFromID(ouiMail.EntryID, oufInbox.StoreID)
        Using objDialogs As New Dialogs()

        ' -1 forbids republishing an item that is marked as published elsewhere.
        objTeamSettings.intDontAllowRepublish = -1
        Dim colRefused = Listen(Sub() Processor.ToSharePoint(rdoMail, , , , oufInbox.StoreID, ouiMail.EntryID))
        ' With 1 and True as the third and fourth arguments, ToSharePoint returns False and sends
        ' nothing at all, not even the refusal.
        Assert.Empty(Listen(Sub() Assert.False(Processor.ToSharePoint(rdoMail, , 1, True, oufInbox.StoreID, ouiMail.EntryID))))
        ' Neither refused call created a list item.
        Assert.Throws(Of ServerException)(Sub() ReadItem(1))

        objTeamSettings.intDontAllowRepublish = 0
        Dim colPublished = Listen(Sub() Processor.ToSharePoint(rdoMail, , , , oufInbox.StoreID, ouiMail.EntryID))

        ' The refusal is the language text with [X] replaced by the subject in quotes with a space
        ' on each side.
        Assert.Equal({Replace(LANG_ITEM_ALREADY_PUBLISHED_EARLIER, "[X]", " 'published elsewhere' ")}, colRefused)
        Assert.StartsWith(CInt(enActionMode.BATCH_UPDATE_SUCCESS) & "|", Assert.Single(colPublished))
        Assert.Equal("published elsewhere", ReadItem(1)("Title"))
        Assert.Empty(objDialogs.Seen)
        End Using
        subShutdownRdoSession()
    End Sub

End Class
