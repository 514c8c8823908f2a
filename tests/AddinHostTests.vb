Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports PeldeNor.SharePointPublisherHelperP

''' <summary>
''' The add-in's jobs as Outlook drives them: each test starts the host program, types what a user
''' does, and reads what the host printed and what the add-in handed to the processor.
''' </summary>
Public Class AddinHostTests

    Private Const SITE As String = "http://sharepoint.test/sites/team"
    Private Const STARTED As String = "wait 4"
    Private Const PUBLISHED As String = "deliver Inbox IPM.Note Published SharePointItemID=42 SharePointList=Mails SharePointSite=" & SITE

    Private ReadOnly strRoot As String = TestEnvironment.Reset()
    ' A folder put first on the host's PATH, or Nothing.
    Private strShellFolder As String

    ''' <summary>
    ''' Runs the host with these commands and returns what it printed, one block a command (the
    ''' first block is the start-up; "wait" prints nothing). The host must end on its own once the
    ''' input ends. Its temporary folder is the test's own.
    ''' </summary>
    Private Function RunHost(ParamArray strCommands() As String) As List(Of String)
        Flush("")
        Dim objStart As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "OutlookHost.exe") & """") With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        objStart.EnvironmentVariables("TMPDIR") = strRoot
        If strShellFolder IsNot Nothing Then objStart.EnvironmentVariables("PATH") = strShellFolder & ":" & objStart.EnvironmentVariables("PATH")
        Using objHost As Process = Process.Start(objStart)
            Dim tskOutput = objHost.StandardOutput.ReadToEndAsync()
            For Each strCommand As String In strCommands
                objHost.StandardInput.WriteLine(strCommand)
            Next
            objHost.StandardInput.Close()
            Dim blnEnded As Boolean = objHost.WaitForExit(120000)
            If Not blnEnded Then objHost.Kill()
            Assert.True(blnEnded, tskOutput.Result)
            Return tskOutput.Result.Replace(vbCr, "").Split({vbLf & "> "}, StringSplitOptions.None).ToList()
        End Using
    End Function

    ''' <summary>
    ''' Mono keeps a registry key that a process has used in memory, writes it out some seconds
    ''' after a change and doesn't read it again. So the settings made here are written out before
    ''' the host starts, and what the host changed is seen in Mono's file of the key.
    ''' </summary>
    Private Sub Flush(strSection As String)
        Using objKey As RegistryKey = Registry.CurrentUser.OpenSubKey(("Software\PeldeNor\DPOS\" & strSection).TrimEnd("\"c))
            If objKey IsNot Nothing Then objKey.Flush()
        End Using
    End Sub

    Private Function KeyFile(strSection As String) As String
        Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".mono/registry/CurrentUser/software/peldenor/dpos", strSection.ToLower(), "values.xml")
    End Function

    ''' <summary>
    ''' A common list "Mails" for mail folders and the Inbox's own list "Mails", on SITE; updating
    ''' and withdrawing published items allowed.
    ''' </summary>
    Private Sub ConfigureLists()
        Dim objLists As New cConfiguredLists
        objLists.DicList.Add(GetKeyName(SITE, "Mails"), New cConfiguredList With {.ListSiteURL = SITE, .ListName = "Mails", .Mappings = New cMappings})
        WriteSettingToRegistry("", "ConfiguredListsMail", objLists.ToStringValues())
        objLists = New cConfiguredLists
        objLists.DicList.Add(GetKeyNameFolder(Inbox.EntryID, SITE, "Mails"), New cConfiguredList With {.EntryID = Inbox.EntryID, .strFolderPath = Inbox.FolderPath, .ListSiteURL = SITE, .ListName = "Mails", .Mappings = New cMappings})
        WriteSettingToRegistry("", "ConfiguredLists", objLists.ToStringValues())
        WriteSettingToRegistry("", "intAllowUpdateToExistingSharePointItem", "1")
        WriteSettingToRegistry("", "intDeleteSharePointItemWhenOutlookItemIsDeleted", "1")
    End Sub

    Private Function Inbox() As Outlook.MAPIFolder
        Return New Outlook.Application().GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
    End Function

    Private Function EntryIDOf(strSubject As String) As String
        Return Inbox.Items.Cast(Of Object)().First(Function(o) o.Subject = strSubject).EntryID
    End Function

    <Fact>
    Public Sub StartUpBuildsTheRibbonShowsTheSplashAndQuitEndsTheAddin()
        Dim colOutput = RunHost("ribbon", "windows", STARTED, "windows", "ribbon", "quit")

        Assert.Contains("group PeldeNor SharePoint Publisher (Personal) (", colOutput(1))
        Assert.Contains("window frmSilent", colOutput(2))
        ' subMain hid the splash and reached its end without an error report.
        Assert.Equal("windows", colOutput(3))
        Assert.Contains("menu Personal Settings", colOutput(4))
        Assert.DoesNotContain("Publish To", colOutput(4))
    End Sub

    <Fact>
    Public Sub FolderSwitchSelectionAndInspectorSetTheRibbon()
        ConfigureLists()
        Dim colOutput = RunHost(STARTED, "deliver Inbox IPM.Note Plain", PUBLISHED, "folder Calendar", "ribbon", "folder Inbox", "ribbon",
                                "select Published", "ribbon", "select Plain", "ribbon", "open Published", "ribbon", "quit")

        Assert.DoesNotContain("Publish To", colOutput(4))
        Assert.Contains("menu Publish To", colOutput(6))
        Assert.Contains("menu Publish Folder To", colOutput(6))
        For Each strButton In {"Update #42", "Withdraw #42", "Reset #42", "Open #42"}
            Assert.Contains("button " & strButton, colOutput(8))
            Assert.DoesNotContain(strButton, colOutput(10))
            Assert.Contains("button " & strButton, colOutput(12))
        Next
        Assert.Contains("menu Publish To", colOutput(12))
    End Sub

    ''' <summary>
    ''' The parameters file after the user's clicks, with {path}, {store}, {inbox}, {Plain},
    ''' {Published}, {key} (the common list's) and {folderkey} (the Inbox list's) filled in. The
    ''' user's name and e-mail (fields 1 and 2) are not compared. The shell here only says what it
    ''' is asked to start, so that no processor takes the file away.
    ''' </summary>
    <Theory>
    <InlineData("select Plain|menu ""Publish To""|click ""Common List - Mails ({site})""", "0|{path}|{store}|{inbox}|{Plain}|{key}|1|||0|")>
    <InlineData("open Plain|menu ""Publish To...""|click ""Mails ({site})""", "0|{path}|{store}|{inbox}|{Plain}|{folderkey}|0|||0|")>
    <InlineData("select Plain|menu ""Publish To""|menu ""Publish Folder To""|click ""Mails ({site})""", "3|{path}|{store}|{inbox}||{folderkey}|0||0|0|")>
    <InlineData("select Published|click ""Update #42""", "1|{path}|{store}|{inbox}|{Published}|{key}|1|")>
    <InlineData("select Published|click ""Withdraw #42""|answer Yes", "2|{path}|{store}|{inbox}|{Published}|{key}|1|42|")>
    <InlineData("menu ""Personal Settings""|click ""Configure SharePoint Lists for this folder""", "MappingMode|{path}|{store}|{inbox}|")>
    <InlineData("menu ""Personal Settings""|click ""Configure Common SharePoint Lists""", "MappingMode||{store}|{inbox}|")>
    Public Sub RibbonJobsStartTheProcessorWithTheirFields(strClicks As String, strExpected As String)
        ConfigureLists()
        strShellFolder = IO.Directory.CreateDirectory(IO.Path.Combine(strRoot, "shell")).FullName
        IO.File.Copy("/bin/echo", IO.Path.Combine(strShellFolder, "explorer.exe"))
        Dim colCommands As New List(Of String) From {STARTED, "deliver Inbox IPM.Note Plain", PUBLISHED, "folder Inbox"}
        colCommands.AddRange(strClicks.Replace("{site}", SITE).Split("|"c))
        colCommands.Add("quit")
        Dim strOutput As String = String.Join(vbLf, RunHost(colCommands.ToArray()))

        Assert.Contains(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SharePointPublisherProcessP.exe").TrimStart("/"c).Replace("/", "\"), strOutput)
        Dim strFields() As String = IO.File.ReadAllText(IO.Path.Combine(strRoot, "TPS", "parameters.txt")).Split("|"c)
        Dim objInbox = Inbox()
        strExpected = strExpected.Replace("{path}", objInbox.FolderPath).Replace("{store}", objInbox.StoreID).Replace("{inbox}", objInbox.EntryID) _
            .Replace("{Plain}", EntryIDOf("Plain")).Replace("{Published}", EntryIDOf("Published")) _
            .Replace("{folderkey}", GetKeyNameFolder(objInbox.EntryID, SITE, "Mails")).Replace("{key}", GetKeyName(SITE, "Mails"))
        Assert.Equal(strExpected.Replace(" ", "*"), String.Join("|", strFields.Take(1).Concat(strFields.Skip(3))))
    End Sub

    <Fact>
    Public Sub ResetUntagsTheSelectedItemAndOpenStartsNoError()
        ConfigureLists()
        Dim colOutput = RunHost(STARTED, PUBLISHED, "folder Inbox", "select Published", "click ""Open #42""", "click ""Reset #42""", "answer Yes", "ribbon", "windows", "quit")

        Assert.Contains("answered PeldeNor SharePoint Publisher (Personal) Addin: Yes", colOutput(6))
        Assert.DoesNotContain("#42", colOutput(7))
        Assert.Equal("windows", colOutput(8))
    End Sub

    <Fact>
    Public Sub ClearCredentialCacheForgetsTheSitesCredentials()
        ConfigureLists()
        UserName = "someone"
        SaveCredential(SITE)
        Flush(GetRootSiteURL(SITE))
        Assert.True(IO.File.Exists(KeyFile(GetRootSiteURL(SITE))))

        RunHost(STARTED, "menu ""Personal Settings""", "click ""Clear SharePoint Credential Cache""", "quit")

        Assert.False(IO.File.Exists(KeyFile(GetRootSiteURL(SITE))))
    End Sub

    <Fact>
    Public Sub QuitEndsTheProcessorTheAddinStarted()
        RunHost(STARTED, "menu ""Personal Settings""", "click ""Configure Common SharePoint Lists""", "wait 4", "quit")

        Assert.False(IO.File.Exists(IO.Path.Combine(strRoot, "TPS", "parameters.txt")))
        Assert.Empty(Process.GetProcessesByName("SharePointPublisherProcessP"))
    End Sub

End Class
