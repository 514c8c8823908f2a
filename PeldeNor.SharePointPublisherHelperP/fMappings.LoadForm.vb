' Lets the user pick the SharePoint list that an Outlook folder publishes to, and prepares the
' form that maps Outlook fields to that list's columns. LoadForm runs first: it copies the saved
' ConfigureListSetting into the shared tCaseListSiteURL, tCaseListName and tCaseListGUID fields,
' resolves objFolder, and fills the item-type and message-class choices from the folder's default
' item type. It then loads the fields and restores window geometry from objUISettings.
' cmdSharePointListURL_Click and SelectSiteList open fChooseSharePointList and copy the chosen
' list into those same fields. When the list has changed, they look up a saved setting keyed on
' objFolder and the list, and reload the grids. GridResize and SaveUISettings move the grid column
' widths and window size to and from objUISettings.
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Interop

Partial Public Class fMappings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the list chooser and applies the chosen list; the grids are rebuilt only when the
    ''' resulting list URL differs from the one already shown.
    ''' </summary>
    Private Sub cmdSharePointListURL_Click(sender As Object, e As EventArgs) Handles cmdSharePointListURL.Click

10:
        ' The numeric labels give Erl a value, so the shared handler can report which step failed.
        On Error GoTo ErrorHandler

20:
30:
40:
50:
        Dim tSiteURL As String, tListName As String, tListGUID As String
60:
        Dim tPreviousList As String = ""

70:
        ' The current URL is captured before the chooser runs, so it can be compared afterwards.
        If Trim(txtSharePointListURL.Text) <> "" Then
80:
            tPreviousList = Trim(txtSharePointListURL.Text)
90:
        End If

100:
        fChooseList = New fChooseSharePointList
110:
        ' The chooser's saved-settings flag is cleared only when no list is shown yet; otherwise
        ' it keeps its default.
        If Trim(txtSharePointListURL.Text) = "" Then
            fChooseList.blnLoadSavedListSettings = False
        End If
120:
        fChooseList.intListType = GetSharPointListTypeFromOutlookFolderType(OutlookItemType)
130:
        fChooseList.ShowDialog()

140:
        ' From here on errors are ignored, so a failure while applying the selection never reaches
        ' ErrorHandler.
        On Error Resume Next

150:
        If Not fChooseList Is Nothing Then
160:
            tSiteURL = fChooseList.SelectedSiteURL
170:
            tListName = fChooseList.SelectedListName
180:
            tListGUID = fChooseList.SelectedListGUID

190:
            ' Both a site and a list name are required; an empty GUID is still accepted.
            If tSiteURL <> "" And tListName <> "" Then
200:
                tCaseListSiteURL = tSiteURL
210:
                tCaseListName = tListName
220:
                tCaseListGUID = tListGUID
230:
                txtSharePointListURL.Text = fncClearEndSlash(tSiteURL) & "/Lists/" & tListName
240:
                lblWarning.Text = LANG_CONFIGURE_MAPPING_OUTLOOK_AND_SHAREPOINT

250:
                FPS.Visible = True

260:
                ' Case-insensitive, so ".../Lists/Cases" and ".../lists/cases" count as the same
                ' list and nothing is reloaded.
                If LCase(tPreviousList) <> LCase(txtSharePointListURL.Text) Then
270:
                    showProgressDialog()

280:
                    ' Mappings are emptied first, so if no saved setting exists for the new key,
                    ' the current setting keeps its other values but starts with no mappings.
                    ConfigureListSetting.Mappings = New cMappings()

290:
                    ' The key combines the folder's EntryID with the site and list, so objFolder
                    ' must already be set by LoadForm.
                    Dim tKeyName As String = GetKeyNameFolder(objFolder.EntryID, tCaseListSiteURL, tCaseListName)

300:
                    If objTeamSettings.objConfiguredLists.DicList.ContainsKey(tKeyName) Then
