Imports System.Reflection
Imports Microsoft.Office.Interop
Imports Microsoft.SharePoint.Client
Imports PeldeNor.SharePointPublisherHelperP

''' <summary>
''' The mapping dialogs with their grid, the list picker with its progress bar and the error
''' report, opened and used as the processor opens them.
''' </summary>
Public Class FormsTests

    ''' <summary>
    ''' strSite is set by NewList; strGUID is passed to CreateNewList and then used to address the
    ''' new list.
    ''' </summary>
    Private strSite As String
    Private strGUID As String = ""

    ''' <summary>
    ''' A new site holding the list "Cases" with the given extra columns.
    ''' </summary>
    Private Sub NewList(ParamArray strColumns() As String)
        TestEnvironment.Reset()
        ' The GUID in "N" format (32 hex digits without hyphens) gives each test a site of its
        ' own.
        Dim strHost As String = "portal-" & Guid.NewGuid().ToString("N") & ".example"
        ' The site's folder is created under the directory named by SHAREPOINT_STANDIN_ROOT before
        ' the site is opened.
        IO.Directory.CreateDirectory(IO.Path.Combine(Environment.GetEnvironmentVariable("SHAREPOINT_STANDIN_ROOT"), strHost, "sites", "team"))
        strSite = "http://" & strHost & "/sites/team"
        Dim objSite As New cSharePointConnection(strSite)
        Assert.True(objSite.GetWebSite(New Dictionary(Of String, cField), New Dictionary(Of String, cField), True, "", 0))
        ' Each step is asserted, so a failure here stops the test before any dialog is shown.
        Assert.True(objSite.CreateNewList("Cases", "", ListTemplateType.GenericList, strGUID))
        Dim colFields As New Collection
        For Each strColumn As String In strColumns
            colFields.Add(NewFieldSP(strColumn, FieldType.Text))
        Next
        ' AddNewFields runs only when extra columns were asked for, each added as a Text field,
        ' through a connection addressed by site, list name and GUID.
        If colFields.Count > 0 Then Assert.True(New cSharePointConnection(strSite, "Cases", strGUID).AddNewFields(colFields))
    End Sub

    ''' <summary>
    ''' What the processor does before it shows a mapping dialog.
    ''' </summary>
    Private Shared Function StartProcessor() As Outlook.MAPIFolder
        ' The order matters: Redemption first, then the RDO session, the support fields and the
        ' shared objTeamSettings, and last the Inbox from a new Outlook application. Each test
        ' pairs this with subShutdownRdoSession.
        funcStartRedemption()
        StartRdoSession()
        LoadSupportFields()
        objTeamSettings = New cGlobalSettings()
        objTeamSettings.ReadSettings(False)
        Return New Outlook.Application().GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
    End Function

    ''' <summary>
    ''' Signs in with the account the program runs under and names a new column "Case owner";
    ''' other dialogs are cancelled.
    ''' </summary>
    Private Shared Function Answer(frmDialog As Form) As DialogResult
        If frmDialog.Name = "login" Then
            ' The enum value is used as the index, so the combo's items must be in the enum's
            ' order.
            CType(frmDialog.Controls("cboAuthenticationMode"), ComboBox).SelectedIndex = SPAuthenticationMode.DefaultCredentials
            Return DialogResult.OK
        ElseIf frmDialog.Text = LANG_FIELD_NAME Then
            frmDialog.Controls.OfType(Of TextBox).Single().Text = "Case owner"
            Return DialogResult.OK
        End If
        ' Cancel covers every other dialog, such as New Site and the field chooser.
        Return DialogResult.Cancel
    End Function

    Private Shared Function Grid(frmMapping As Form) As DataGridView
        ' The grid is the first child of the control named "FPS".
        Return CType(frmMapping.Controls.Find("FPS", True)(0).Controls(0), DataGridView)
    End Function

    Private Shared Function Row(grdFields As DataGridView, strOutlookField As String) As DataGridViewRow
        ' Rows are matched by the Outlook field in cell 0; Single throws when the field is missing
        ' or listed twice.
        Return grdFields.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = strOutlookField)
    End Function

    ''' <summary>
    ''' Opens the combo cell of the row's SharePoint column, as a user does, and returns its choices;
    ''' with strChoice it picks that one and closes the list.
    ''' </summary>
    Private Shared Function Choose(grdFields As DataGridView, strOutlookField As String, Optional strChoice As String = Nothing) As String()
        ' Cell 2 is the SharePoint column. BeginEdit(True) starts editing, so EditingControl holds
        ' the cell's combo.
        grdFields.CurrentCell = Row(grdFields, strOutlookField).Cells(2)
        grdFields.BeginEdit(True)
        Dim cboChoices = CType(grdFields.EditingControl, ComboBox)
        ' The choices are copied before anything is picked, so a choice that opens a dialog can't
        ' change the returned list.
        Dim arrChoices = cboChoices.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray()
        cboChoices.DroppedDown = True
        If strChoice IsNot Nothing Then cboChoices.SelectedItem = strChoice
        cboChoices.DroppedDown = False
        ' A fixed ten passes of DoEvents let queued messages run, such as the prompt opened by a
        ' choice and the cell taking its new value. Nothing waits on a condition.
        For intPass As Integer = 1 To 10
            Application.DoEvents()
        Next
        Return arrChoices
    End Function

    Private Shared Sub Click(frmForm As Form, strButton As String)
        CType(frmForm.Controls.Find(strButton, True)(0), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub ANewColumnPickedInTheMappingGridIsAddedToTheListAndMapped()
        Using objDialogs As New Dialogs(AddressOf Answer)
            ' With no extra columns, the list offers only its default columns; Title is the one
            ' expected.
            NewList()
            Dim oufInbox = StartProcessor()
            Dim objList As New cConfiguredList With {.EntryID = oufInbox.EntryID, .strFolderPath = oufInbox.FolderPath, .ListSiteURL = strSite,
                .ListName = "Cases", .ListGUID = strGUID, .blnFolderSpecific = True, .Mappings = New cMappings}
            objList.Mappings.dicList.Add("Subject", New cMapping With {.OutlookField = "Subject", .SharePointField = "Title"})
            ' fChooseList and fMappingDialog are shared fields, set before LoadForm.
            fChooseList = New fChooseSharePointList
            fMappingDialog = New fMappings
            fMappingDialog.ConfigureListSetting = objList
            fMappingDialog.LoadForm()
            fMappingDialog.Show()
            Dim grdFields = Grid(fMappingDialog)

            ' The Outlook field and its type are locked; the saved mapping shows in the SharePoint column.
            Assert.Equal({"Subject", "Text", "Title"}, Row(grdFields, "Subject").Cells.Cast(Of DataGridViewCell).Take(3).Select(Function(c) CStr(c.Value)))
            Assert.True(Row(grdFields, "Subject").Cells(1).ReadOnly)
            Assert.False(Row(grdFields, "Subject").Cells(2).ReadOnly)
            ' Choosing "[NEW LIST FIELD]" opens the field-name prompt, where Answer types "Case
            ' owner". The returned choices are the blank entry, the marker and Title, read before
            ' the new column existed.
            Assert.Equal({" ", "[NEW LIST FIELD]", "Title"}, Choose(grdFields, "SenderName", "[NEW LIST FIELD]"))

            Assert.Equal("Case owner", Row(grdFields, "SenderName").Cells(2).Value)
            ' Once added, the new column is offered to the other rows too.
            Assert.Contains("Case owner", Choose(grdFields, "To"))
            fMappingDialog.Close()
            subShutdownRdoSession()
        End Using
        Dim blnPass As Boolean
        ' Checked through a new connection after the session ends, so the column must exist on the
        ' site, not only in the grid.
        Assert.Contains("Case owner", New cSharePointConnection(strSite, "Cases", strGUID).GetListFields(blnPass).dicList.Values.Select(Function(f) f.Caption))
    End Sub

    <Fact>
    Public Sub AColumnChosenInTheCommonMappingGridIsSavedForTheList()
        Using objDialogs As New Dialogs(AddressOf Answer)
            NewList("From whom")
            Dim objSaved As New cGlobalSettings
            ' A common list, not folder-specific, is saved under its GetKeyName key before the
            ' processor starts, so the processor reads it.
            Dim objList As New cConfiguredList With {.ListSiteURL = strSite, .ListName = "Cases", .ListGUID = strGUID, .Mappings = New cMappings}
            objList.Mappings.dicList.Add("Subject", New cMapping With {.OutlookField = "Subject", .SharePointField = "Title"})
            objSaved.objConfiguredListsMail.DicList.Add(GetKeyName(strSite, "Cases"), objList)
            objSaved.SaveConfiguredList("ConfiguredListsMail", objSaved.objConfiguredListsMail.ToStringValues)
            Dim oufInbox = StartProcessor()
            ' The user edits the mail list in the list of common lists.
            fCommonList = New fChooseCommonLists
            fCommonList.oufFolder = objRdoSession.GetFolderFromID(oufInbox.EntryID, oufInbox.StoreID)
            fCommonList.OutlookTypeTag = PreviousSelectedTab
            fCommonList.Show()
            ' The saved list is the only one, so it is item 0.
            CType(fCommonList.Controls.Find("lvLists", True)(0), ListView).Items(0).Selected = True
            Click(fCommonList, "cmdEditLink")
            fChooseList = New fChooseSharePointList
            fCommonMappingDialog = New fCommonMappings
            ' After cmdEditLink, the list to edit is looked up by SelectedKey in
            ' CommonConfiguredLists.
            objSelectedConfigureList = GetConfigureObjectFromDictionary(SelectedKey, CommonConfiguredLists)
            fCommonMappingDialog.ConfigureListSetting = objSelectedConfigureList
            fCommonMappingDialog.LoadForm()
            fCommonMappingDialog.Show()

            Assert.Equal({" ", "[NEW LIST FIELD]", "From whom", "Title"}, Choose(Grid(fCommonMappingDialog), "SenderName", "From whom"))
            ' New columns asked for and the field chooser cancelled: the mapped columns stay the list's.
            CType(GetType(fCommonMappings).GetProperty("ForTheFollowingFieldsToolStripMenuItem", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fCommonMappingDialog), ToolStripMenuItem).PerformClick()
            Click(fCommonMappingDialog, "cmdSave")
            subShutdownRdoSession()
        End Using

        Dim objRead As New cGlobalSettings
        objRead.ReadSettings(False)
        Dim objMappings = objRead.objConfiguredListsMail.DicList(GetKeyName(strSite, "Cases")).Mappings
        ' SharePoint encodes a space in an internal name as _x0020_, so "From whom" is stored as
        ' "From_x0020_whom". The count of 2 shows the cancelled chooser added no mappings.
        Assert.Equal({"From_x0020_whom", "Title"}, {objMappings.GetSharePointField("SenderName"), objMappings.GetSharePointField("Subject")})
        Assert.Equal(2, objMappings.dicList.Count)
    End Sub

    ''' <summary>
    ''' A custom journal form, built on the journal's class IPM.Activity, offers the journal's fields.
    ''' </summary>
    <Fact>
    Public Sub ACustomJournalFormOffersTheJournalsFields()
        Using objDialogs As New Dialogs(AddressOf Answer)
            NewList()
            StartProcessor()
            ' The journal mode is set before LoadForm, so the grid is built from the journal's
            ' fields.
            DefaultFolderMode = enDefaultFolderMode.JournalFolder
            fChooseList = New fChooseSharePointList
            fCommonMappingDialog = New fCommonMappings
            fCommonMappingDialog.ConfigureListSetting = New cConfiguredList With {.ListSiteURL = strSite, .ListName = "Cases", .ListGUID = strGUID,
                .strFormType = "2", .strMailPostType = "0", .strMessageClass = "Call", .Mappings = New cMappings}
            fCommonMappingDialog.LoadForm()
            fCommonMappingDialog.Show()

            Assert.Contains("BillingInformation", Grid(fCommonMappingDialog).Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))
            fCommonMappingDialog.Close()
            subShutdownRdoSession()
        End Using
    End Sub

    <Fact>
    Public Sub TheListPickerShowsItsProgressBarWhileReadingTheSiteAndGivesTheMappingGridTheListsColumns()
        ' Both are set inside the dialog callback and checked after the Using block.
        Dim blnBarShown As Boolean, arrChoices As String() = Nothing
        Using objDialogs As New Dialogs(
            Function(frmDialog)
                Select Case frmDialog.Name
                    Case "fChooseSharePointList"
                        ' The user asks for the site's lists, opens New Site and cancels it, then
                        ' chooses the list. The rest runs after this answer, so that New Site gets its own.
                        frmDialog.Controls.Find("txtSiteURL", True)(0).Text = strSite
                        Click(frmDialog, "cmdRetrieveLists")
                        Dim pbBusy = frmDialog.Controls.Find("pb", True)(0)
                        ' The bar is read as soon as the click returns, so it must be showing
                        ' while the site is read.
                        blnBarShown = pbBusy.Visible
                        frmDialog.BeginInvoke(New MethodInvoker(
                            Sub()
                                ' The loop pumps messages until the bar hides, meaning the lists
                                ' have been read and the tree is filled.
                                Do While pbBusy.Visible
                                    Application.DoEvents()
                                Loop
                                Dim tvSites = CType(frmDialog.Controls.Find("tvSites", True)(0), TreeView)
                                ' OnNodeMouseClick is protected and is invoked by reflection.
                                ' Setting SelectedNode would not raise NodeMouseClick as a click
                                ' does.
                                Dim mtdClick = GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance)
                                mtdClick.Invoke(tvSites, {New TreeNodeMouseClickEventArgs(tvSites.Nodes(0), MouseButtons.Left, 1, 0, 0)})
                                Click(frmDialog, "cmdNewSite")
                                ' The list is found among the children of the first node by its
                                ' text, "Cases".
                                mtdClick.Invoke(tvSites, {New TreeNodeMouseClickEventArgs(tvSites.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Cases"), MouseButtons.Left, 1, 0, 0)})
                                Click(frmDialog, "cmdConfirm")
                            End Sub))
                        Return DialogResult.None
                    Case "fMappings"
                        ' The choices are only read here; the dialog then falls through to Answer
                        ' and is cancelled.
                        arrChoices = Choose(Grid(frmDialog), "SenderName")
                End Select
                Return Answer(frmDialog)
            End Function)
            NewList("From whom")
            ' A new folder list: the processor opens the picker from the mapping dialog.
            Dim oufInbox = StartProcessor()
            fChooseList = New fChooseSharePointList
            fMappingDialog = New fMappings
            ' The settings name no site or list, so SelectSiteList has to open the picker.
            fMappingDialog.ConfigureListSetting = New cConfiguredList With {.EntryID = oufInbox.EntryID, .strFolderPath = oufInbox.FolderPath, .blnFolderSpecific = True, .Mappings = New cMappings}
            fMappingDialog.LoadForm()
            Assert.True(fMappingDialog.SelectSiteList())
            ' Login entries are left out of the comparison.
            Assert.Equal({"fChooseSharePointList", "frmNewSite", "fMappings"}, objDialogs.Seen.Select(Function(s) s.Split(":"c)(0)).Where(Function(s) s <> "login"))
            subShutdownRdoSession()
        End Using
        Assert.True(blnBarShown)
        Assert.Equal({" ", "[NEW LIST FIELD]", "From whom", "Title"}, arrChoices)
    End Sub

    <Fact>
    Public Sub AnErrorIsShownInTheErrorReport()
        TestEnvironment.Reset()
        Dim strReport As String = "", strHelp As String = ""
        Using objDialogs As New Dialogs(
            Function(frmDialog)
                strReport = frmDialog.Controls.Find("txtReport", True)(0).Text
                strHelp = frmDialog.Controls.Find("Label3", True)(0).Text
                Return DialogResult.Cancel
            End Function)
            Try
                ' Err.Raise(5) fills the Err object that the Catch block hands to the handler,
                ' together with 40 as the line and the function's name.
                Err.Raise(5)
            Catch
                subGlobalErrorHandler(Err, 40, "FormsTests.AnErrorIsShownInTheErrorReport")
            End Try
            Assert.Equal({"frmErrorReport"}, objDialogs.Seen.Select(Function(s) s.Split(":"c)(0)))
        End Using
        ' The report puts the line and the function on consecutive lines, separated by CRLF.
        Assert.Contains("At Line: 40" & vbCrLf & "In Function: FormsTests.AnErrorIsShownInTheErrorReport", strReport)
        Assert.Contains("Exception Number: 5", strReport)
        ' The help label must have some text.
        Assert.NotEqual("", strHelp)
    End Sub

End Class
