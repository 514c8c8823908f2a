Imports Microsoft.SharePoint.Client
Imports PeldeNor.SharePointPublisherHelperP

''' <summary>
''' SharePoint through cSharePointConnection, on a server that starts empty in each test. The first
''' query of a site asks for the sign-in, as on a new machine; the site's host then remembers it.
''' Each test has a host of its own, since Mono keeps registry keys named like addresses past
''' TestEnvironment.Reset.
''' </summary>
Public Class SharePointTests
    Implements IDisposable

    ''' <summary>
    ''' Scheme and trailing "/" are part of the value; NewSite appends site paths to it directly.
    ''' </summary>
    Private ReadOnly strHost As String = "http://portal-" & Guid.NewGuid().ToString("N") & ".example/"
    Private ReadOnly strSite As String

    Public Sub New()
        ' Reset sets SHAREPOINT_STANDIN_ROOT, which NewSite reads, so it must run first.
        TestEnvironment.Reset()
        strSite = NewSite("sites/team")
    End Sub

    Private Function NewSite(strPath As String) As String
        ' New Uri(...).Host strips the scheme and the "/" to give the host's folder name; e.g.
        ' "sites/team" yields a folder for that site and the address strHost & "sites/team/".
        IO.Directory.CreateDirectory(IO.Path.Combine(Environment.GetEnvironmentVariable("SHAREPOINT_STANDIN_ROOT"), New Uri(strHost).Host, strPath))
        Return strHost & strPath & "/"
    End Function

    ''' <summary>
    ''' Signs in with the account the program runs under, as on an intranet; other dialogs are cancelled.
    ''' </summary>
    Private Shared Function SignIn(frmDialog As Form) As DialogResult
        If frmDialog.Name <> "login" Then Return DialogResult.Cancel
        ' The enum value is used directly as the combo box index; returning OK then submits the
        ' form.
        CType(frmDialog.Controls("cboAuthenticationMode"), ComboBox).SelectedIndex = SPAuthenticationMode.DefaultCredentials
        Return DialogResult.OK
    End Function

    Private Shared Function Kinds(objDialogs As Dialogs) As String()
        ' Keeps only the part before the first ":", the form's type name, e.g. "login".
        Return objDialogs.Seen.Select(Function(s) s.Split(":"c)(0)).ToArray()
    End Function

    Private Shared Function ReadSite(objConnection As cSharePointConnection, Optional dicSites As Dictionary(Of String, cField) = Nothing, Optional dicLists As Dictionary(Of String, cField) = Nothing, Optional intListType As Integer = 0) As Boolean
        ' Missing dictionaries become empty ones the results are dropped into; True, "" and the
        ' list type go through unchanged.
        Return objConnection.GetWebSite(If(dicSites, New Dictionary(Of String, cField)), If(dicLists, New Dictionary(Of String, cField)), True, "", intListType)
    End Function

    ''' <summary>
    ''' The site is read before the list is created, and the list's connection is then made from its
    ''' title and the GUID CreateNewList returned.
    ''' </summary>
    Private Function NewList(strTitle As String, Optional intTemplate As ListTemplateType = ListTemplateType.GenericList) As cSharePointConnection
        Dim objSite As New cSharePointConnection(strSite)
        Dim strGUID As String = ""
        Assert.True(ReadSite(objSite))
        Assert.True(objSite.CreateNewList(strTitle, "", intTemplate, strGUID))
        Return New cSharePointConnection(strSite, strTitle, strGUID)
    End Function

    Private Shared Function AddFields(objList As cSharePointConnection, ParamArray strFields() As String) As Boolean
        Dim colFields As New Collection
        For Each strField As String In strFields
            colFields.Add(strField)
        Next
        Return objList.AddNewFields(colFields)
    End Function

    ''' <summary>
    ''' Takes names and values alternately, so it needs an even number of arguments; each pair is
    ''' keyed by its field name.
    ''' </summary>
    Private Shared Function Values(ParamArray objPairs() As Object) As Dictionary(Of String, cNameValuePair)
        Dim dicValues As New Dictionary(Of String, cNameValuePair)
        For intPair As Integer = 0 To UBound(objPairs) Step 2
            dicValues.Add(objPairs(intPair), New cNameValuePair With {.FieldName = objPairs(intPair), .FieldValue = objPairs(intPair + 1)})
        Next
        Return dicValues
    End Function

    ''' <summary>
    ''' Attachments as the helper offers them: files written beside the server's folder, keyed by name.
    ''' </summary>
    Private Shared Function Files(ParamArray strNames() As String) As Dictionary(Of String, cNameValuePair)
        Dim dicFiles As New Dictionary(Of String, cNameValuePair)
        For Each strName As String In strNames
            Dim strPath As String = IO.Path.Combine(Environment.GetEnvironmentVariable("SHAREPOINT_STANDIN_ROOT"), "..", strName)
            IO.File.WriteAllText(strPath, "content of " & strName)
            dicFiles.Add(LCase(strName), New cNameValuePair With {.FieldName = strName, .FieldValue = strPath})
        Next
        Return dicFiles
    End Function

    ''' <summary>
    ''' Saves the credentials' key now: Mono would save it when the test run ends, after
    ''' TestEnvironment.Reset has deleted its folder (the address in its name makes it a folder of its own).
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\PeldeNor\DPOS\" & strHost)?.Flush()
    End Sub

    <Fact>
    Public Sub PublishesAnItemWithAnAttachmentAndListsTheSite()
        ' A second site under the team site, so the listing below has two entries.
        NewSite("sites/team/projects")
        Using objDialogs As New Dialogs(AddressOf SignIn)
            Dim dicSites As New Dictionary(Of String, cField), dicLists As New Dictionary(Of String, cField)
            Assert.True(ReadSite(New cSharePointConnection(strSite), dicSites, dicLists))
            ' Site addresses come back without the trailing "/".
            Assert.Equal({strHost & "sites/team", strHost & "sites/team/projects"}, dicSites.Keys)
            Assert.Empty(dicLists)

            Dim strNewSite As String = ""
            ' strNewSite is filled with the full address of the created site.
            Assert.True(New cSharePointConnection(strSite).CreateNewSite("Archive", "", "archive", , , strNewSite))
            Assert.Equal(strHost & "sites/team/archive", strNewSite)

            Dim objList As cSharePointConnection = NewList("Cases")
            Assert.True(AddFields(objList, NewFieldSP("Sender", FieldType.Text, True), NewFieldSP("Received", FieldType.DateTime, True), NewFieldSP("Category", FieldType.Choice)))
            Dim blnProceed As Boolean
            Dim objFields As cSharePointFields = objList.GetListFields(blnProceed)
            ' Title and Attachments come with every generic list and are listed before the fields
            ' added.
            Assert.Equal({"Title", "Attachments", "Sender", "Received", "Category"}, objFields.dicList.Keys)
            Assert.Equal(FieldType.DateTime, objFields.dicList("Received").FieldType)

            Dim strListPath As String = ""
            ' strListPath is filled with the list's server-relative path, which the attachment
            ' call below needs.
            Dim objItem As ListItem = objList.AddNewListItem(Values("Title", "Quarterly report", "Sender", "a@example.com", "Received", New Date(2024, 3, 1, 9, 30, 0, DateTimeKind.Utc)), blnProceed, strListPath)
            Assert.Equal(1, objItem.Id)
            Assert.Equal("/sites/team/Lists/Cases", strListPath)
            Assert.True(objList.AddAttachmentThroughCSOM(objItem, "Cases", strListPath, objItem.Id, Files("report.txt")))
            Dim blnHasAttachments As Boolean, intNewID As Integer
            Assert.NotNull(objList.UpdateListItems(1, Values("Sender", "b@example.com"), blnHasAttachments, intNewID))
            Assert.True(blnHasAttachments)
            Assert.Equal(0, intNewID)

            ' A separate ClientContext reads what the server stored, not what the connection
            ' cached.
            Dim objReader As New ClientContext(strSite)
            Dim objRead As ListItem = objReader.Web.Lists.GetByTitle("Cases").GetItemById(1)
            objReader.Load(objRead)
            objReader.ExecuteQuery()
            Assert.Equal("Quarterly report", objRead("Title"))
            Assert.Equal("b@example.com", objRead("Sender"))
            ' The date comes back as the same UTC moment.
            Assert.Equal(New Date(2024, 3, 1, 9, 30, 0, DateTimeKind.Utc), objRead("Received"))
            Dim objAttachment As SharePointAttachment = Assert.Single(objList.GetAttachmentsFromListItem(1, True, "").Values)
            Assert.Equal(strHost & "sites/team/Lists/Cases/Attachments/1/report.txt", objAttachment.FileUrl)
            Assert.Equal("content of report.txt", IO.File.ReadAllText(objAttachment.FileLocalPath))
            ' "content of " is 11 characters and "report.txt" 10, so the file is 21 bytes.
            Assert.Equal(21, objAttachment.FileSize)
            ' Asked for by its site and address, the list need not be the connection's own.
            Assert.Equal(objAttachment.FileUrl, Assert.Single(New cSharePointConnection(strSite).GetAttachmentsFromListItem("/sites/team/Lists/Cases", strSite, 1).Keys))

            Assert.True(objList.DeleteListItem(1))
            Assert.Null(objList.GetAttachmentsFromListItem(1, False, ""))
            ' One sign-in for the whole test: later connections to the host use the remembered
            ' credentials.
            Assert.Equal({"login"}, Kinds(objDialogs))
        End Using
    End Sub

    <Fact>
    Public Sub ReadsASiteOnlyWhenItExistsAndTheUserSignsIn()
        Using objDialogs As New Dialogs()
            ' With no answer function the login is cancelled, so reading the site fails.
            Assert.False(ReadSite(New cSharePointConnection(strSite)))
            Assert.Equal({"login"}, Kinds(objDialogs))
        End Using
        Using objDialogs As New Dialogs(AddressOf SignIn)
            Assert.True(ReadSite(New cSharePointConnection(strSite)))
            ' The second read shows no login: the host's sign-in was remembered after the first.
            Assert.True(ReadSite(New cSharePointConnection(strSite)))
            Assert.Equal({"login"}, Kinds(objDialogs))
        End Using
        Using objDialogs As New Dialogs()
            ' A site with no folder fails to read and brings up the login once more, although the
            ' host's sign-in is known.
            Assert.False(ReadSite(New cSharePointConnection(strHost & "sites/gone/")))
            Assert.Equal({"login"}, Kinds(objDialogs))
        End Using
    End Sub

    <Fact>
    Public Sub MissingListsAndItemsAreNotSignInFailures()
        Using objDialogs As New Dialogs(AddressOf SignIn)
            Dim objList As cSharePointConnection = NewList("Cases")
            Dim blnProceed As Boolean
            ' A missing list gives no fields yet leaves blnProceed True, so callers do not treat
            ' it as a failed sign-in.
            Assert.Empty(New cSharePointConnection(strSite, "Nothing here").GetListFields(blnProceed).dicList)
            Assert.True(blnProceed)
            ' Deleting an item that never existed still reports success.
            Assert.True(objList.DeleteListItem(7))
            objList.AddNewListItem(Values("Title", "first"), blnProceed)
            Assert.True(objList.DeleteListItem(1))
            ' An update of an item deleted meanwhile publishes it again under a new id.
            Dim blnHasAttachments As Boolean, intNewID As Integer
            objList.UpdateListItems(1, Values("Title", "again"), blnHasAttachments, intNewID)
            ' The new item gets ID 2, since the server does not reuse the deleted ID 1.
            Assert.Equal(2, intNewID)
            Assert.Equal({"login"}, Kinds(objDialogs))
        End Using
    End Sub

    <Fact>
    Public Sub ListsOnlyListsOfTheTypeAsked()
        Using objDialogs As New Dialogs(AddressOf SignIn)
            NewList("Cases")
            NewList("Meetings", ListTemplateType.Events)
            NewList("Documents", CType(101, ListTemplateType))
            ' The document library (101) is listed for none of the types; 106 narrows to the
            ' events list, while 0 and 107 both give the generic list and the events list.
            For Each objCase In {New With {.intType = 0, .strLists = "cases meetings"}, New With {.intType = 106, .strLists = "meetings"}, New With {.intType = 107, .strLists = "cases meetings"}}
                Dim dicLists As New Dictionary(Of String, cField)
                Assert.True(ReadSite(New cSharePointConnection(strSite), , dicLists, objCase.intType))
                ' List keys are lower-case addresses of each list's allitems.aspx page.
                Assert.Equal(objCase.strLists.Split(" "c).Select(Function(s) strHost & "sites/team/lists/" & s & "/allitems.aspx"), dicLists.Keys)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ChangesAChoiceFieldToMultipleChoice()
        Using objDialogs As New Dialogs(AddressOf SignIn)
            Dim objList As cSharePointConnection = NewList("Cases")
            Assert.True(AddFields(objList, NewFieldSP("Category", FieldType.Choice)))
            Dim objUpdate As New SPFieldUpdate With {.InternalName = "Category", .DataType = FieldType.Choice, .blnMultiSelect = True, .ChoiceList = New List(Of String) From {"Red", "Green"}}
            Assert.True(objList.UpdateFieldSchemaOfListBatch(New Dictionary(Of String, SPFieldUpdate) From {{"Category", objUpdate}}))
            Dim blnProceed As Boolean
            ' Turning on multiple selection changes the field's type to MultiChoice.
            Assert.Equal(FieldType.MultiChoice, objList.GetListFields(blnProceed).dicList("Category").FieldType)
        End Using
    End Sub

    <Fact>
    Public Sub DeletesOnlyTheAttachmentsNamed()
        Using objDialogs As New Dialogs(AddressOf SignIn)
            Dim objList As cSharePointConnection = NewList("Cases")
            Dim blnProceed As Boolean
            Dim objItem As ListItem = objList.AddNewListItem(Values("Title", "with files"), blnProceed)
            objList.AddAttachmentThroughCSOM(objItem, "Cases", "/sites/team/Lists/Cases", 1, Files("a.txt", "b.txt"))
            ' Only the attachment named in the dictionary is removed; b.txt stays.
            objList.DeleteAttachmentsFromListItem(1, Files("a.txt"), objList.ListGUID)
            Dim dicLeft As Dictionary(Of String, SharePointAttachment) = objList.GetAttachmentsFromListItem(1, False, "")
            Assert.Equal({strHost & "sites/team/Lists/Cases/Attachments/1/b.txt"}, dicLeft.Keys)
            ' A dictionary from GetAttachmentsFromListItem, keyed by the file's address, is
            ' accepted too and removes the rest.
            objList.DeleteAttachmentsFromListItem(1, dicLeft, objList.ListGUID)
            ' The item still exists, so the result is an empty dictionary, not Nothing.
            Assert.Empty(objList.GetAttachmentsFromListItem(1, False, ""))
        End Using
    End Sub

End Class