310:
                        ' The whole setting object is replaced, so the saved object's own mappings
                        ' take the place of the empty ones created above.
                        ConfigureListSetting = objTeamSettings.objConfiguredLists.DicList(tKeyName)
320:
                    End If

330:
                    ResetGrids()

340:
                    LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID, False)

350:
                    EndProgressDialog()
360:
                    cmdSave.Enabled = True
370:
                    Me.MaximizeBox = True
380:
                    ' The form grows to show the grid, then is centred vertically: a working area
                    ' 1040 high gives Top = (1040 - 650) / 2 = 195.
                    Me.Height = 650
390:
                    On Error Resume Next
400:
                    Me.Top = CInt((Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2)
410:
                    Err.Clear()

420:
                End If
430:
            End If
440:
            fChooseList.Close()
450:
        End If

460:
        On Error Resume Next
470:
        ' The reference is dropped even if closing failed, so the next call always creates a fresh
        ' chooser.
        fChooseList = Nothing
480:
        Err.Clear()
490:
        Exit Sub

ErrorHandler:
500:
        Call subGlobalErrorHandler(Err, Erl, "fMappings.cmdSharePointListURL_Click", "")
    End Sub

    ''' <summary>
    ''' After a Yes confirmation, forgets the chosen list, empties objMappings and shrinks the form
    ''' back to the compact 285-high layout LoadForm uses when no list is set.
    ''' </summary>
    Private Sub cmdClearApp_Click(sender As Object, e As EventArgs) Handles cmdClearApp.Click

10:
        On Error GoTo ErrorHandler

20:
        If (txtSharePointListURL.Text <> "") Then
            Dim tResult As MsgBoxResult
30:
            tResult = MsgBox(LANG_CONFIRMATION_RESET_MAPPING, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "PeldeNor SharePoint Publisher Helper (Personal)")

40:
            If tResult = MsgBoxResult.Yes Then
50:
                txtSharePointListURL.Text = ""
60:
                tCaseListSiteURL = ""
70:
                tCaseListName = ""
80:
                tCaseListGUID = ""
90:
                objMappings = New cMappings
100:
                lblWarning.Text = ""
110:
                cmdSave.Enabled = False
120:
                Me.MaximizeBox = False
130:
                Me.Height = 285
140:
            End If
150:
        End If

160:
        Exit Sub
ErrorHandler:
170:
        Call subGlobalErrorHandler(Err, Erl, "fMappings.cmdSharePointListURL_Click", "")
    End Sub

    ''' <summary>
    ''' Enforces a minimum width of 770, and a minimum height of 500 only once a list is shown,
    ''' since the grid area is hidden otherwise.
    ''' </summary>
    Private Sub fSharePointMapping_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
10:
        On Error Resume Next
20:
        If Me.Width < 770 Then Me.Width = 770

30:
        If txtSharePointListURL.Text <> "" Then
40:
            If Me.Height < 500 Then Me.Height = 500
50:
        End If

60:
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Builds the form from the stored UI values and ConfigureListSetting; must run before any list
    ''' selection, because selection relies on objFolder.
    ''' </summary>
    Public Sub LoadForm()
10:
        On Error GoTo ErrorHandler

20:
        objUISettings = New cUISettings
30:
        objUISettings.ReadMappingUIValues()

40:
50:
        panelCustom.Visible = False
60:
        PanelDefault.Visible = False
70:
        LoadCaptions()
80:
        subSetupGrid()

90:
100:
        Dim tCaseListURL As String
        ' The list URL is built only when a site is stored, so an empty site leaves the box empty
        ' and triggers the compact layout further down.
        With ConfigureListSetting
110:
            tCaseListSiteURL = .ListSiteURL
120:
            tCaseListName = .ListName
130:
            tCaseListGUID = .ListGUID
140:
            tCaseListURL = Trim(.ListSiteURL)
150:
            If tCaseListURL <> "" Then
160:
                tCaseListURL = fncClearEndSlash(tCaseListURL) & "/Lists/" & Trim(.ListName)
170:
            End If
180:
            subSetupGrid() ' make sure we do not have po problems
190:
            ' Empty codes become "0" so the CInt conversions below never receive an empty string,
            ' which would raise an error.
            If .strMailPostType = "" Then .strMailPostType = "0"
200:
            If .strFormType = "" Then .strFormType = "0"

210:
            ' The stored folder path is tried first; if it does not resolve, the root folder is
            ' used, with errors suppressed only for that lookup.
            objFolder = funcFolderFromPathRDO(.strFolderPath, False)
220:
            If objFolder Is Nothing Then
230:
                On Error Resume Next
240:
                objFolder = objRdoSession.GetFolderFromID(RootFolderEntryID, RootFolderStoreID)
250:
                Err.Clear()
260:
            End If
270:
        End With
280:
        On Error GoTo ErrorHandler

290:
        If objFolder Is Nothing = False Then
300:
            With lvTypes.Items
310:
                ' Only one type entry is added, matching the folder's default item type; any other
                ' item type adds none.
                Select Case objFolder.DefaultItemType
                    Case OlItemType.olMailItem, OlItemType.olPostItem
320:
                        .Add("Mail", "Mail", "Mail")
330:
                    Case OlItemType.olAppointmentItem
340:
                        .Add("Appointment", "Appointment", "Appointment")
350:
                    Case OlItemType.olTaskItem
360:
                        .Add("Task", "Task", "Task")
370:
                    Case OlItemType.olJournalItem
380:
                        .Add("Journal", "Journal", "Journal")
390:
                    Case OlItemType.olContactItem
400:
                        .Add("Contact", "Contact", "Contact")
410:
                End Select
            End With

420:
            txtCurrentFolder.Text = objFolder.FolderPath
430:
            lblFormCaption.Text = objFolder.Name & " : " & LANG_WHICH_FORM_TO_USE
440:
            cboClass.Items.Clear()
450:
            cboPostMail.Items.Clear()
460:
            panelPostMail.Visible = False
470:
            ' Mail and post folders offer both IPM.Note and IPM.Post plus the Mail/Post panel;
            ' appointment, task and contact folders offer a single class.
            Select Case objFolder.DefaultItemType
                Case OlItemType.olMailItem, Outlook.OlItemType.olPostItem
480:
                    cboClass.Items.Add("IPM.Note")
490:
                    cboClass.Items.Add("IPM.Post")
500:
                    cboPostMail.Items.Add("Mail")
510:
                    cboPostMail.Items.Add("Post")
520:
                    panelPostMail.Visible = True

530:
                Case OlItemType.olAppointmentItem
540:
                    lblDefaultClass.Text = "IPM.Appointment"
550:
                    cboClass.Items.Add("IPM.Appointment")

560:
                Case OlItemType.olTaskItem
570:
                    lblDefaultClass.Text = "IPM.Task"
580:
                    cboClass.Items.Add("IPM.Task")

590:
                Case OlItemType.olContactItem
600:
                    lblDefaultClass.Text = "IPM.Contact"
610:
                    cboClass.Items.Add("IPM.Contact")

620:
            End Select

630:
            txtMessageClass.Text = Trim(ConfigureListSetting.strMessageClass)
640:
            ' Form type "0" and "1" load fields from a fixed class; any other code builds the
            ' class from the combo, e.g. mail/post type "1" selects IPM.Post and a message class
            ' "Case" gives "IPM.Post.Case".
            If ConfigureListSetting.strFormType = "0" Then
650:
                LoadFields("")
660:
            ElseIf ConfigureListSetting.strFormType = "1" Then
670:
                If CInt(ConfigureListSetting.strMailPostType) = 1 Then
680:
                    LoadFields("IPM.Post")
690:
                Else
700:
                    LoadFields("")
710:
                End If
720:
            Else
                Dim tMessageClass As String
730:
                If cboClass.Items.Count > 0 Then
740:
                    cboClass.SelectedIndex = CInt(ConfigureListSetting.strMailPostType)
750:
                End If
760:
                If Trim(ConfigureListSetting.strMessageClass) <> "" Then
770:
                    tMessageClass = cboClass.Text & "." & Trim(ConfigureListSetting.strMessageClass)
780:
                Else
790:
                    tMessageClass = cboClass.Text
800:
                End If
810:
                LoadFields(tMessageClass)
820:
            End If

830:
            ' blnJustLoaded is held True only while the option buttons and combos below are set
            ' from the saved values.
            blnJustLoaded = True
840:
            Select Case CInt(ConfigureListSetting.strFormType)
                Case 0
850:
                    optRetrieveFirstItem.Checked = True
860:
                Case 1
870:
                    optDefaultForm.Checked = True
880:
                Case 2
890:
                    optCustomForm.Checked = True
900:
            End Select

910:
            ' Selections are applied again after the option buttons change, so the saved index is
            ' the one left showing.
            If cboClass.Items.Count > 0 Then
920:
                cboClass.SelectedIndex = CInt(ConfigureListSetting.strMailPostType)
930:
            End If

940:
            If cboPostMail.Items.Count > 0 Then
950:
                cboPostMail.SelectedIndex = CInt(ConfigureListSetting.strMailPostType)
960:
            End If

970:
            blnJustLoaded = False
980:
            ' The URL box is filled only after the choices above are set; a non-empty URL loads
            ' the list, an empty one collapses the form.
            txtSharePointListURL.Text = tCaseListURL
990:
            If Trim(txtSharePointListURL.Text) <> "" Then
1000:
                LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID, False)
