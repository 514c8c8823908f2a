Imports System.Reflection
Imports PeldeNor.SharePointPublisherHelperP

''' <summary>
''' Tests of the shared helper: phrase loading, settings and list records passed between the two
''' programs, list keys, credentials, list creation and error reports. Most tests first call
''' TestEnvironment.Reset so they start from a clean state.
''' </summary>
Public Class HelperTests

    Private Const SITE As String = "http://sp.example/sites/team a"

    ''' <summary>
    ''' A folder list as the mapping dialog saves it, with field names holding the separators of
    ''' the stored text.
    ''' </summary>
    Private Shared Function NewList(strEntryID As String, strListName As String) As cConfiguredList
        Dim objList As New cConfiguredList With {.EntryID = strEntryID, .strFolderPath = "\\Mailbox\Inbox", .strMessageClass = "IPM.Note",
            .strMailPostType = "0", .strFormType = "0", .ListSiteURL = SITE, .ListName = strListName, .ListGUID = "{42}", .Mappings = New cMappings}
        ' The second name packs "|", ";", ":", "-" and "#SEP#" into one field name, so the round
        ' trip fails if any of them is split on. The order matters too, because the round-trip
        ' test compares the keys in this order.
        For Each strField As String In {"Subject", "Re: a|b;c-d#SEP#e"}
            ' Each SharePoint field is the Outlook name with "SP_" in front, e.g. "Subject" maps
            ' to "SP_Subject", so a lookup after reading back shows the pairing survived.
            objList.Mappings.dicList.Add(strField, New cMapping With {.OutlookField = strField, .SharePointField = "SP_" & strField})
        Next
        Return objList
    End Function

    <Fact>
    Public Sub LanguageChosenInTheSettingsIsLoadedFromThePhraseTable()
        TestEnvironment.Reset()
        ' Only non-constant String fields can be blanked and refilled, so this set is both what
        ' the loader may fill and what must be restored afterwards.
        Dim arrTexts = GetType(mLanguages).GetFields().Where(Function(f) f.FieldType Is GetType(String) AndAlso Not f.IsLiteral).ToArray()
        ' Snapshot of the current English values, taken before anything is blanked.
        Dim dicEnglish = arrTexts.ToDictionary(Function(f) f.Name, Function(f) CStr(f.GetValue(Nothing)))
        Try
            ' Turkish is the table's last column; its empty cells fall back to English.
            Dim objSettings As New cGlobalSettings With {.AppliedLanguage = "Turkish"}
            ' The choice is written first so that InitializeLanguagePhrases finds it when it reads
            ' the settings.
            objSettings.WriteSettings()
            For Each objField In arrTexts
                ' With every phrase blanked, any non-empty value afterwards was written by the
                ' loader.
                objField.SetValue(Nothing, "")
            Next

            Using objDialogs As New Dialogs()
                InitializeLanguagePhrases()
                ' Loading the phrases must not open any dialog.
                Assert.Empty(objDialogs.Seen)
            End Using

            Assert.Equal(16, intLangIndex)
            Dim arrLoaded = arrTexts.Where(Function(f) CStr(f.GetValue(Nothing)) <> "").ToArray()
            ' Counts only the fields the loader filled, so a phrase that is missing from the table
            ' or skipped lowers the count.
            Assert.Equal(293, arrLoaded.Length)
            For Each objField In arrLoaded
                Assert.Equal(dicEnglish(objField.Name), objField.GetValue(Nothing))
                ' The value must match in the field and also in the objPhrases entry of the same
                ' name.
                Assert.Equal(dicEnglish(objField.Name), objPhrases(objField.Name).LangPhrase)
            Next
        Finally
            ' Restored in Finally so that later tests in the same process get the English phrases
            ' back even if an assertion failed.
            For Each objField In arrTexts
                objField.SetValue(Nothing, dicEnglish(objField.Name))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub SettingsAndListsSavedByOneProgramAreReadByTheOther()
        TestEnvironment.Reset()
        Dim objAddin As New cGlobalSettings
        Dim intValue As Integer = 0
        Dim arrSettings = GetType(cGlobalSettings).GetFields().Where(Function(f) f.FieldType Is GetType(Integer) OrElse f.FieldType Is GetType(String)).ToArray()
        For Each objField In arrSettings
            ' The counter drops for every field, strings included, so each Integer field gets its
            ' own negative value (the third field listed, if an Integer, gets -3) and a swapped
            ' field is caught.
            intValue -= 1
            ' String values carry ";", ":" and "|" so that a field cut at a separator no longer
            ' compares equal.
            objField.SetValue(objAddin, If(objField.FieldType Is GetType(Integer), CObj(intValue), "v-" & objField.Name & ";x:y|z"))
        Next
        objAddin.objConfiguredListsMail.DicList.Add(GetKeyName(SITE, "Mails"), NewList("", "Mails"))
        objAddin.objMonitoredFolderSettingsList.dicList.Add("\\Mailbox\Inbox", New cMonitoredFolderData With {
            .Active = 1, .FolderPath = "\\Mailbox\Inbox", .SharePointList = CONST_COMMON_LIST & "Mails (" & SITE & ")"})
        objAddin.WriteSettings()
        objAddin.SaveConfiguredList("ConfiguredListsMail", objAddin.objConfiguredListsMail.ToStringValues)
        ' An empty folder-list record is saved as well, and it must read back as an empty
        ' dictionary.
        objAddin.SaveConfiguredList("ConfiguredLists", "")

        Dim objProcessor As New cGlobalSettings
        ' A separate instance reads everything back, the way the other program would.
        objProcessor.ReadSettings(False)

        For Each objField In arrSettings
            Assert.Equal(objField.GetValue(objAddin), objField.GetValue(objProcessor))
        Next
        Assert.Equal("v-AppliedLanguage;x:y|z", ReadSettingFromRegistry("", "AppliedLanguage"))
        Assert.Empty(objProcessor.objConfiguredLists.DicList)
        ' The lookup asks for a post item and still gets the list saved among the mail lists under
        ' that key.
        Dim objList = objProcessor.GetCommonConfigureListFromKeyAndItemType(Microsoft.Office.Interop.Outlook.OlItemType.olPostItem, GetKeyName(SITE, "Mails"))
        Assert.Equal("SP_Re: a|b;c-d#SEP#e", objList.Mappings.GetSharePointField("Re: a|b;c-d#SEP#e"))
        ' Keys come back in the order they were added.
        Assert.Equal({"Subject", "Re: a|b;c-d#SEP#e"}, objList.Mappings.dicList.Keys)
        Dim objFolderData = objProcessor.objMonitoredFolderSettingsList.dicList("\\Mailbox\Inbox")
        Assert.Equal(1, objFolderData.Active)
        Assert.Same(objList, objFolderData.objConfiguredList)
    End Sub

    <Fact>
    Public Sub FolderListsAreFoundByKeyAndRemovedForBothPrograms()
        TestEnvironment.Reset()
        Dim objAddin As New cGlobalSettings
        ' The folder key includes the EntryID "00AB", so it differs from the common key for the
        ' same site and list.
        Dim strKey As String = GetKeyNameFolder("00AB", SITE, "Tasks")
        objAddin.objConfiguredLists.DicList.Add(strKey, NewList("00AB", "Tasks"))
        objAddin.SaveConfiguredList("ConfiguredLists", objAddin.objConfiguredLists.ToStringValues)

        Dim objProcessor As New cGlobalSettings
        objProcessor.ReadSettings(False)
        ' The upper-cased key still finds the list, so the lookup does not depend on the case of
        ' the key.
        Assert.Equal("Tasks", objProcessor.GetConfigureListFromKey(UCase(strKey)).ListName)
        Assert.Null(objProcessor.GetConfigureListFromKey(GetKeyName(SITE, "Tasks")))
        ' The common lookup does not search the folder lists, even with a key that exists there.
        Assert.Null(objProcessor.GetCommonConfigureListFromKeyAndItemType(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem, strKey))

        Assert.True(objProcessor.RemoveFolderConfiguredListFromSharePoint(strKey))
        ' The second removal reports False because the entry is already gone.
        Assert.False(objProcessor.RemoveFolderConfiguredListFromSharePoint(strKey))
        ' Re-reading the add-in's instance shows that the removal was saved, not only dropped from
        ' the processor's copy.
        objAddin.ReadSettings(True)
        Assert.Empty(objAddin.objConfiguredLists.DicList)
    End Sub

    <Fact>
    Public Sub ListsAreFoundForTheOutlookFolder()
        TestEnvironment.Reset()
        Dim ounMAPI = New Microsoft.Office.Interop.Outlook.Application().GetNamespace("MAPI")
        Dim oufInbox = ounMAPI.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderInbox)
        Dim objSettings As New cGlobalSettings
        objSettings.objConfiguredLists.DicList.Add(GetKeyNameFolder(oufInbox.EntryID, SITE, "Tasks"), NewList(oufInbox.EntryID, "Tasks"))
        ' Same site and list name, but a different EntryID, so only the key built from the Inbox's
        ' EntryID may be returned below.
        objSettings.objConfiguredLists.DicList.Add(GetKeyNameFolder("00AB", SITE, "Tasks"), NewList("00AB", "Tasks"))
        objSettings.objConfiguredListsMail.DicList.Add(GetKeyName(SITE, "Mails"), NewList("", "Mails"))

        Assert.Equal({GetKeyNameFolder(oufInbox.EntryID, SITE, "Tasks")}, objSettings.GetConfiguredListsForFolder(oufInbox).DicList.Keys)
        ' Redemption and the RDO session must be running before the _RDO lookup is called.
        funcStartRedemption()
        StartRdoSession()
        Assert.Equal("Mails", objSettings.GetCommonConfigureListFromKey2_RDO(oufInbox.FolderPath, GetKeyName(SITE, "Mails")).ListName)
        Dim strCalendar As String = ounMAPI.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderCalendar).FolderPath
        ' The same common key finds nothing for the Calendar folder's path.
        Assert.Null(objSettings.GetCommonConfigureListFromKey2_RDO(strCalendar, GetKeyName(SITE, "Mails")))
        subShutdownRdoSession()
    End Sub

    <Fact>
    Public Sub KeysReachTheProcessorUnchanged()
        ' The inputs carry CR/LF, "|", "*" and spaces, which are the characters the command-line
        ' passing below depends on.
        Dim strKey As String = GetKeyNameFolder("00AB" & vbCrLf, SITE & "|*", "Tasks * List")
        Assert.Equal(strKey, GetKeyNameFolder("00AB" & vbCrLf, SITE & "|*", "Tasks * List"))
        Assert.DoesNotContain("|", strKey)
        Assert.DoesNotContain("*", strKey)
        Assert.DoesNotContain(vbLf, strKey)
        Assert.NotEqual(GetKeyName(SITE, "Tasks"), GetKeyNameFolder("", SITE, "Tasks"))
        ' The add-in writes spaces as "*" between "|"-separated fields, and the processor undoes it.
        Dim strParameters As String = Replace("3|user||path|store|entry||" & strKey & "|1|", " ", "*")
        ' Split on "|", the fields are 0 "3", 1 "user", 2 "", 3 "path", 4 "store", 5 "entry", 6 ""
        ' and 7 the key. This works only because the key has no "|", and it survives "*"↔space
        ' because it has no "*".
        Assert.Equal(strKey, Split(Trim$(Replace(strParameters, "*", " ")), "|")(7))
    End Sub

    <Fact>
    Public Sub TheListPickerCreatesTheListWithTheTitleAndTypeChosen()
        TestEnvironment.Reset()
        ' A new host name for each run gives a site directory with no lists left from earlier
        ' runs.
        Dim strHost As String = "portal-" & Guid.NewGuid().ToString("N") & ".example"
        IO.Directory.CreateDirectory(IO.Path.Combine(Environment.GetEnvironmentVariable("SHAREPOINT_STANDIN_ROOT"), strHost, "sites", "team"))
        Dim strSite As String = "http://" & strHost & "/sites/team"
        Dim strOffered As String = ""

        Using objDialogs As New Dialogs(
            Function(frmDialog)
                If frmDialog.Name = "login" Then
                    ' The sign-in dialog is answered with default credentials so no user name is
                    ' needed.
                    CType(frmDialog.Controls("cboAuthenticationMode"), ComboBox).SelectedIndex = SPAuthenticationMode.DefaultCredentials
                    Return DialogResult.OK
                End If
                Dim cmbTemplate = CType(frmDialog.Controls("cmbTemplate"), ComboBox)
                ' Records the template the dialog offers before it is changed, checked against
                ' "Calendar" below.
                strOffered = cmbTemplate.Text
                frmDialog.Controls("tbTitle").Text = "Cases"
                cmbTemplate.SelectedIndex = 5
                CType(frmDialog.Controls("cmdCreate"), Button).PerformClick()
                ' Returning None leaves closing the dialog to the Create button.
                Return DialogResult.None
            End Function)
            ' The user opens the picker on the site, clicks the site and then New List.
            Dim frmPicker As New fChooseSharePointList With {.SelectedSiteURL = strSite, .intListType = enCreateListType.Events}
            frmPicker.Show()
            Dim tvSites = CType(frmPicker.Controls.Find("tvSites", True)(0), TreeView)
            ' NodeClick is not public, so it is invoked through reflection to select the site node
            ' as a click would.
            GetType(fChooseSharePointList).GetMethod("NodeClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frmPicker, {tvSites.Nodes(0)})
            CType(frmPicker.Controls.Find("cmdNewList", True)(0), Button).PerformClick()
            ' The dialogs must appear in this order; only the part of each entry before ":" is
            ' compared.
            Assert.Equal({"login", "frmNewList"}, objDialogs.Seen.Select(Function(s) s.Split(":"c)(0)))
            frmPicker.Close()
        End Using

        Assert.Equal("Calendar", strOffered)
        Dim objReader As New Microsoft.SharePoint.Client.ClientContext(strSite)
        Dim objList = objReader.Web.Lists.GetByTitle("Cases")
        objReader.Load(objList)
        objReader.ExecuteQuery()
        ' The list is read back through the client object model; picking template index 5 must
        ' create a Tasks list, not the Events type the picker opened with.
        Assert.Equal(CInt(enCreateListType.Tasks), objList.BaseTemplate)
        ' The sign-in's key is saved now, as in SharePointTests: Mono would save it only when the
        ' run ends, after a later Reset.
        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\PeldeNor\DPOS\http://" & strHost & "/")?.Flush()
    End Sub

    <Fact>
    Public Sub TheAddinFindsTheProcessorBesideTheHelper()
        ' The path from GetAppFolderPath is joined without a separator, so it must end in one.
        Assert.True(IO.File.Exists(GetAppFolderPath() & "SharePointPublisherProcessP.exe"))
    End Sub

    <Fact>
    Public Sub CredentialsAreStoredEncryptedAndReadBack()
        TestEnvironment.Reset()
        UserName = "DOMAIN\user ü"
        ' Separator characters in the password and a non-ASCII user name test that the stored form
        ' keeps them intact.
        Password = "p|ss:w;rd"
        Domain = ""
        AuthenticationMode = SPAuthenticationMode.Forms
        SaveCredential(SITE & "/Lists/Tasks")
        ' The credential saved for a list URL is stored under the server root's key.
        Dim strStored As String = ReadSettingFromRegistry(EncodeFolderPath("http://sp.example/"), "PWord")
        ' Every global is overwritten so that only ReadCredential can put the saved values back.
        UserName = "" : Password = "" : Domain = "x" : AuthenticationMode = SPAuthenticationMode.DefaultCredentials

        ' A different path on the same server reads the same credential.
        ReadCredential("http://sp.example/other")

        Assert.NotEqual("", strStored)
        Assert.NotEqual("p|ss:w;rd", strStored)
        Assert.Equal("DOMAIN\user ü", UserName)
        Assert.Equal("p|ss:w;rd", Password)
        Assert.Equal("", Domain)
        Assert.Equal(SPAuthenticationMode.Forms, AuthenticationMode)
    End Sub

    <Fact>
    Public Sub ErrorReportNamesTheException()
        Dim strReport As String = ""
        Using objDialogs As New Dialogs(
            Function(frm)
                strReport = frm.Controls.Find("txtReport", True)(0).Text
                ' The report text is captured and the dialog is cancelled so the test can
                ' continue.
                Return DialogResult.Cancel
            End Function)

            ' A stored record with one field where nine are read.
            Call New cConfiguredLists().FromString("Inbox")

            ' The failed parse must produce exactly one error report.
            Assert.Single(objDialogs.Seen)
        End Using
        Assert.Contains("In Function: ConfiguredLists.SetString", strReport)
        Assert.Contains("ToString :System.IndexOutOfRangeException", strReport)
        Assert.DoesNotContain("Source: " & vbCrLf, strReport)
    End Sub

End Class
