Imports AddinExpress.MSO
Imports Microsoft.Office.Interop
Imports PeldeNor.SharePointPublisherAddinP
Imports PeldeNor.SharePointPublisherHelperP

''' <summary>
''' The add-in as its host starts it inside Outlook (the stand-in), on the test's thread, whose
''' message loop the test runs while it waits.
''' </summary>
Public Class AddinSession
    Implements IDisposable

    Public Const SITE As String = "http://portal.example/sites/team"
    Public ReadOnly oua As New Outlook.Application
    Public ReadOnly objAddin As New AddinModule
    Public ReadOnly oufInbox As Outlook.MAPIFolder

    ''' <summary>
    ''' Starts the add-in and waits for the end of its start-up, two seconds after Outlook's. As in
    ''' Outlook's own process, no Redemption session is open yet: one a test of the processor left
    ''' would read the store of that test.
    ''' </summary>
    Public Sub New()
        objRdoSession = Nothing
        objAddin.HostApplication = oua
        objAddin.RaiseAddinInitialize()
        objAddin.RaiseOnRibbonBeforeCreate("Microsoft.Outlook.Explorer")
        objAddin.RaiseAddinStartupComplete()
        WaitFor(Function() fPopupMessage IsNot Nothing)
        oufInbox = oua.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
    End Sub

    ''' <summary>
    ''' A common list for mail, saved as the mapping dialog saves it.
    ''' </summary>
    Public Shared Sub SaveMailList(strList As String)
        Dim objSettings As New cGlobalSettings
        objSettings.ReadSettings(False)
        objSettings.objConfiguredListsMail.DicList.Add(GetKeyName(SITE, strList), New cConfiguredList With {.EntryID = "", .strMessageClass = "IPM.Note", .strMailPostType = "0", .strFormType = "0", .ListSiteURL = SITE, .ListName = strList, .Mappings = New cMappings})
        objSettings.SaveConfiguredList("ConfiguredListsMail", objSettings.objConfiguredListsMail.ToStringValues)
    End Sub

    ''' <summary>
    ''' Runs the message loop until fncDone is true, 15 seconds at most.
    ''' </summary>
    Public Shared Sub WaitFor(fncDone As Func(Of Boolean))
        Dim objWatch As Stopwatch = Stopwatch.StartNew()
        Do Until fncDone() OrElse objWatch.ElapsedMilliseconds > 15000
            Pump(10)
        Loop
        Assert.True(fncDone())
    End Sub

    Public Shared Sub Pump(intMilliseconds As Integer)
        Dim objWatch As Stopwatch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop While objWatch.ElapsedMilliseconds < intMilliseconds
    End Sub

    Public Function NewMail(strSubject As String) As Object
        Dim ouiMail As Object = oufInbox.Items.Add("IPM.Note")
        ouiMail.Subject = strSubject
        ouiMail.HTMLBody = "<html><body><p>Figures attached.</p></body></html>"
        ouiMail.Save()
        Return ouiMail
    End Function

    ''' <summary>
    ''' Answers as the processor does: the result file and, through the pipe, its code and path.
    ''' Returns once the add-in has dealt with it and deleted the file.
    ''' </summary>
    Public Sub Answer(enCode As mVariables.enActionMode, ParamArray objFields() As Object)
        Dim strFile As String = GetTempFullFilePath()
        My.Computer.FileSystem.WriteAllText(strFile, String.Join("|", objFields) & "|", False)
        subSendMessage(CInt(enCode) & "|" & strFile & "|")
        WaitFor(Function() Not IO.File.Exists(strFile))
    End Sub

    ''' <summary>
    ''' The answer for a new mail of the inbox published to the common list "Reports": EntryID,
    ''' StoreID, ID, key, common flag, item type, open-in-browser and batch flags.
    ''' </summary>
    Public Sub AnswerPublished(ouiMail As Object, intID As Integer, Optional blnBatch As Boolean = False)
        Answer(mVariables.enActionMode.BATCH_UPDATE_SUCCESS, ouiMail.EntryID, oufInbox.StoreID, intID, GetKeyName(SITE, "Reports"), -1, 0, 0, CInt(blnBatch))
    End Sub

    Public Function Reread(ouiItem As Object) As Object
        Return oua.GetNamespace("MAPI").GetItemFromID(ouiItem.EntryID, oufInbox.StoreID)
    End Function

    ''' <summary>
    ''' The captions of the explorer ribbon's visible controls once the user selected this item.
    ''' </summary>
    Public Function Ribbon(Optional ouiSelected As Object = Nothing) As List(Of String)
        oua.ActiveExplorer.ClearSelection()
        If ouiSelected IsNot Nothing Then oua.ActiveExplorer.AddToSelection(Reread(ouiSelected))
        objAddin.GetContainer().Components.OfType(Of ADXOutlookAppEvents)().First().RaiseExplorerSelectionChange(oua.ActiveExplorer)
        Return Captions(objAddin.GetContainer().Components.OfType(Of ADXRibbonTab)().Where(Function(t) (t.Ribbons And ADXRibbons.OutlookExplorer) <> 0))
    End Function

    ''' <summary>
    ''' The entries of an explorer ribbon menu as it opens.
    ''' </summary>
    Public Function Menu(strCaption As String) As List(Of String)
        Dim objMenu As ADXRibbonMenu = objAddin.GetContainer().Components.OfType(Of ADXRibbonMenu)().First(Function(m) m.Caption = strCaption AndAlso (m.Ribbons And ADXRibbons.OutlookExplorer) <> 0)
        objMenu.RaiseOnCreate()
        Return Captions(objMenu.Controls)
    End Function

    Private Shared Function Captions(colControls As IEnumerable(Of ADXRibbonControl)) As List(Of String)
        Captions = New List(Of String)
        For Each objControl In colControls.Where(Function(c) c.Visible)
            Captions.Add(objControl.Caption)
            If TypeOf objControl Is ADXRibbonContainer Then Captions.AddRange(Captions(CType(objControl, ADXRibbonContainer).Controls))
        Next
    End Function

    ''' <summary>
    ''' The notice shown at the bottom right, "" when none shows.
    ''' </summary>
    Public Function PopupText() As String
        Return If(fPopupMessage.Visible, fPopupMessage.Controls("lblMessage").Text, "")
    End Function

    ''' <summary>
    ''' Outlook shuts the add-in down; the test process then goes on as a program of its own.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        objAddin.RaiseAddinFinalize()
        mVariables.blnAddinMode = False
    End Sub