1010:
            Else
1020:
                cmdSave.Enabled = False
1030:
                Me.MaximizeBox = False
1040:
                Me.Height = 285
1050:
            End If

1060:
            EndProgressDialog()

1070:
        End If

1080:
        ' Column widths are applied whether or not a folder was found.
        GridResize()

1090:
        With objUISettings
1100:
            Me.WindowState = CInt(.MappingUI_WindowState)

1110:
            ' A saved minimized state is turned into Normal so the form never opens minimized;
            ' otherwise the saved size is raised to at least 730 wide, and 500 high when a list is
            ' shown.
            If Me.WindowState = FormWindowState.Minimized Then
1120:
                Me.WindowState = FormWindowState.Normal
1130:
            Else
1140:
                If .MappingUI_Width < 730 Then .MappingUI_Width = 730

1150:
                If txtSharePointListURL.Text <> "" Then
1160:
                    If .MappingUI_Height < 500 Then .MappingUI_Height = 500
1170:
                End If

1180:
                Err.Clear()

1190:
                Me.Width = .MappingUI_Width
1200:
                Me.Height = .MappingUI_Height

1210:
            End If

1220:
        End With
1230:
        Exit Sub

ErrorHandler:
1240:
        Call subGlobalErrorHandler(Err, Erl, "fMappings.LoadForm", "")
    End Sub

    ''' <summary>
    ''' Applies the stored widths to the three grid columns and then sorts on column 0; errors are
    ''' ignored so a missing grid or sheet is skipped.
    ''' </summary>
    Public Sub GridResize()
