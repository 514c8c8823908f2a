Imports System.Net
Imports AddinExpress.MSO
Imports PeldeNor.SharePointPublisherAddinP
Imports PeldeNor.SharePointPublisherHelperP

''' <summary>
''' Automatic publishing, the publisher views and the update check of the add-in.
''' </summary>
Public Class AddinViewsTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for every test, so this reset runs before each one.
    ''' </summary>
    Public Sub New()
        TestEnvironment.Reset()
    End Sub

    ''' <summary>
    ''' Clicks a button of a dialog from its own message loop, as the user does.
    ''' </summary>
    Private Shared Sub Click(frm As Form, ParamArray strButtons() As String)
        ' BeginInvoke defers the clicks until the dialog's message loop is running, then clicks
        ' the buttons in the order given. Single throws if a name matches no button or several.
        frm.BeginInvoke(Sub()
                            For Each strButton In strButtons
                                CType(frm.Controls.Find(strButton, True).Single(), Button).PerformClick()
                            Next
                        End Sub)
    End Sub

    ''' <summary>
    ''' The user adds the Inbox with its common list in Settings… > Automatic Publishing, saves,
    ''' leaves the items already there alone; then a mail arrives.
    ''' </summary>
    <Fact>
    Public Sub MonitoredFolderPublishesADeliveredItem()
        ' The common list "Reports" is saved before the session starts, so the automation dialog
        ' can offer it.
        AddinSession.SaveMailList("Reports")
        Dim fncUser = Function(frm As Form)
                          ' Dialogs are told apart by their type name here, not by their Name
                          ' property.
                          Select Case frm.GetType().Name
                              Case "frmAuto"
                                  Click(frm, "cmdPickFolder", "cmdAddFolder", "cmdSave")
                              Case "frmProcessAllItems"
                                  Click(frm, "cmdProceed")
                              ' Every other dialog is the folder chooser, which is given the Inbox
                              ' and OK.
                              Case Else
                                  Dim lstChoices As ListBox = frm.Controls.OfType(Of ListBox)().Single()
                                  lstChoices.SelectedItem = "\\Mailbox\Inbox"
                                  Return DialogResult.OK
                          End Select
                          ' frmAuto and frmProcessAllItems get no answer here; the buttons clicked
                          ' on them decide how they close.
                          Return DialogResult.None
                      End Function
        Using objSession As New AddinSession, objDialogs As New Dialogs(fncUser)
            mMain.subShowAutomationDialog()
            ' The new mail arrives in the monitored Inbox, and publishing it writes
            ' ProcessParameters.
            Dim ouiMail As Object = objSession.NewMail("Figures")

            ' ProcessParameters is a "|"-separated record read from the registry.
            Dim strFields() As String = ReadSettingFromRegistry("", "ProcessParameters").Split("|"c)
            ' Take(1) and Skip(3).Take(6) pick fields 0, 3, 4, 5, 6, 7 and 8, leaving fields 1 and
            ' 2 out of the comparison. The expected values include the Inbox's StoreID and
            ' EntryID, the new mail's EntryID and the list's key.
            Assert.Equal({"0", "\\Mailbox\Inbox", objSession.oufInbox.StoreID, objSession.oufInbox.EntryID, ouiMail.EntryID, GetKeyName(AddinSession.SITE, "Reports"), "1"}, strFields.Take(1).Concat(strFields.Skip(3).Take(6)))
            ' The folder chooser is reported as "Form", between the automation dialog and the
            ' prompt about items already in the folder.
            Assert.Equal({"frmAuto", "Form", "frmProcessAllItems"}, objDialogs.Seen.Select(Function(s) s.Split(":"c)(0)))
            ' The processor started; Outlook quits before it answers, and the add-in ends it.
            AddinSession.WaitFor(Function() Process.GetProcessesByName("SharePointPublisherProcessP").Length > 0)
            ' Raising Quit while the processor runs is what makes the add-in end it before the
            ' session is disposed.
            objSession.objAddin.GetContainer().Components.OfType(Of ADXOutlookAppEvents)().First().RaiseQuit()
        End Using
        ' Read after the session ends, the monitored folder must be stored as active (-1) with the
        ' list's display name, which is built from the list name and the site.
        Dim objSettings As New cGlobalSettings
        objSettings.ReadSettings(False)
        With objSettings.objMonitoredFolderSettingsList.dicList("\\Mailbox\Inbox")
            Assert.Equal({"-1", "Common List - Reports (" & AddinSession.SITE & ")"}, {CStr(.Active), .SharePointList})
        End With
    End Sub

    ''' <summary>
    ''' With "publish un-processed items at start-up" chosen, Outlook's start publishes each active
    ''' monitored folder, skipping what was published before.
    ''' </summary>
    <Fact>
    Public Sub StartUpPublishesTheMonitoredFoldersWhenChosen()
        ' Everything is seeded before the session starts, so Outlook's start-up sees an active
        ' monitored Inbox and the start-up flag set to -1.
        AddinSession.SaveMailList("Reports")
        Dim objSettings As New cGlobalSettings
        objSettings.ReadSettings(False)
        objSettings.objMonitoredFolderSettingsList.dicList.Add("\\Mailbox\Inbox", New cMonitoredFolderData With {.Active = -1, .FolderPath = "\\Mailbox\Inbox", .SharePointList = CONST_COMMON_LIST & "Reports (" & AddinSession.SITE & ")"})
        objSettings.WriteSettings()
        WriteSettingToRegistry("", "intPublishUnprocessedItemsAtStartup", "-1")

        Using objSession As New AddinSession, objDialogs As New Dialogs()
            Dim strFields() As String = ReadSettingFromRegistry("", "ProcessParameters").Split("|"c)
            ' The fields picked are 0 and 3 to 10, and Where(i <> 2) then drops the third of them,
            ' field 4. So fields 0, 3 and 5 to 10 are compared against the eight expected values.
            Assert.Equal({"3", "\\Mailbox\Inbox", objSession.oufInbox.EntryID, "", GetKeyName(AddinSession.SITE, "Reports"), "1", "", "1"}, strFields.Take(1).Concat(strFields.Skip(3).Take(8)).Where(Function(s, i) i <> 2))
            AddinSession.WaitFor(Function() Process.GetProcessesByName("SharePointPublisherProcessP").Length > 0)
            objSession.objAddin.GetContainer().Components.OfType(Of ADXOutlookAppEvents)().First().RaiseQuit()
            ' Publishing at start-up runs without showing any dialog.
            Assert.Empty(objDialogs.Seen)
        End Using
    End Sub

    ''' <summary>
    ''' Current View > Items grouped by SharePoint Site and List on the Inbox.
    ''' </summary>
    <Fact>
    Public Sub PublisherViewIsCreatedOnTheFolderWithItsXml()
        Using objSession As New AddinSession, objDialogs As New Dialogs()
            ' The menu's create event is raised before its items are searched, as happens when
            ' Outlook opens the menu.
            Dim objMenu As ADXRibbonMenu = objSession.objAddin.GetContainer().Components.OfType(Of ADXRibbonMenu)().First(Function(m) m.Caption = "Current View")
            objMenu.RaiseOnCreate()
            CType(objMenu.Controls.First(Function(c) c.Caption = mViews.VIEW_SITE_LIST_DESC), ADXRibbonButton).RaiseOnClick()

            ' The view's XML is parsed, to check the column headings in order and the grouping by
            ' site, then by list.
            Dim xmlView As XDocument = XDocument.Parse(objSession.oufInbox.Views(mViews.VIEW_SITE_LIST_DESC).XML)
            Assert.Equal({"Subject", "SharePointItemID", "SharePointList", "SharePointSite"}, xmlView.Root.Elements("column").Elements("heading").Select(Function(e) e.Value))
            Assert.Equal({"SharePointSite", "SharePointList"}, xmlView.Root.Element("groupby").Elements("order").Elements("heading").Select(Function(e) e.Value))
            ' Clicking the item must also make the new view the folder's current one.
            Assert.Equal(mViews.VIEW_SITE_LIST_DESC, objSession.oufInbox.CurrentView.Name)
            Assert.Empty(objDialogs.Seen)
        End Using
    End Sub

    ''' <summary>
    ''' Help > Check Updates and the silent check at start-up, against a product site on this
    ''' machine that serves VersionInfo.txt (nothing served: the site can't be reached).
    ''' </summary>
    <Theory>
    <InlineData("99.0.0.0", False, "A new version 99.0.0.0 is available")>
    <InlineData("99.0.0.0", True, "A new version 99.0.0.0 is available")>
    <InlineData("0.1", False, "You have the latest version")>
    <InlineData("0.1", True, Nothing)>
    <InlineData(Nothing, False, "Unable to check for updates")>
    <InlineData(Nothing, True, Nothing)>
    Public Sub UpdateCheckOffersANewerVersion(strServed As String, blnSilent As Boolean, strExpected As String)
        ' Random.Next excludes its upper bound, so the port falls between 20000 and 39999.
        ' ProductSiteURL points the update check at this local address.
        Dim strSite As String = "http://localhost:" & New Random().Next(20000, 40000) & "/"
        WriteSettingToRegistry("", "ProductSiteURL", strSite)
        ' Every dialog is answered No, declining whatever the message box offers.
        Using lsnSite As New HttpListener(), objDialogs As New Dialogs(Function(frm) DialogResult.No)
            ' With nothing to serve, no listener is started and the address can't be reached,
            ' which is the "Unable to check for updates" case.
            If strServed IsNot Nothing Then
                lsnSite.Prefixes.Add(strSite)
                lsnSite.Start()
                ' BeginGetContext answers one request only. /VersionInfo.txt gets the version
                ' line, CRLF and a setup address; any other path gets an empty body.
                lsnSite.BeginGetContext(Sub(ar)
                                            Dim objContext = lsnSite.EndGetContext(ar)
                                            Dim bytBody = Text.Encoding.UTF8.GetBytes(If(objContext.Request.Url.AbsolutePath = "/VersionInfo.txt", strServed & vbCrLf & strSite & "setup.msi", ""))
                                            objContext.Response.OutputStream.Write(bytBody, 0, bytBody.Length)
                                            objContext.Response.Close()
                                        End Sub, Nothing)
            End If
            mUpgrade.subCheckUpgrade(blnSilent)
            ' A silent check shows nothing when the version is current or the site can't be
            ' reached; a newer version is announced in both modes.
            If strExpected Is Nothing Then
                Assert.Empty(objDialogs.Seen)
            Else
                ' Exactly one message box is expected, and its text must start with the title
                ' followed by the message.
                Assert.StartsWith("MessageBoxForm: PeldeNor SharePoint Publisher (Personal) Addin: " & strExpected, Assert.Single(objDialogs.Seen))
            End If
        End Using
    End Sub

End Class