End Class

''' <summary>
''' The processor's answers reaching the add-in through the pipe, and what it does to the items.
''' </summary>
Public Class AddinMessagesTests

    Public Sub New()
        TestEnvironment.Reset()
        AddinSession.SaveMailList("Reports")
    End Sub

    <Theory>
    <InlineData(1)>
    <InlineData(0)>
    Public Sub PublishedItemIsTaggedAndOffersItsUpdate(intAllowUpdate As Integer)
        Call New cGlobalSettings With {.intAllowUpdateToExistingSharePointItem = intAllowUpdate}.WriteSettings()
        Using objSession As New AddinSession, objDialogs As New Dialogs()
            Dim ouiMail As Object = objSession.NewMail("Quarterly report")

            objSession.AnswerPublished(ouiMail, 7)

            Dim ouiTagged As Object = objSession.Reread(ouiMail)
            Assert.Equal({"7", "Reports", AddinSession.SITE}, {"SharePointItemID", "SharePointList", "SharePointSite"}.Select(Function(s) CStr(ouiTagged.UserProperties.Find(s).Value)))
            Assert.Equal("New Item #7 published in SharePoint List", objSession.PopupText())
            Assert.Equal(intAllowUpdate <> 0, objSession.Ribbon(ouiMail).Contains("Update #7"))
            Assert.Empty(objDialogs.Seen)
        End Using
    End Sub

    ''' <summary>
    ''' Each post-processing setting on its own (its value 2 also means "move to the Published
    ''' Items subfolder"); with none, the published item keeps its subject, body, attachment and
    ''' place, and nobody is told.
    ''' </summary>
    <Theory>
    <InlineData("")>
    <InlineData("intEmbedIDToSubject")>
    <InlineData("intEmbedSharePointURLToOutlook")>
    <InlineData("intMarkComplete")>
    <InlineData("intRemoveAttachmentsFromOutlook")>
    <InlineData("intMoveCopyProcessedItemsTo")>
    <InlineData("intNotifyTheseUsersOnNewMailPublished")>
    Public Sub EachSettingShowsOnThePublishedItem(strSetting As String)
        Dim objSettings As New cGlobalSettings With {.strNotifyTheseUsersOnNewMailPublished = "boss@example.com"}
        If strSetting <> "" Then GetType(cGlobalSettings).GetField(strSetting).SetValue(objSettings, 2)
        objSettings.WriteSettings()
        Using objSession As New AddinSession, objDialogs As New Dialogs()
            Dim ouiMail As Object = objSession.NewMail("Quarterly report")
            Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "figures.txt")
            IO.File.WriteAllText(strFile, "1,2,3")
            ouiMail.Attachments.Add(strFile)
            ouiMail.Save()

            objSession.AnswerPublished(ouiMail, 7)

            Dim oufPublished As Outlook.MAPIFolder = Nothing
            For Each oufSub As Outlook.MAPIFolder In objSession.oufInbox.Folders
                If oufSub.Name = "Published Items" Then oufPublished = oufSub
            Next
            Assert.Equal(strSetting = "intMoveCopyProcessedItemsTo", oufPublished IsNot Nothing)
            Dim ouiTagged As Object = If(oufPublished, objSession.oufInbox).Items(1)
            Assert.Equal("7", CStr(ouiTagged.UserProperties.Find("SharePointItemID").Value))
            Assert.Equal(If(strSetting = "intEmbedIDToSubject", "Quarterly report {7}", "Quarterly report"), ouiTagged.Subject)
            Dim strURL As String = AddinSession.SITE & "/Lists/Reports/DispForm.aspx?ID=7"
            Assert.Equal(strSetting = "intEmbedSharePointURLToOutlook", CStr(ouiTagged.HTMLBody).Contains(GetEmbeddedURLFormatValue(strURL, "7", True)))
            Assert.Equal(strSetting = "intMarkComplete", ouiTagged.FlagStatus = Outlook.OlFlagStatus.olFlagComplete)
            Assert.Equal(If(strSetting = "intRemoveAttachmentsFromOutlook", 0, 1), ouiTagged.Attachments.Count)
            Dim ouiSent As Outlook.Items = objSession.oua.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail).Items
            Assert.Equal(If(strSetting = "intNotifyTheseUsersOnNewMailPublished", 1, 0), ouiSent.Count)
            If ouiSent.Count = 1 Then
                Assert.Equal({"boss@example.com", "New Outlook mail item #7 published in SharePoint"}, {ouiSent(1).To, ouiSent(1).Subject})
                Assert.Contains(GetTicketURLToEmbedToMail("7", AddinSession.SITE, "Reports"), CStr(ouiSent(1).Body))
            End If
            Assert.Empty(objDialogs.Seen)
        End Using
    End Sub

    ''' <summary>
    ''' An update is reported as such, and the steps for a new item (here a copy to the Published
    ''' Items subfolder) are not taken again.
    ''' </summary>
    <Fact>
    Public Sub UpdatedItemIsReportedAndNotCopiedAgain()
        Call New cGlobalSettings With {.intMoveCopyProcessedItemsTo = 1}.WriteSettings()
        Using objSession As New AddinSession, objDialogs As New Dialogs()
            Dim ouiMail As Object = objSession.NewMail("Quarterly report")
            objSession.AnswerPublished(ouiMail, 7)

            objSession.Answer(mVariables.enActionMode.UPDATE_SUCCESS, ouiMail.EntryID, objSession.oufInbox.StoreID, 7, GetKeyName(AddinSession.SITE, "Reports"), -1, 0, 0)

            Assert.Equal("Existing Item #7 updated in SharePoint List", objSession.PopupText())
            Assert.Equal(1, objSession.oufInbox.Folders("Published Items").Items.Count)
            Assert.Empty(objDialogs.Seen)
        End Using
    End Sub

    ''' <summary>
    ''' A published task, like a mail, is moved into the Published Items subfolder of its own folder.
    ''' </summary>
    <Fact>
    Public Sub PublishedTaskIsMovedToItsFoldersPublishedItems()
        Call New cGlobalSettings With {.intMoveCopyProcessedItemsTo = 2}.WriteSettings()
        Using objSession As New AddinSession, objDialogs As New Dialogs()
            Dim oufTasks As Outlook.MAPIFolder = objSession.oua.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderTasks)
            Dim ouiTask As Object = oufTasks.Items.Add("IPM.Task")
            ouiTask.Subject = "Call the printer"
            ouiTask.Save()

            objSession.Answer(mVariables.enActionMode.BATCH_UPDATE_SUCCESS, ouiTask.EntryID, oufTasks.StoreID, 7, GetKeyName(AddinSession.SITE, "Tasks"), 0, 3, 0, 0)

            Assert.Equal(0, oufTasks.Items.Count)
            Assert.Equal("Call the printer", oufTasks.Folders("Published Items").Items(1).Subject)
            Assert.Empty(objDialogs.Seen)
        End Using
    End Sub

    ''' <summary>
    ''' Removed from SharePoint, the item loses its ID, subject tag and link as Reset takes them,
    ''' and is deleted when the settings say so.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub RemovedItemIsUntaggedAndDeletedWhenSet(intDeleteOutlookItem As Integer)
        Call New cGlobalSettings With {.intEmbedIDToSubject = 1, .intEmbedSharePointURLToOutlook = 1, .intDeleteOutlookItem = intDeleteOutlookItem}.WriteSettings()
        Using objSession As New AddinSession, objDialogs As New Dialogs()
            Dim ouiMail As Object = objSession.NewMail("Quarterly report")
            Dim strBody As String = ouiMail.HTMLBody
            objSession.AnswerPublished(ouiMail, 7)

            objSession.Answer(mVariables.enActionMode.SEND_DELETE_ACTION, ouiMail.EntryID, objSession.oufInbox.StoreID, 7)

            Assert.Equal("Item #7 removed from SharePoint List", objSession.PopupText())
            Assert.Equal(1 - intDeleteOutlookItem, objSession.oufInbox.Items.Count)
            If intDeleteOutlookItem = 0 Then
                Dim ouiUntagged As Object = objSession.Reread(ouiMail)
                Assert.Equal("", CStr(ouiUntagged.UserProperties.Find("SharePointItemID").Value))
                Assert.Equal("Quarterly report", Trim(ouiUntagged.Subject))
                Assert.Equal(strBody, ouiUntagged.HTMLBody)
                Assert.DoesNotContain("Reset #7", objSession.Ribbon(ouiMail))
            End If
            Assert.Empty(objDialogs.Seen)
        End Using
    End Sub

    ''' <summary>
    ''' The items of a folder batch are tagged without a notice each, and the batch ends without one.
    ''' </summary>
    <Fact>
    Public Sub BatchIsPublishedWithoutNotices()
        Using objSession As New AddinSession, objDialogs As New Dialogs()
            Dim ouiMails() As Object = {objSession.NewMail("Quarterly report"), objSession.NewMail("Minutes")}
            objSession.AnswerPublished(ouiMails(0), 7, True)
            objSession.AnswerPublished(ouiMails(1), 8, True)

            subSendMessage(CInt(mVariables.enActionMode.BATCH_FINISH_NO_NOTICE))
            AddinSession.Pump(1500)

            Assert.Equal({"7", "8"}, ouiMails.Select(Function(o) CStr(objSession.Reread(o).UserProperties.Find("SharePointItemID").Value)))
            Assert.Equal("", objSession.PopupText())
            Assert.Empty(objDialogs.Seen)
        End Using
    End Sub

    ''' <summary>
    ''' A list saved in the mapping dialog reaches the Publish To menu at once.
    ''' </summary>
    <Fact>
    Public Sub SavedMappingRefreshesThePublishToMenu()
        Using objSession As New AddinSession, objDialogs As New Dialogs()
            Assert.DoesNotContain("Common List - Minutes (" & AddinSession.SITE & ")", objSession.Menu(LANG_PUBLISH_TO))
            AddinSession.SaveMailList("Minutes")

            subSendMessage(CInt(confMessage.MappingChanged))

            AddinSession.WaitFor(Function() objSession.Menu(LANG_PUBLISH_TO).Contains("Common List - Minutes (" & AddinSession.SITE & ")"))
            Assert.Empty(objDialogs.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub OtherTextIsShownToTheUser()
        Using objSession As New AddinSession, objDialogs As New Dialogs()
            subSendMessage("Unexpected Error! Please sync the Team Settings and try again!")

            AddinSession.WaitFor(Function() objSession.PopupText() = "Unexpected Error! Please sync the Team Settings and try again!")
            Assert.Empty(objDialogs.Seen)
        End Using
    End Sub

End Class