10:
        On Error Resume Next
20:
        With FPS.ActiveSheet
30:
            .Columns(0).Width = objUISettings.MappingUI_OutlookFieldWidth
40:
            .Columns(1).Width = objUISettings.MappingUI_DataTypeWidth
50:
            .Columns(2).Width = objUISettings.MappingUI_SharePointFieldWidth
60:
            .SortRows(0, True, True)
70:
        End With
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Column widths are always stored, the window state unless minimized, and the size only in
    ''' Normal state, so a maximized size never replaces the restore size.
    ''' </summary>
    Private Sub SaveUISettings()
10:
        On Error GoTo ErrorHandler

20:
        With objUISettings
30:
            .MappingUI_OutlookFieldWidth = CInt(FPS.ActiveSheet.Columns(0).Width)
40:
            .MappingUI_DataTypeWidth = CInt(FPS.ActiveSheet.Columns(1).Width)
50:
            .MappingUI_SharePointFieldWidth = CInt(FPS.ActiveSheet.Columns(2).Width)

60:
            If Me.WindowState <> FormWindowState.Minimized Then
70:
                .MappingUI_WindowState = CInt(Me.WindowState)
80:
            End If

90:
            If Me.WindowState = FormWindowState.Normal Then
100:
                .MappingUI_Width = Me.Width
110:
                .MappingUI_Height = Me.Height
120:
            End If

130:
        End With
        objUISettings.SaveMappingUIValues()

140:
        Exit Sub
ErrorHandler:
150:
        Call subGlobalErrorHandler(Err, Erl, "fMappings.SaveUISettings", "")
    End Sub

    ''' <summary>
    ''' Does the same selection work as the button handler but returns True only when a site and
    ''' list were chosen; stays False on cancel or error.
    ''' </summary>
    Public Function SelectSiteList() As Boolean
10:
        On Error GoTo ErrorHandler

20:
        Dim tSiteURL As String, tListName As String, tListGUID As String
30:
40:
50:
60:
        Dim tPreviousList As String = ""

70:
        If Trim(txtSharePointListURL.Text) <> "" Then
80:
            tPreviousList = Trim(txtSharePointListURL.Text)
90:
        End If

100:
        ' TopMost is turned off so this form does not stay above the chooser dialog.
        Me.TopMost = False

110:
        fChooseList = New fChooseSharePointList
        fChooseList.intListType = GetSharPointListTypeFromOutlookFolderType(OutlookItemType)
120:
        fChooseList.ShowDialog()
140:
        On Error Resume Next

150:
        If Not fChooseList Is Nothing Then
160:
            tSiteURL = fChooseList.SelectedSiteURL
170:
            tListName = fChooseList.SelectedListName
180:
            tListGUID = fChooseList.SelectedListGUID

190:
            If tSiteURL <> "" And tListName <> "" Then
200:
                SelectSiteList = True
210:
                tCaseListSiteURL = tSiteURL
220:
                tCaseListName = tListName
230:
                tCaseListGUID = tListGUID
240:
                txtSharePointListURL.Text = fncClearEndSlash(tSiteURL) & "/Lists/" & tListName
250:
                lblWarning.Text = LANG_CONFIGURE_MAPPING_OUTLOOK_AND_SHAREPOINT
260:
                FPS.Visible = True

270:
                If LCase((tPreviousList)) <> LCase(txtSharePointListURL.Text) Then

280:
                    showProgressDialog()
290:
                    ConfigureListSetting.Mappings = New cMappings()

300:
                    Dim tKeyName As String = GetKeyNameFolder(objFolder.EntryID, tCaseListSiteURL, tCaseListName)

310:
                    If objTeamSettings.objConfiguredLists.DicList.ContainsKey(tKeyName) Then
320:
                        ConfigureListSetting = objTeamSettings.objConfiguredLists.DicList(tKeyName)
330:
                    End If

340:
                    ResetGrids()

350:
                    LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID, False)

360:
                    EndProgressDialog()

370:
                    cmdSave.Enabled = True
380:
                    Me.MaximizeBox = True
390:
                    Me.Height = 650
400:
                    On Error Resume Next
410:
                    Me.Top = CInt((Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2)
420:
                    Err.Clear()

430:
                End If
440:
            Else
450:
                SelectSiteList = False
460:
            End If

470:
            fChooseList.Close()

480:
        End If

490:
        On Error Resume Next
500:
        fChooseList = Nothing
510:
        Err.Clear()

520:
        ' When called while the form is hidden, a successful choice goes on to show the form
        ' modally.
        If Me.Visible = False And SelectSiteList Then
530:
            Me.ShowDialog()
540:
        End If

550:
        Exit Function

ErrorHandler:
560:
        Call subGlobalErrorHandler(Err, Erl, "fMappings.SelectSiteList", "")
    End Function

End Class
