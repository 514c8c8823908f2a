''' <summary>
''' Form to configure mapping for Mail Items, Post Items, Appointments, Contacts, Tasks and Journals.
''' </summary>
Public Class fCommonMappings
    ''' <summary>
    ''' SharePoint fields of the chosen list, filled by LoadSPList through GetListFields.
    ''' ApplyMappings builds each row's drop-down from it. cmdSave and AddUpdateChoiceItems turn
    ''' grid captions back into internal names through it, and AutoCreateFields copies it before
    ''' creating fields. It stays Nothing until a list has loaded, which is why ApplyMappings checks
    ''' it first.
    ''' </summary>
    Private objListFields As cSharePointFields
    ''' <summary>
    ''' Mappings built by the last cmdSave click, keyed by Outlook field name. cmdExit sets it to
    ''' Nothing and cmdClearApp sets it to an empty cMappings, so its state after the form hides
    ''' differs on each of these three paths.
    ''' </summary>
    Public objMappings As cMappings
    ''' <summary>
    ''' Configuration of the list being edited. LoadForm reads it without a Nothing check, so it
    ''' must be assigned before LoadForm runs. ApplyMappings reapplies its Mappings, and the
    ''' form-type and class handlers write strFormType, strMailPostType and strMessageClass into it.
    ''' cmdSave fills its list fields and stores it in CommonConfiguredLists. SelectSiteList may
    ''' swap it for the saved entry of a newly chosen list.
    ''' </summary>
    Public ConfigureListSetting As cConfiguredList
    ''' <summary>
    ''' Site URL of the list in use; LoadForm copies it from ConfigureListSetting and SelectSiteList
    ''' sets it from the chooser. Together with the two fields below it opens every SharePoint
    ''' connection made here, and together with the list name it forms the key into
    ''' CommonConfiguredLists.
    ''' </summary>
    Public tCaseListSiteURL As String
    ''' <summary>
    ''' List name paired with the site URL; it is appended after "/Lists/" to build the address
    ''' shown in txtSharePointListURL.
    ''' </summary>
    Public tCaseListName As String
    ''' <summary>
    ''' List GUID passed to each connection alongside the site and name; cmdClearApp empties all
    ''' three together.
    ''' </summary>
    Public tCaseListGUID As String

    ''' <summary>
    ''' Outlook folder returned by GetDefaultOutlookFolderRDO in LoadForm, held late-bound. Its
    ''' DefaultItemType picks the message classes and field sets, and its Items.Add creates the
    ''' scratch item that LoadFields reads for custom-form properties. While it is Nothing,
    ''' LoadFields and GetMessageClass do nothing and LoadForm skips the whole grid setup.
    ''' </summary>
    Private objFolder As Object = Nothing
    ''' <summary>
    ''' True only while LoadForm sets the radio buttons and combo boxes. LoadFields returns at once
    ''' while it is set, and the cboPostMail and optCustomForm handlers skip their reloads, so
    ''' restoring saved values does not trigger repeated Outlook field loads.
    ''' </summary>
    Private blnJustLoaded As Boolean = False
    ''' <summary>
    ''' Outlook fields shown in the grid, keyed by field name, which is also the text in column 0.
    ''' Each LoadFields call replaces it with a new instance, so it matches the last load;
    ''' AutoCreateFields looks grid rows up in it by that text.
    ''' </summary>
    Private objOutlookFields As cOutlookFields
    ''' <summary>
    ''' Item type of objFolder, stored by LoadFields. SelectSiteList passes it to the list chooser
    ''' and AutoCreateFields uses it to pick predefined field pairs. Until LoadFields runs it holds
    ''' the enum's zero value, olMailItem.
    ''' </summary>
    Private OutlookItemType As Microsoft.Office.Interop.Outlook.OlItemType
    ''' <summary>
    ''' Reset grids of Sharepoint fields.
    ''' </summary>
    Private Sub ResetGrids()
10:     On Error GoTo L0
        ' Blanks the SharePoint column on every row before a different list loads, so no caption
        ' from the previous list stays in the grid. Resume Next inside the loop lets the remaining
        ' rows be cleared if one SetText fails.
        Dim lngRow As Integer, strListSP As String

20:     With FPS.ActiveSheet
30:         For lngRow = 0 To (.RowCount - 1)
40:             strListSP = ""
50:             On Error Resume Next
60:             .SetText(lngRow, 2, strListSP)
70:             Err.Clear()
80:         Next
90:     End With
        Exit Sub
L0:
100:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.ResetGrids", "")
    End Sub
    ''' <summary>
    ''' Load the sharepoint fields
    ''' </summary>
    ''' <param name="strURL">Site URL</param>
    ''' <param name="strListName">List name to be loaded.</param>
    ''' <remarks></remarks>
    Private Sub LoadSPList(ByVal strURL As String, ByVal strListName As String, ByVal strListGUID As String, _
                           Optional ByVal blnReload As Boolean = False)
10:     On Error GoTo L0
20:     Dim blnConn As Boolean = True
30:     Dim objclient As cSharePointConnection = Nothing

40:     objclient = ConnectToSharePointListCommonCode(strURL, strListName, strListGUID, True)

50:     If objclient Is Nothing Then Exit Sub

60:     objListFields = objclient.GetListFields(blnConn)
70:     If blnConn Then
80:         If objListFields IsNot Nothing Then
90:             If objListFields.dicList.Count > 0 Then
100:                ApplyMappings(blnReload)
110:            Else
120:                lblWarning.Text = Replace(mLanguages.LANG_SHAREPOINT_LIST_DOES_NOT_EXIST, "[X]", Me.txtSharePointListURL.Text)
130:                txtSharePointListURL.Text = ""
140:            End If
150:        End If
160:    End If
170:    Exit Sub
' LoadSPList connects through ConnectToSharePointListCommonCode and reads the list fields. When
' there are any, it hands them to ApplyMappings. A list with no fields instead shows the
' not-exists warning with [X] replaced by the current address text and empties that text box. A
' Nothing client returns quietly, and a False blnConn skips the grid update. Errors from these
' steps are reported here.
L0:
180:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.LoadSPList", "")
    End Sub
    ''' <summary>
    ''' Loading grid displaying Oultook and SharePoint fields
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ApplyMappings(Optional ByVal blnReload As Boolean = False)
10:     On Error GoTo L0
        ' Each row that has a data type in column 1 gets a new combo cell. The cell's list comes
        ' from objListFields.ToListBox, which is given that data type text, and rows with no data
        ' type keep their old cell type. With blnReload False, the Outlook columns are locked
        ' again and the saved ConfigureListSetting.Mappings are written into column 2. Reloads
        ' after field creation pass True, so choices already made in the grid are kept.
        Dim lngRow As Long, strListSP As String, cbo As FarPoint.Win.Spread.CellType.ComboBoxCellType, _
           lstListSP As ListBox

20:     If objListFields Is Nothing Then Exit Sub

70:     If objListFields.dicList.Count > 0 Then
80:         For lngRow = 0 To (FPS.ActiveSheet.RowCount - 1)
90:             With FPS.ActiveSheet
110:                strListSP = .GetText(lngRow, 1)
120:                If strListSP <> "" Then
130:                    cbo = New FarPoint.Win.Spread.CellType.ComboBoxCellType()
140:                    .Cells(lngRow, 2).CellType = cbo
150:                    lstListSP = New ListBox
160:                    objListFields.ToListBox(lstListSP, strListSP)
170:                    lstListSP.BackColor = Color.Beige
180:                    lstListSP.BorderStyle = BorderStyle.Fixed3D
190:                    lstListSP.ForeColor = Color.Red
200:                    lstListSP.ItemHeight = 30
210:                    lstListSP.Sorted = True
220:                    cbo.ListControl = lstListSP
230:                End If
240:            End With
            Next
250:        If Not blnReload Then
260:            LockCells(0, 1, 0, FPS.ActiveSheet.RowCount - 1, True)
270:            ApplySelectedMapping(ConfigureListSetting.Mappings)
280:        End If
290:    End If
300:    Exit Sub
' An error on any row stops the loop here, so later rows keep their previous cell type and no
' saved mapping is applied.
L0:
310:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.ApplyMappings", "")
    End Sub
    ''' <summary>
    ''' Apply saved mapping to the fields.
    ''' </summary>
    ''' <param name="objMappings">Saved Mapping</param>
    ''' <remarks></remarks>
    Private Sub ApplySelectedMapping(ByVal objMappings As cMappings, Optional ByVal blnShowAppliedMappingCount As Boolean = False)
10:     On Error GoTo L0
        ' Each saved mapping is compared with every row's Outlook field name without regard to
        ' case, so the grid's sort order does not matter. A match is applied only when the mapped
        ' internal name is still a key of objListFields, and the cell receives that field's
        ' caption, not its internal name. Example: three saved mappings where one points at a
        ' deleted list column give 2 applied out of 3, which the optional message reports.
        Dim Row As Long, objMapping As cMapping, strListOL As String, strListSP As String, objSPField As cSharePointField
70:     Dim tMappedCount As Integer = objMappings.dicList.Count
80:     Dim tMappedCountApplied As Integer = 0

90:     For Each objMapping In objMappings.dicList.Values
100:        For Row = 0 To (FPS.ActiveSheet.RowCount - 1)
110:            strListOL = FPS.ActiveSheet.GetText(Row, 0)
120:            If LCase(strListOL) = LCase(objMapping.OutlookField) Then
130:                If objListFields.dicList.ContainsKey(objMapping.SharePointField) Then
140:                    tMappedCountApplied = tMappedCountApplied + 1
150:                    objSPField = objListFields.dicList(objMapping.SharePointField)
160:                    strListSP = objSPField.Caption
170:                    FPS.ActiveSheet.SetText(Row, 2, strListSP)
180:                End If
190:            End If
200:        Next
210:    Next

220:    If blnShowAppliedMappingCount Then
230:        If tMappedCountApplied = tMappedCount Then
240:            lblWarning.Text = "All " & tMappedCount & " mapped fields association applied successfully!"
250:        Else
260:            lblWarning.Text = "Only " & tMappedCountApplied & " mapped fields association applied out of " & tMappedCount
270:        End If
280:    End If

290:    Exit Sub
' When the handler runs, the applied count is not shown.
L0:
300:    subGlobalErrorHandler(Err, Erl, "fMappings.ApplySelectedMapping", "")
    End Sub
    ''' <summary>
    ''' Setup grid view for display of mapping.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetupGrid()
10:     On Error GoTo L0
        ' Grid layout: column 0 holds the Outlook field and column 1 its data type. Column 2 holds
        ' the SharePoint field and is the only editable column once LockCells runs. Column 3 is a
        ' hidden user-defined flag read by LoadBackColorForGrid. Header clicks sort the rows,
        ' which does not disturb saving or mapping because those steps find rows by their column 0
        ' text rather than their position.
        Dim i As Integer

40:     With FPS.ActiveSheet
50:         .ColumnCount = 4
60:         .ColumnHeader.Cells(0, 0).Text = mLanguages.LANG_OUTLOOK_FIELD
70:         .ColumnHeader.Cells(0, 1).Text = mLanguages.LANG_DATA_TYPE
80:         .ColumnHeader.Cells(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
90:         .ColumnHeader.Cells(0, 2).Text = mLanguages.LANG_SHAREPOINT_FIELD
100:        .ColumnHeader.Cells(0, 3).Text = "User Defined"
110:        .Columns(3).Visible = False

120:        'grid will autosort everytime when column header is clicked.
130:        For i = 0 To (FPS.Sheets(0).ColumnCount - 1)
140:            FPS.Sheets(0).Columns(i).AllowAutoSort = True
150:        Next
160:    End With
        Exit Sub
L0:
170:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.subSetupGrid", "")
    End Sub
    ''' <summary>
    ''' Sets Locked on the block from (Row, Col) to (row2, col2). LoadFields and ApplyMappings pass
    ''' columns 0 to 1 over all rows, leaving column 2 as the only one the user can edit. Example:
    ''' with 12 rows the block covers rows 0 to 11 in columns 0 and 1.
    ''' </summary>
    Public Sub LockCells(ByVal Col As Long, ByVal col2 As Long, ByVal Row As Long, ByVal row2 As Long, ByVal celllock As Boolean)
10:     On Error GoTo L0

20:     FPS.ActiveSheet.Cells(Row, Col, row2, col2).Locked = celllock
30:     Exit Sub
L0:
40:     subGlobalErrorHandler(Err, Erl, "fCommonMappings.LockCells", "")
    End Sub
    ''' <summary>
    ''' Exit the form Sharepoint Mapping form.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        ' Leaves objMappings as Nothing rather than a cMappings. The form is hidden without
        ' closing, so FormClosing and its SaveUISettings call do not run on this path.
        objMappings = Nothing
        Hide()
    End Sub
    ''' <summary>
    '''  Save sharepoint field and outlook field to SharePoint fields
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
10:     On Error GoTo L0
30:     Dim Row As Long, strListSP As String = ""
40:     Dim strListOL As String = ""
        ' cmdSave rebuilds the mappings from column 2, checks them, then stores and publishes the
        ' configuration; each check that fails leaves the form open with a warning in lblWarning.
        Dim objMapping As cMapping
        ' Empty when no two Outlook fields share a SharePoint field that DuplicateFields treats as
        ' exclusive; otherwise it holds the localized duplicate warning.
        Dim strDuplicateFields As String
        ' Internal name that objListFields resolves from the caption shown in the grid.
        Dim strSharePointFieldName As String

70:     objMappings = New cMappings

80:     With FPS.ActiveSheet
            ' Rows with a blank or space-only column 2 are skipped. Keys are the trimmed Outlook
            ' names, and if two rows carry the same name only the first is kept.
            For Row = 0 To (.RowCount - 1)
90:             strListSP = .GetText(Row, 2)
100:            If Trim(strListSP) <> "" Then
110:                strListOL = .GetText(Row, 0)
120:                objMapping = New cMapping
130:                With objMapping
140:                    .OutlookField = Trim(strListOL)
150:                    strSharePointFieldName = objListFields.GetSharePointFieldName(Trim(strListSP))
160:                    .SharePointField = strSharePointFieldName
170:                End With
180:                If Not objMappings.dicList.ContainsKey(objMapping.OutlookField) Then
190:                    objMappings.dicList.Add(objMapping.OutlookField, objMapping)
200:                End If
210:            End If
220:        Next
        End With

230:    strDuplicateFields = DuplicateFields(objMappings)
240:    If strDuplicateFields <> "" Then
250:        lblWarning.Text = strDuplicateFields
260:    Else
270:        If TotalMappedFieldsCount(objMappings) = 0 Then
280:            lblWarning.Text = LANG_WARNING_REQUIRE_AT_LEAST_ONE_FIELD_MAPPING
290:        Else
300:            With ConfigureListSetting
310:                .strFolderPath = ""
320:                .ListSiteURL = Me.tCaseListSiteURL
330:                .ListName = Me.tCaseListName
340:                .ListGUID = Me.tCaseListGUID
350:                .Mappings = objMappings
                    ' SelectedKey is built from the site URL and list name, and an existing entry
                    ' under that key is replaced, so each site and list pair keeps one
                    ' configuration. The order that follows matters. The setting is stored in
                    ' memory and then written to the team settings for DefaultFolderMode. Next,
                    ' AddUpdateChoiceItems pushes choice, note and user schemas. Only then is the
                    ' form closed and disposed.
                    SelectedKey = GetKeyName(tCaseListSiteURL, tCaseListName)
360:                If Not CommonConfiguredLists.DicList.ContainsKey(SelectedKey) Then
370:                    CommonConfiguredLists.DicList.Add(SelectedKey, Me.ConfigureListSetting)
380:                Else
390:                    CommonConfiguredLists.DicList(SelectedKey) = Me.ConfigureListSetting
400:                End If

410:                objSelectedConfigureList = Me.ConfigureListSetting
420:                SaveConfiguredListsToSharePointSettings(DefaultFolderMode, CommonConfiguredLists)
430:                AddUpdateChoiceItems()
440:                subSendMessage(0)
450:            End With
460:            Me.Close()

470:            On Error Resume Next
480:            Me.Dispose()
490:            Err.Clear()
500:        End If
510:    End If
520:    Exit Sub
' Any error, including one raised by the save or the schema update, ends here and leaves the form
' open.
L0:
530:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.cmdSave.Click", "")
    End Sub
    ''' <summary>
    ''' Save Mapping
    ''' </summary>
    ''' <param name="intFolderMode"></param>
    ''' <remarks></remarks>
    Public Sub SaveConfiguredListsToSharePointSettings(ByVal intFolderMode As enDefaultFolderMode, CommonConfiguredLists As cConfiguredLists)
10:     On Error GoTo L0
20:     Dim strSettingName As String = ""
30:     Select Case intFolderMode
            ' Each folder mode maps to its own setting name, so mail, appointment, task, journal
            ' and contact configurations are stored separately; any other mode leaves the name
            ' empty.
            Case enDefaultFolderMode.MailFolder
40:             strSettingName = "ConfiguredListsMail"
50:         Case enDefaultFolderMode.AppointmentFolder
60:             strSettingName = "ConfiguredListsAppointment"
70:         Case enDefaultFolderMode.TaskFolder
80:             strSettingName = "ConfiguredListsTask"
90:         Case enDefaultFolderMode.JournalFolder
100:            strSettingName = "ConfiguredListsJournal"
110:        Case enDefaultFolderMode.ContactFolder
120:            strSettingName = "ConfiguredListsContact"
130:    End Select

        ' With no setting name nothing is written. Otherwise every configured list in the
        ' collection is serialized through ToStringValues and saved as one value.
        If strSettingName <> "" Then
140:        objTeamSettings.SaveConfiguredList(strSettingName, CommonConfiguredLists.ToStringValues)
150:    End If
160:    Exit Sub
L0:
170:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.SaveConfiguredListsToSharePointSettings", "")
    End Sub
    ''' <summary>
    ''' Uses the same folder-mode mapping as SaveConfiguredListsToSharePointSettings, but the
    ''' serialized lists go to WriteSettingToRegistry with an empty first argument instead of the
    ''' team settings store.
    ''' </summary>
    Public Sub SaveConfiguredListsToRegistry(ByVal strSiteAndListPath As String, ByVal intFolderMode As enDefaultFolderMode, CommonConfiguredLists As cConfiguredLists)
10:     On Error GoTo L0
20:     Dim strSettingName As String = ""
30:     Select Case intFolderMode
            ' The setting names match those used by SaveConfiguredListsToSharePointSettings, so
            ' both stores use the same name for each folder mode.
            Case enDefaultFolderMode.MailFolder
40:             strSettingName = "ConfiguredListsMail"
50:         Case enDefaultFolderMode.AppointmentFolder
60:             strSettingName = "ConfiguredListsAppointment"
70:         Case enDefaultFolderMode.TaskFolder
80:             strSettingName = "ConfiguredListsTask"
90:         Case enDefaultFolderMode.JournalFolder
100:            strSettingName = "ConfiguredListsJournal"
110:        Case enDefaultFolderMode.ContactFolder
120:            strSettingName = "ConfiguredListsContact"
130:    End Select

        ' A folder mode outside the five listed writes nothing.
        If strSettingName <> "" Then
140:        WriteSettingToRegistry("", strSettingName, CommonConfiguredLists.ToStringValues)
150:    End If
160:    Exit Sub
L0:
170:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.SaveConfiguredListsToRegistry", "")
    End Sub
    ''' <summary>
    ''' Add Pick choices into all the pick field
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddUpdateChoiceItems()
        'Updating the choice (relates to drop down list) in the  column of the list.
60:     Dim Row As Long, strListSP As String, strListOL As String, strFieldChoiceSharePoint As String, lstChoiceItems As List(Of String) = Nothing, _
            dicFieldsToUpdate As Dictionary(Of String, SPFieldUpdate), strFieldDataType As String

70:     dicFieldsToUpdate = New Dictionary(Of String, SPFieldUpdate)
80:     Dim objupdateField As SPFieldUpdate

90:     On Error GoTo L0

100:    With FPS.ActiveSheet
            ' Walks every mapped row and decides by the data type text in column 1. Rows reading
            ' "Choice", "Note" or "User" become schema updates, and other types are left alone.
            For Row = 0 To (.RowCount - 1)
110:            strListSP = .GetText(Row, 2)
120:            strFieldDataType = .GetText(Row, 1)
130:            If Trim(strListSP) <> "" Then
140:                strListOL = .GetText(Row, 0)

150:                If strFieldDataType = "Choice" Then
160:                    strFieldChoiceSharePoint = Me.objListFields.GetSharePointFieldName(Trim(strListSP), Microsoft.SharePoint.Client.FieldType.Choice)
170:                    If strFieldChoiceSharePoint <> "" Then
180:                        lstChoiceItems = GetChoiceList(strListOL)
190:                        If lstChoiceItems IsNot Nothing Then
200:                            objupdateField = New SPFieldUpdate
210:                            With objupdateField
220:                                .InternalName = strFieldChoiceSharePoint
230:                                .DisplayName = Trim(strListSP)
240:                                .DataType = Microsoft.SharePoint.Client.FieldType.Choice
250:                                .ChoiceList = lstChoiceItems
260:                                .MultipleValues = False
270:                                .FillInChoice = False
280:                                .blnMultiSelect = False
290:                            End With
                                ' The SharePoint name is resolved only among Choice fields, so an
                                ' empty result means the caption matched no Choice field. Options
                                ' come from GetChoiceList for the row's Outlook field, and a
                                ' Nothing list skips the field. When two rows map to the same
                                ' internal name, the first row's update is kept.
                                If Not dicFieldsToUpdate.ContainsKey(strFieldChoiceSharePoint) Then
300:                                dicFieldsToUpdate.Add(strFieldChoiceSharePoint, objupdateField)
310:                            End If
320:                        End If
330:                    End If
340:                ElseIf strFieldDataType = "Note" Then
350:                    strFieldChoiceSharePoint = Trim(fNZ(Me.objListFields.GetSharePointFieldName(Trim(strListSP), Microsoft.SharePoint.Client.FieldType.Note), Microsoft.VisualBasic.VariantType.Char))
360:                    If strFieldChoiceSharePoint <> "" Then
370:                        objupdateField = New SPFieldUpdate
380:                        With objupdateField
390:                            .InternalName = strFieldChoiceSharePoint
400:                            .DisplayName = Trim(strListSP)
410:                            .DataType = Microsoft.SharePoint.Client.FieldType.Note
420:                            .ChoiceList = Nothing
430:                            .MultipleValues = True
440:                            If strListOL = "HTMLBody" Then
450:                                .RichText = True
460:                                .FullHTML = True
470:                            Else
480:                                .RichText = False
490:                                .FullHTML = False
500:                            End If
                            End With
                            ' Note fields are sent with MultipleValues set. Only a row whose
                            ' Outlook field is exactly "HTMLBody" asks for rich text with full
                            ' HTML, so a mapping of plain Body stays plain text.
                            If Not dicFieldsToUpdate.ContainsKey(strFieldChoiceSharePoint) Then
510:                            dicFieldsToUpdate.Add(strFieldChoiceSharePoint, objupdateField)
520:                        End If
530:                    End If
540:                ElseIf strFieldDataType = "User" Then
550:                    strFieldChoiceSharePoint = Trim(fNZ(Me.objListFields.GetSharePointFieldName(Trim(strListSP), Microsoft.SharePoint.Client.FieldType.User), Microsoft.VisualBasic.VariantType.Char))
560:                    If strFieldChoiceSharePoint <> "" Then
570:                        objupdateField = New SPFieldUpdate
580:                        With objupdateField
590:                            .InternalName = strFieldChoiceSharePoint
600:                            .DisplayName = Trim(strListSP)
610:                            .DataType = Microsoft.SharePoint.Client.FieldType.User
620:                            .ChoiceList = Nothing
630:                            .MultipleValues = True
640:                        End With
                            ' User fields carry no choice list and are sent with MultipleValues
                            ' set; the first row for an internal name wins here too.
                            If Not dicFieldsToUpdate.ContainsKey(strFieldChoiceSharePoint) Then
650:                            dicFieldsToUpdate.Add(strFieldChoiceSharePoint, objupdateField)
660:                        End If
670:                    End If
680:                End If
690:            End If
700:        Next
710:    End With

        ' All collected updates go out in one batch call; with none, SharePoint is not contacted
        ' at all.
        If dicFieldsToUpdate.Count > 0 Then
720:        UpdateSharePointCaseFieldSchemaSPBatch(dicFieldsToUpdate)
730:    End If

740:    dicFieldsToUpdate.Clear()
750:    dicFieldsToUpdate = Nothing
760:    Exit Sub
' The dictionary is created before the error handler is set, so only errors raised after that
' point reach this label.
L0:
770:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.AddUpdateChoiceItems", "")
    End Sub
    ''' <summary>
    ''' Opens a new connection from the stored site, name and GUID and returns the result of the
    ''' batch schema update. The function returns False if the handler runs, because no value is
    ''' assigned on that path.
    ''' </summary>
    Public Function UpdateSharePointCaseFieldSchemaSPBatch(ByVal dicFieldsToUpdate As Dictionary(Of String, SPFieldUpdate)) As Boolean
10:     On Error GoTo L0
20:     Dim objtest As cSharePointConnection = Nothing

30:     objtest = New cSharePointConnection(tCaseListSiteURL, tCaseListName, tCaseListGUID)

40:     If objtest IsNot Nothing Then
50:         Return objtest.UpdateFieldSchemaOfListBatch(dicFieldsToUpdate)
        End If
70:     Exit Function
L0:
80:     subGlobalErrorHandler(Err, Erl, "TicketMapping.UpdateSharePointCaseFieldSchemaSPBatch(dicFieldsToUpdate)", "")
    End Function
    ''' <summary>
    ''' Checking for duplicate mapping
    ''' </summary>
    ''' <returns>Return duplicate fields</returns>
    ''' <remarks></remarks>
    Private Function DuplicateFields(ByVal objMappings As cMappings) As String
10:     On Error GoTo L1
20:     Dim strMsg As String = ""
        ' Compares every mapping with every mapping, itself included. A pair counts as a duplicate
        ' when both point at the same SharePoint field, their Outlook fields differ, and
        ' GetDataType for that SharePoint field gave False. Fields for which it gives True may
        ' receive several Outlook fields. Example: Subject and Body both mapped to one such field
        ' produce the warning with [X] as the outer Outlook field and [Y] as the inner one. The
        ' first duplicate found jumps straight to the return.
        Dim objInnerMapping As cMapping, objMapping As cMapping
50:     Dim blnIsText As Boolean = False

60:     For Each objMapping In objMappings.dicList.Values
70:         blnIsText = objListFields.GetDataType(objMapping.SharePointField)

80:         For Each objInnerMapping In objMappings.dicList.Values
90:             If Not blnIsText And objMapping.SharePointField = objInnerMapping.SharePointField And objInnerMapping.OutlookField <> objMapping.OutlookField Then
100:                strMsg = Replace(Replace(mLanguages.LANG_WARNING_DUPLICATE_MAPPING, "[X]", objMapping.OutlookField), "[Y]", objInnerMapping.OutlookField)
110:                GoTo L0
                End If
130:        Next
140:    Next
' Reached after both loops finish or on the first duplicate; an empty string means no conflict.
L0:
150:    Return strMsg
' After the handler the function ends without a Return, so the result is Nothing, which the
' caller's <> "" test treats the same as an empty string.
L1:
170:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.DuplicateFields", "")
    End Function
    ''' <summary>
    ''' Add new field into SharePoint
    ''' </summary>
    ''' <param name="strFieldName">Field name in SharePoint that is added into list.</param>
    ''' <param name="DataType">FieldType of that field.</param>
    ''' <returns>Return true if field successfully added.</returns>
    ''' <remarks></remarks>
    Private Function AddNewFieldToSharePointList(ByVal strFieldName As String, ByVal DataType As Microsoft.SharePoint.Client.FieldType, Optional ByVal NoteType As SPNoteFieldType = SPNoteFieldType.RichTextOnly) As Boolean
10:     On Error GoTo L0
20:     Dim blnSuccess As Boolean = False
30:     Dim fldCollectionFieldsToadd As Collection = New Collection()

40:     Dim SharePointClient As cSharePointConnection = Nothing
50:     SharePointClient = ConnectToSharePointListCommonCode(Me.tCaseListSiteURL, Me.tCaseListName, tCaseListGUID, False)

60:     If SharePointClient IsNot Nothing Then
70:         fldCollectionFieldsToadd.Add(NewFieldSP(strFieldName, DataType, False, NoteType))

80:         blnSuccess = SharePointClient.AddNewFields(fldCollectionFieldsToadd)
90:     End If

100:    Return blnSuccess
' Builds a one-item collection from NewFieldSP and asks AddNewFields to create it. Without a
' connection, or when the handler runs, the result stays False, and FPS_ComboCloseUp then skips
' its reload.
L0:
120:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.AddNewFieldToSharePointList", "")
    End Function
    ''' <summary>
    ''' Select the SharePoint list to map. Only the result of the specified type will be shown.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function SelectSiteList() As Boolean
10:     On Error GoTo L1
        ' The current address is remembered so that picking the same list again keeps the grid as
        ' it is. Only a different address, compared without case, resets the mappings, reuses any
        ' saved configuration for the new site and list, and reloads the fields. The form then
        ' grows to 650 pixels and is centred vertically; on a working area 1040 pixels high, Top
        ' becomes 195. The chooser is shown modally and told not to load saved list settings while
        ' no list is selected yet.
        Dim strSiteURL As String, strListName As String, strListGUID As String
60:     Dim strOldSiteListURL As String = ""

70:     If Trim(txtSharePointListURL.Text) <> "" Then
80:         strOldSiteListURL = Trim(txtSharePointListURL.Text)
90:     End If

100:    TopMost = False

        'Display the form to load the list setting
110:    fChooseList = New fChooseSharePointList()

        'Take the list type and set it into the common list form.
120:    fChooseList.intListType = GetSharPointListTypeFromOutlookFolderType(Me.OutlookItemType)
130:    If Trim(txtSharePointListURL.Text) = "" Then fChooseList.blnLoadSavedListSettings = False

140:    fChooseList.ShowDialog()
150:    On Error Resume Next

160:    If Not fChooseList Is Nothing Then
170:        strSiteURL = fChooseList.SelectedSiteURL
180:        strListName = fChooseList.SelectedListName
190:        strListGUID = fChooseList.SelectedListGUID

200:        If strSiteURL <> "" And strListName <> "" Then
210:            SelectSiteList = True
220:            Me.tCaseListSiteURL = strSiteURL
230:            Me.tCaseListName = strListName
240:            Me.tCaseListGUID = strListGUID

250:            Me.txtSharePointListURL.Text = fncClearEndSlash(strSiteURL) & "/Lists/" & strListName
260:            Me.lblWarning.Text = mLanguages.LANG_CONFIGURE_MAPPING_OUTLOOK_AND_SHAREPOINT

270:            Me.FPS.Visible = True
                'If the list is different from one that has been chosen previously then reset mappings.
280:            If LCase(strOldSiteListURL) <> LCase(txtSharePointListURL.Text) Then
290:                showProgressDialog()
300:                ConfigureListSetting.Mappings = New cMappings
310:                Dim strSelectedKey As String = GetKeyName(tCaseListSiteURL, tCaseListName)
320:                If CommonConfiguredLists.DicList.ContainsKey(strSelectedKey) Then
330:                    ConfigureListSetting = CommonConfiguredLists.DicList(strSelectedKey)
340:                End If
350:                ResetGrids()
360:                LoadSPList(tCaseListSiteURL, tCaseListName, Me.tCaseListGUID)
370:                EndProgressDialog()
380:                cmdSave.Enabled = True
390:                MaximizeBox = True
400:                Me.Height = 650
410:                On Error Resume Next
420:                Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2
430:                Err.Clear()
440:            End If
450:        Else
460:            SelectSiteList = False
470:        End If

480:        fChooseList.Close()
490:    End If

500:    On Error Resume Next
510:    fChooseList = Nothing
520:    Err.Clear()

530:    If Me.Visible = False And SelectSiteList = True Then
540:        Me.ShowDialog()
550:    End If
560:    Exit Function
' Only failures before the chooser closes reach this handler, since Resume Next is in force
' afterwards. The function returns False unless a site and list were both chosen. When the form
' was not yet visible and a list was chosen, SelectSiteList shows the form modally itself, so it
' can open the form as well as change the list.
L1:
570:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.SelectSiteList", "")
    End Function
    ''' <summary>
    ''' Click of the SharePoint URL button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdSharePointListURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSharePointListURL.Click
        ' Delegates to SelectSiteList and ignores its result. The form is already visible when its
        ' button is clicked, so the ShowDialog branch at the end of SelectSiteList does not run.
        SelectSiteList()
    End Sub
    ''' <summary>
    ''' After confirmation, forgets the chosen list. The address, site, name and GUID are cleared,
    ''' objMappings becomes empty, saving is disabled and the form shrinks to 285 pixels high.
    ''' ConfigureListSetting and the grid contents are not changed here.
    ''' </summary>
    Private Sub cmdClearApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearApp.Click
10:     On Error GoTo L0
        ' Compared with vbYes; any other answer leaves everything as it was.
        Dim intReply As Integer

20:     If Me.txtSharePointListURL.Text <> "" Then
30:         intReply = MsgBox(mLanguages.LANG_CONFIRMATION_RESET_MAPPING, MsgBoxStyle.Question + vbYesNo, "PeldeNor SharePoint Publisher Helper (Personal)")
40:         If intReply = vbYes Then
50:             txtSharePointListURL.Text = ""
60:             Me.tCaseListSiteURL = ""
70:             Me.tCaseListName = ""
80:             Me.tCaseListGUID = ""
90:             objMappings = New cMappings
100:            lblWarning.Text = ""
110:            Me.cmdSave.Enabled = False
120:            Me.MaximizeBox = False
130:            Me.Height = 285
140:        End If
150:    End If
160:    Exit Sub
L0:
170:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.cmdSharePointListURL_Click", "")
    End Sub
    ''' <summary>
    ''' Save the UI settings when the form closes.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub fCommonMappings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stores column widths and window size each time the form closes, including through the
        ' Close call at the end of a successful save.
        SaveUISettings()
    End Sub
    ''' <summary>
    ''' Resize the form.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub fSharePointMapping_ResizeEnd(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ResizeEnd
10:     On Error Resume Next

20:     If Me.Width < 730 Then Me.Width = 730

30:     If txtSharePointListURL.Text <> "" Then
40:         If Me.Height < 500 Then Me.Height = 500
50:     End If
60:     Err.Clear()
    End Sub
    ''' <summary>
    ''' Get folder type.
    ''' </summary>
    ''' <returns>Folder type as string.</returns>
    ''' <remarks></remarks>
    Private Function GetFolderTypeName() As String
        ' Gives a readable item-type label for DefaultFolderMode, or an empty string for any mode
        ' not listed.
        GetFolderTypeName = ""

        Select Case DefaultFolderMode
            Case enDefaultFolderMode.MailFolder
                GetFolderTypeName = "Mail or Post Items"
            Case enDefaultFolderMode.AppointmentFolder
                GetFolderTypeName = "Appointment Items"
            Case enDefaultFolderMode.TaskFolder
                GetFolderTypeName = "Task Items"
            Case enDefaultFolderMode.JournalFolder
                GetFolderTypeName = "Journal Items"
            Case enDefaultFolderMode.ContactFolder
                GetFolderTypeName = "Contact Items"
        End Select

    End Function
    ''' <summary>
    ''' Load captions into the controls.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadCaptions()
10:     On Error GoTo L0

20:     lblFormCaption.Text = mLanguages.LANG_WHICH_FORM_TO_USE
30:     optDefaultForm.Text = mLanguages.LANG_DEFAULT_FORM
40:     optCustomForm.Text = mLanguages.LANG_CUSTOM_FORM
50:     lblSpecifyMessageClassForCustomForm.Text = mLanguages.LANG_SPECIFY_MESSAGE_CLASS
60:     lblAvailableClass.Text = mLanguages.LANG_AVAILABLE_CLASS
70:     lblCustomFormName.Text = mLanguages.LANG_CUSTOM_FORM_NAME
80:     lblSelectListPublish.Text = mLanguages.LANG_lblSelectListPublish
90:     lblOptional.Text = mLanguages.LANG_PREDEFINED_FIELDS
100:    lblCustomFields.Text = mLanguages.LANG_USER_DEFINED_FIELDS
110:    lblMapFieldsBetween.Text = mLanguages.LANG_lblMapFieldsBetween
120:    lblFormClass.Text = mLanguages.LANG_FORM_CLASS
130:    lblSelectMailorPost.Text = mLanguages.LANG_lblSelectMailorPost
140:    cmdRetrieve.Text = mLanguages.LANG_LOAD
150:    cmdLoadDefault.Text = mLanguages.LANG_LOAD
160:    cmdSharePointListURL.Text = mLanguages.LANG_SPECIFY_URL
170:    cmdClearApp.Text = mLanguages.LANG_CLEAR
180:    cmdAutoCreateSPFields.Text = mLanguages.LANG_cmdAutoCreateSPFields
190:    cmdSave.Text = mLanguages.LANG_SAVE
200:    cmdExit.Text = mLanguages.LANG_EXIT
210:    Me.Text = mLanguages.LANG_COMMON_FIELDS_MAPPING

220:    AllFieldsToolStripMenuItem.Text = LANG_FOR_ALL_UNMAPPED_FIELDS
230:    ForTheFollowingFieldsToolStripMenuItem.Text = LANG_FOR_THE_FOLLOWING_FIELDS
240:    Exit Sub
' Every caption comes from mLanguages or a LANG_ constant, so the form's wording follows the
' loaded language strings.
L0:
250:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.LoadCaptions", "")
    End Sub
    ''' <summary>
    ''' LoadForm prepares the form from ConfigureListSetting, and its order matters. UI settings are
    ''' read first because GridResize and the size restore use them, and the grid columns are set up
    ''' before any fields load. The Outlook folder is fetched before LoadFields, which needs it. The
    ''' SharePoint list is loaded last so ApplyMappings finds the Outlook rows in place. Empty
    ''' strMailPostType and strFormType default to "0", since both are later converted to integers.
    ''' At the end, a saved minimized state opens as Normal. Saved sizes below 730 wide, or below
    ''' 500 high with a list chosen, are raised to those minimums.
    ''' </summary>
    Public Sub LoadForm()
10:     On Error GoTo L2
20:     Dim strSiteAndList As String
30:     Dim strMessageClass As String

40:     objUISettings = New cUISettings
50:     objUISettings.ReadMappingUIValues()

60:     PanelDefault.Top = panelCustom.Top
70:     PanelDefault.Left = panelCustom.Left
80:     LoadCaptions()

90:     With ConfigureListSetting
100:        tCaseListSiteURL = .ListSiteURL
110:        tCaseListName = .ListName
120:        tCaseListGUID = .ListGUID
130:        strSiteAndList = Trim(.ListSiteURL)
140:        If strSiteAndList <> "" Then
150:            strSiteAndList = fncClearEndSlash(strSiteAndList) & "/Lists/" & Trim(.ListName)
160:        End If

170:        subSetupGrid()
180:        If .strMailPostType = "" Then .strMailPostType = "0"
190:        If .strFormType = "" Then .strFormType = "0"

200:        objFolder = GetDefaultOutlookFolderRDO()
210:    End With

220:    On Error GoTo L2

230:    If Not objFolder Is Nothing Then
240:        With lvTypes.Items
250:            Select Case DefaultFolderMode
                    ' The list view gets one entry naming the folder mode; an unlisted mode adds
                    ' nothing.
                    Case enDefaultFolderMode.MailFolder
260:                    .Add("Mail", "Mail", "Mail")
270:                Case enDefaultFolderMode.AppointmentFolder
280:                    .Add("Appointment", "Appointment", "Appointment")
290:                Case enDefaultFolderMode.TaskFolder
300:                    .Add("Task", "Task", "Task")
310:                Case enDefaultFolderMode.JournalFolder
320:                    .Add("Journal", "Journal", "Journal")
330:                Case enDefaultFolderMode.ContactFolder
340:                    .Add("Contact", "Contact", "Contact")
350:            End Select
            End With
360:        cboClass.Items.Clear()
370:        cboPostMail.Items.Clear()
380:        panelPostMail.Visible = False

390:        Select Case objFolder.DefaultItemType
                ' Mail and post folders offer both IPM.Note and IPM.Post and show the mail/post
                ' choice. Every other supported type gets its one class and a fixed default label.
                Case Microsoft.Office.Interop.Outlook.OlItemType.olMailItem, _
                     Microsoft.Office.Interop.Outlook.OlItemType.olPostItem
400:                cboClass.Items.Add("IPM.Note")
410:                cboClass.Items.Add("IPM.Post")
420:                cboPostMail.Items.Add("Mail")
430:                cboPostMail.Items.Add("Post")
440:                panelPostMail.Visible = True
450:            Case Microsoft.Office.Interop.Outlook.OlItemType.olAppointmentItem
460:                lblDefaultClass.Text = "IPM.Appointment"
470:                cboClass.Items.Add("IPM.Appointment")
480:            Case Microsoft.Office.Interop.Outlook.OlItemType.olTaskItem
490:                lblDefaultClass.Text = "IPM.Task"
500:                cboClass.Items.Add("IPM.Task")
510:            Case Microsoft.Office.Interop.Outlook.OlItemType.olJournalItem
520:                lblDefaultClass.Text = "IPM.Activity"
530:                cboClass.Items.Add("IPM.Activity")
540:            Case Microsoft.Office.Interop.Outlook.OlItemType.olContactItem
550:                lblDefaultClass.Text = "IPM.Contact"
560:                cboClass.Items.Add("IPM.Contact")
570:        End Select

            ' Form types "0" and "1" mean the default form. That form loads IPM.Post fields when
            ' strMailPostType is 1 and the folder's own type otherwise. Any other form type loads
            ' the custom class; for example, cboClass at IPM.Note with the saved class "Order"
            ' loads "IPM.Note.Order". blnJustLoaded is still False at this point, so these loads
            ' do run.
            txtMessageClass.Text = Trim(ConfigureListSetting.strMessageClass)

580:        If ConfigureListSetting.strFormType = "1" Or ConfigureListSetting.strFormType = "0" Then
590:            If CInt(ConfigureListSetting.strMailPostType) = 1 Then
600:                LoadFields("IPM.Post")
610:            Else
620:                LoadFields("")
630:            End If
640:        Else
650:            If cboClass.Items.Count > 0 Then
660:                cboClass.SelectedIndex = ConfigureListSetting.strMailPostType
670:            End If
680:            If Trim(ConfigureListSetting.strMessageClass) <> "" Then
690:                strMessageClass = cboClass.Text & "." & Trim(ConfigureListSetting.strMessageClass)
700:            Else
710:                strMessageClass = cboClass.Text
720:            End If
730:            LoadFields(strMessageClass)
740:        End If

750:        blnJustLoaded = True
760:        Select Case CInt(ConfigureListSetting.strFormType)
                ' blnJustLoaded stays True from here until the combo boxes are set, so the change
                ' handlers these assignments raise do not load fields again. The string
                ' strMailPostType selects the index of both combo boxes, so one saved value drives
                ' both controls.
                Case 0, 1
770:                optDefaultForm.Checked = True
780:            Case 2
790:                optCustomForm.Checked = True
800:        End Select

810:        If cboClass.Items.Count > 0 Then
820:            cboClass.SelectedIndex = ConfigureListSetting.strMailPostType
830:        End If
840:        If cboPostMail.Items.Count > 0 Then
850:            cboPostMail.SelectedIndex = ConfigureListSetting.strMailPostType
860:        End If
870:        blnJustLoaded = False
880:        txtSharePointListURL.Text = strSiteAndList

890:        If Trim(txtSharePointListURL.Text) <> "" Then
900:            LoadSPList(tCaseListSiteURL, tCaseListName, Me.tCaseListGUID)
910:        Else
920:            Me.cmdSave.Enabled = False
930:            Me.MaximizeBox = False
940:            Me.Height = 285
950:        End If

960:        EndProgressDialog()
970:    End If

980:    GridResize()

990:    With objUISettings
1000:       Me.WindowState = .MappingUI_WindowState
1010:       If Me.WindowState = FormWindowState.Minimized Then
1020:           Me.WindowState = FormWindowState.Normal
1030:       Else
1040:           On Error Resume Next
1050:           If .MappingUI_Width < 730 Then .MappingUI_Width = 730

1060:           If txtSharePointListURL.Text <> "" Then
1070:               If .MappingUI_Height < 500 Then .MappingUI_Height = 500
1080:           End If
1090:           Err.Clear()
1100:           Me.Width = .MappingUI_Width
1110:           Me.Height = .MappingUI_Height
1120:       End If
1130:   End With
1140:   Exit Sub
' An error raised directly in LoadForm ends here and skips the steps after it, such as
' EndProgressDialog, GridResize and the window size restore.
L2:
1150:   subGlobalErrorHandler(Err, Erl, "fCommonMappings.LoadForm", "")
    End Sub
    ''' <summary>
    ''' Applies the saved column widths and sorts the rows by the Outlook field column. Every step
    ''' runs under Resume Next, so one failing width still leaves the others applied.
    ''' </summary>
    Public Sub GridResize()
10:     On Error Resume Next
20:     With Me.FPS.ActiveSheet
30:         .Columns(0).Width = objUISettings.MappingUI_OutlookFieldWidth
40:         .Columns(1).Width = objUISettings.MappingUI_DataTypeWidth
50:         .Columns(2).Width = objUISettings.MappingUI_SharePointFieldWidth
60:         .SortRows(0, True, True)
70:     End With
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Column widths are always stored. The window state is stored unless minimized, and the size
    ''' only in the Normal state, so a maximized or minimized window does not overwrite the
    ''' remembered normal size that LoadForm restores.
    ''' </summary>
    Private Sub SaveUISettings()
10:     On Error GoTo L0

20:     With objUISettings
30:         .MappingUI_OutlookFieldWidth = FPS.ActiveSheet.Columns(0).Width
40:         .MappingUI_DataTypeWidth = FPS.ActiveSheet.Columns(1).Width
50:         .MappingUI_SharePointFieldWidth = FPS.ActiveSheet.Columns(2).Width
60:         If Me.WindowState <> FormWindowState.Minimized Then
70:             .MappingUI_WindowState = Me.WindowState
80:         End If
90:         If Me.WindowState = FormWindowState.Normal Then
100:            .MappingUI_Width = Me.Width
110:            .MappingUI_Height = Me.Height
120:        End If
130:    End With
        ' Values are written out only after all of them have been set.
        objUISettings.SaveMappingUIValues()

140:    Exit Sub
L0:
150:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.SaveUISettings", "")
    End Sub
    ''' <summary>
    ''' Rebuilds the Outlook field list for a message class and puts it into the grid. An empty
    ''' class uses the folder's default item type, and a built-in class picks its fixed field set.
    ''' Any other class picks a set by the first built-in name it contains, checked in the order
    ''' Note, Post, Appointment, Task, Activity, Contact. It also creates a scratch item of that
    ''' class to read its user properties. Example: "IPM.Note.Order" gives mail fields plus the
    ''' custom properties of a test item of that class. When the resulting list is empty, the grid's
    ''' rows are not replaced.
    ''' </summary>
    Public Sub LoadFields(Optional ByVal strCustomMessageClass As String = "")
10:     If blnJustLoaded Then Exit Sub

20:     On Error GoTo L0
30:     Dim objTestItem As Object = Nothing
        ' UserProperties of the scratch item. It stays unset unless a custom class was given and
        ' Items.Add succeeded.
        Dim objItemProperty As Object
        ' One-based index into UserProperties.
        Dim i As Integer

80:     Dim blnIsMailCommon As Boolean = False
90:     Dim blnMailItem As Boolean = False

100:    i = 0

110:    On Error GoTo L0

120:    If Not objFolder Is Nothing Then
130:        OutlookItemType = objFolder.DefaultItemType

140:        If OutlookItemType = Microsoft.Office.Interop.Outlook.OlItemType.olMailItem Or OutlookItemType = Microsoft.Office.Interop.Outlook.OlItemType.olPostItem Then
150:            blnIsMailCommon = True
160:        End If

170:        objOutlookFields = New cOutlookFields

            'To get fields from each type of Outlook item
180:        If strCustomMessageClass = "" Then
190:            Select Case OutlookItemType
                    ' Only olMailItem, or a class naming IPM.Note, sets blnMailItem and so adds
                    ' ToEmailAddress. Post items get HTMLBody through blnIsMailCommon but not
                    ' ToEmailAddress.
                    Case Microsoft.Office.Interop.Outlook.OlItemType.olMailItem
200:                    objOutlookFields.GetMailFields()
210:                    blnMailItem = True
220:                Case Microsoft.Office.Interop.Outlook.OlItemType.olPostItem
230:                    objOutlookFields.GetPostFields()
240:                Case Microsoft.Office.Interop.Outlook.OlItemType.olAppointmentItem
250:                    objOutlookFields.GetAppontmentFields()
260:                Case Microsoft.Office.Interop.Outlook.OlItemType.olContactItem
270:                    objOutlookFields.GetContactFields()
280:                Case Microsoft.Office.Interop.Outlook.OlItemType.olTaskItem
290:                    objOutlookFields.GetTaskFields()
300:                Case Microsoft.Office.Interop.Outlook.OlItemType.olJournalItem
310:                    objOutlookFields.GetJournalFields()
320:            End Select

330:        ElseIf strCustomMessageClass = "IPM.Post" Then
340:            objOutlookFields.GetPostFields()
350:        ElseIf strCustomMessageClass = "IPM.Note" Then
360:            objOutlookFields.GetMailFields()
370:            blnMailItem = True
380:        ElseIf strCustomMessageClass = "IPM.Appointment" Then
390:            objOutlookFields.GetAppontmentFields()
400:        ElseIf strCustomMessageClass = "IPM.Task" Then
410:            objOutlookFields.GetTaskFields()
420:        ElseIf strCustomMessageClass = "IPM.Activity" Then
430:            objOutlookFields.GetJournalFields()
440:        ElseIf strCustomMessageClass = "IPM.Contact" Then
450:            objOutlookFields.GetContactFields()
460:        Else
470:            If InStr(strCustomMessageClass, "IPM.Note") > 0 Then
480:                objOutlookFields.GetMailFields()
490:                blnMailItem = True
500:            ElseIf InStr(strCustomMessageClass, "IPM.Post") > 0 Then
510:                objOutlookFields.GetPostFields()
520:            ElseIf InStr(strCustomMessageClass, "IPM.Appointment") > 0 Then
530:                objOutlookFields.GetAppontmentFields()
540:            ElseIf InStr(strCustomMessageClass, "IPM.Task") > 0 Then
550:                objOutlookFields.GetTaskFields()
560:            ElseIf InStr(strCustomMessageClass, "IPM.Activity") > 0 Then
570:                objOutlookFields.GetJournalFields()
580:            ElseIf InStr(strCustomMessageClass, "IPM.Contact") > 0 Then
590:                objOutlookFields.GetContactFields()
600:            End If

610:            On Error Resume Next
620:            objTestItem = objFolder.Items.Add(strCustomMessageClass)
630:            Err.Clear()
640:        End If

660:        On Error GoTo L0
670:        If objTestItem IsNot Nothing Then
680:            objItemProperty = objTestItem.UserProperties

690:            If objItemProperty IsNot Nothing Then
700:                If objItemProperty.Count > 0 Then
                        ' Outlook-internal properties are dropped unless they are dates,
                        ' Recipients or PercentComplete, which get fixed types. Other properties
                        ' become Choice when IsChoiceDataType knows their name and keep their own
                        ' type otherwise. A name already in the list is not added twice.
                        Dim blnNormalField As Boolean
                        ' After reading, the scratch item is deleted, and any error from Delete is
                        ' ignored.
                        Dim objItem As Object
710:                    For i = 1 To objItemProperty.Count
720:                        blnNormalField = False

730:                        objItem = objItemProperty.Item(i)

740:                        If objItem IsNot Nothing Then
                                ' Each kept property becomes a cOutlookField with no SharePoint
                                ' mapping yet.
                                Dim objOLFIeld As cOutlookField
750:                            objOLFIeld = New cOutlookField
760:                            With objOLFIeld
770:                                .FieldName = objItem.Name

780:                                If objItem.Type = Microsoft.Office.Interop.Outlook.OlUserPropertyType.olOutlookInternal Then
790:                                    If IsDateFieldOutlookInternal(objItem.Name) Then
800:                                        .FieldType = OlUserPropertyType.olDateTime
810:                                    ElseIf objItem.Name = "Recipients" Then
820:                                        .FieldType = OlUserPropertyType.olText
830:                                    ElseIf objItem.Name = "PercentComplete" Then
840:                                        .FieldType = OlUserPropertyType.olNumber
850:                                    Else
860:                                        blnNormalField = True
870:                                        .FieldType = objItem.Type
880:                                    End If
890:                                Else
900:                                    If IsChoiceDataType(objItem.Name) Then
910:                                        .FieldType = OlUserPropertyType.olChoice
920:                                    Else
930:                                        .FieldType = objItem.Type
940:                                    End If
950:                                End If

960:                                .UserDefined = objItem.IsUserProperty
970:                                .SharePointField = ""
980:                            End With

990:                            If Not blnNormalField Then
1000:                               If Not objOutlookFields.dicList.ContainsKey(objOLFIeld.FieldName) Then
1010:                                   objOutlookFields.dicList.Add(objOLFIeld.FieldName, objOLFIeld)
1020:                               End If
1030:                           End If
1040:                       End If
1050:                   Next
1060:               End If
1070:               objItemProperty = Nothing
1080:           End If

1090:           On Error Resume Next
1100:           objTestItem.Delete()
1110:           objTestItem = Nothing
1120:           Err.Clear()
1130:       End If

1140:       On Error GoTo L0

1150:       AddBodyFields(blnIsMailCommon)

1160:       If blnMailItem Then
1170:           AddToEmailAddressField()
1180:       End If

1190:       If objOutlookFields.dicList.Count > 0 Then
1200:           Me.FPS.ActiveSheet.SetArray(0, 0, objOutlookFields.ToArray())
1210:           Me.FPS.ActiveSheet.RowCount = objOutlookFields.dicList.Count
1220:       End If

1230:       LoadBackColorForGrid()
1240:       Me.FPS.ActiveSheet.SetMultipleRowHeights(0, Me.FPS.ActiveSheet.RowCount, 16)

1250:       If Me.FPS.ActiveSheet.RowCount > 0 Then
1260:           LockCells(0, 1, 0, Me.FPS.ActiveSheet.RowCount - 1, True)
1270:       End If
1280:   End If 'objFolder

1290:   Exit Sub
L0:
1300:   subGlobalErrorHandler(Err, Erl, "fCommonMappings.LoadFields", "")
    End Sub
    ''' <summary>
    ''' Set backcolor for the grid with "User Defined" value.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadBackColorForGrid()
10:     Dim strListOL As String, Row As Long
30:     On Error GoTo L0

40:     With FPS.ActiveSheet
            ' Column 3 text is converted to Boolean. True colours the two Outlook columns light
            ' green and False colours them beige, while an empty cell leaves them unchanged. Text
            ' that cannot convert to Boolean raises an error that ends the loop at the handler.
            For Row = 0 To (.RowCount - 1)
50:             strListOL = .GetText(Row, 3)

60:             If strListOL <> "" Then
70:                 If strListOL Then
80:                     FPS.ActiveSheet.Cells(Row, 0).BackColor = Color.LightGreen
90:                     FPS.ActiveSheet.Cells(Row, 1).BackColor = Color.LightGreen
100:                Else
110:                    FPS.ActiveSheet.Cells(Row, 0).BackColor = Color.Beige
120:                    FPS.ActiveSheet.Cells(Row, 1).BackColor = Color.Beige
130:                End If
140:            End If
150:        Next
160:    End With
        Exit Sub
L0:
170:    subGlobalErrorHandler(Err, Erl, "frmFields.LoadBackColorForGrid", "")
    End Sub
    ''' <summary>
    ''' Checks whether the value or data is choice or Pick and set the value or data.
    ''' </summary>
    ''' <param name="strOutlookProperty">Value</param>
    ''' <returns>True if value is Choice and Pick data type</returns>
    ''' <remarks></remarks>
    Function IsChoiceDataType(ByVal strOutlookProperty As String) As Boolean
        ' Lower-cases the name first, so "Importance" and "importance" both match. These 16 names
        ' are the properties that LoadFields types as Choice when it reads a custom form's
        ' properties.
        Select Case LCase(strOutlookProperty)
            Case "importance", "flagstatus", "flagicon", "sensitivity", "bodyformat", _
            "busystatus", "downloadstate", "status", "meetingstatus", "netmeetingtype", _
            "gender", "selectedmailingaddress", "delegationstate", "ownership", "responsestatus", "recurrencestate"
                Return True
            Case Else
                Return False
        End Select

    End Function
    ''' <summary>
    ''' Adding Body defaultly fields in the grid and store in the dictionnary.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddBodyFields(Optional ByVal blnHTMLBody As Boolean = False)
        ' Body is always added as an HTML-typed field. HTMLBody is added as well only for mail and
        ' post folders, when LoadFields passes True.
        Dim objOLFIeld As cOutlookField
10:     On Error GoTo L0

30:     objOLFIeld = New cOutlookField
40:     With objOLFIeld
50:         .FieldName = "Body"
60:         .FieldType = OlUserPropertyType.olHTML
70:         .UserDefined = False
80:         .SharePointField = ""
90:     End With

        ' If LoadFields already added a field named Body from the scratch item, that entry and its
        ' type are kept.
        If Not objOutlookFields.dicList.ContainsKey(objOLFIeld.FieldName) Then
100:        objOutlookFields.dicList.Add(objOLFIeld.FieldName, objOLFIeld)
110:    End If

120:    If blnHTMLBody Then
130:        objOLFIeld = New cOutlookField
140:        With objOLFIeld
150:            .FieldName = "HTMLBody"
160:            .FieldType = OlUserPropertyType.olHTML
170:            .UserDefined = False
180:            .SharePointField = ""
190:        End With

            ' The same rule applies to HTMLBody.
            If Not objOutlookFields.dicList.ContainsKey(objOLFIeld.FieldName) Then
200:            objOutlookFields.dicList.Add(objOLFIeld.FieldName, objOLFIeld)
210:        End If
220:    End If

230:    objOLFIeld = Nothing
240:    Exit Sub
L0:
250:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.AddBodyFields", "")
    End Sub
    ''' <summary>
    ''' Add the ToEmailAddress field to the Outlook fields.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddToEmailAddressField()
        ' Adds a text field named ToEmailAddress; LoadFields calls this only for mail items.
        Dim objOLFIeld As cOutlookField
10:     On Error GoTo L0

30:     objOLFIeld = New cOutlookField
40:     With objOLFIeld
50:         .FieldName = "ToEmailAddress"
60:         .FieldType = OlUserPropertyType.olText
70:         .UserDefined = False
80:         .SharePointField = ""
90:     End With

        ' An existing ToEmailAddress entry is kept as it is.
        If Not objOutlookFields.dicList.ContainsKey(objOLFIeld.FieldName) Then
100:        objOutlookFields.dicList.Add(objOLFIeld.FieldName, objOLFIeld)
110:    End If

230:    objOLFIeld = Nothing
240:    Exit Sub
L0:
250:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.AddToEmailAddressField", "")
    End Sub
    ''' <summary>
    ''' Exclude unwanted fields which is not compatible with SharePoint, and which is not user define.
    ''' </summary>
    ''' <returns>Returns False if the field should be added to the grid, True if it should not.</returns>
    ''' <remarks></remarks>
    Private Function IsUnwantedFields(ByVal objItemProperty As Microsoft.Office.Interop.Outlook.ItemProperty) As Boolean
10:     On Error GoTo L0

        ' Starts as True and becomes False for any user property, or for a built-in property whose
        ' lower-case name is a key of dicSupportFields. Example: a built-in "Subject" is kept only
        ' when dicSupportFields holds "subject". If the handler runs, the result is whatever had
        ' been set before the error.
        IsUnwantedFields = True
30:     If Not CBool(objItemProperty.IsUserProperty) Then
40:         If dicSupportFields.ContainsKey(LCase(objItemProperty.Name)) Then
50:             IsUnwantedFields = False
60:         End If
70:     Else
80:         IsUnwantedFields = False
90:     End If
        Exit Function
L0:
110:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.IsUnwantedFields", "")
    End Function
    ''' <summary>
    ''' Add new field in sharepoint, when choosen option from pick list "Create New Field".
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FPS_ComboCloseUp(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles FPS.ComboCloseUp
10:     On Error GoTo L1
        ' Reacts when a SharePoint drop-down closes, and only the "[NEW LIST FIELD]" entry does
        ' anything. The user is asked for a name, and a field is created with the SharePoint type
        ' matching the row's data type. The list is then reloaded with blnReload True so mappings
        ' already chosen in the grid stay, and the new name is put in the cell. Cancelling or
        ' entering an empty name clears the cell instead.
        Dim strSharePointNewField As String
        ' sCbo is the chosen text and later the new field name; sCol is the row's data type from
        ' column 1.
        Dim sCbo As String, sCol As String
        ' Result of GetEquivalentSharePointDataType for the row's data type, passed on to
        ' AddNewFieldToSharePointList.
        Dim DataType As String

60:     sCbo = FPS.ActiveSheet.Cells(e.Row, e.Column).Text
70:     sCol = FPS.ActiveSheet.GetText(e.Row, 1)
80:     DataType = GetEquivalentSharePointDataType(sCol)

90:     If sCbo = "[NEW LIST FIELD]" Then
110:        strSharePointNewField = InputBox(mLanguages.LANG_SPECIFY_UNIQUE_NAME, mLanguages.LANG_FIELD_NAME)
120:        sCbo = ""

140:        If strSharePointNewField <> "" Then
150:            sCbo = strSharePointNewField
160:            If AddNewFieldToSharePointList(strSharePointNewField, DataType) Then
170:                LoadSPList(tCaseListSiteURL, tCaseListName, Me.tCaseListGUID, True)
180:                FPS.ActiveSheet.SetText(e.Row, e.Column, sCbo)
190:            End If
200:        Else
210:            FPS.ActiveSheet.SetText(e.Row, e.Column, sCbo)
220:        End If
230:    End If
' Both the normal path and the handler leave through here.
L0:
240:    Exit Sub
' After reporting, Resume L0 clears the error and exits normally.
L1:
250:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.FPS_ComboSelChange", "")
260:    Resume L0
    End Sub
    ''' <summary>
    ''' Get Message class for the Folder (Available message class for folder).
    ''' </summary>
    ''' <returns>Returns the message class of the folder's default item type.</returns>
    ''' <remarks></remarks>
    Public Function GetMessageClass() As String
10:     GetMessageClass = ""
20:     On Error GoTo L0
30:     If Not objFolder Is Nothing Then
40:         Select Case objFolder.DefaultItemType
                ' Returns the built-in class of the folder's default item type. It returns an
                ' empty string when there is no folder or the type is not one of these six.
                Case Microsoft.Office.Interop.Outlook.OlItemType.olMailItem
50:                 GetMessageClass = "IPM.Note"
60:             Case Microsoft.Office.Interop.Outlook.OlItemType.olPostItem
70:                 GetMessageClass = "IPM.Post"
80:             Case Microsoft.Office.Interop.Outlook.OlItemType.olAppointmentItem
90:                 GetMessageClass = "IPM.Appointment"
100:            Case Microsoft.Office.Interop.Outlook.OlItemType.olTaskItem
110:                GetMessageClass = "IPM.Task"
120:            Case Microsoft.Office.Interop.Outlook.OlItemType.olContactItem
130:                GetMessageClass = "IPM.Contact"
140:            Case Microsoft.Office.Interop.Outlook.OlItemType.olJournalItem
150:                GetMessageClass = "IPM.Activity"
160:        End Select
180:    End If

190:    Exit Function
L0:
210:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.GetMessageClass", "")
    End Function
    ''' <summary>
    ''' Loads the default form's fields. A mail or post folder uses IPM.Post when the mail/post box
    ''' shows Post and the folder's own type otherwise, and any other folder passes an empty class
    ''' so LoadFields uses the folder type. LoadFields runs twice with the same class, each run
    ''' rebuilding the list. ApplyMappings then relocks the Outlook columns and reapplies the saved
    ''' mappings.
    ''' </summary>
    Public Sub LoadDefault()
10:     On Error GoTo L0
20:     Dim strMessageClass As String = ""

30:     Select Case GetMessageClass()
            ' Index 1 of cboPostMail is Post, as filled by LoadForm.
            Case "IPM.Note", "IPM.Post"
50:             If cboPostMail.SelectedIndex = 1 Then
60:                 strMessageClass = "IPM.Post"
70:             Else
80:                 strMessageClass = ""
90:             End If
100:    End Select

110:    LoadFields(strMessageClass)
120:    LoadFields(strMessageClass)
130:    ApplyMappings()
140:    Exit Sub
L0:
150:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.cmdLoadDefault_Click", "")
    End Sub
    ''' <summary>
    ''' Stores form type 1 and shows the default panel. Setting cboPostMail's index from the saved
    ''' value can raise cboPostMail_SelectedIndexChanged, which calls LoadDefault unless
    ''' blnJustLoaded is set. LoadDefault then runs here too, followed by ApplyMappings and
    ''' GridResize to re-sort the rows.
    ''' </summary>
    Private Sub optDefaultForm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDefaultForm.CheckedChanged
10:     On Error GoTo L0

20:     ConfigureListSetting.strFormType = 1

30:     panelCustom.Visible = False
40:     PanelDefault.Visible = True

50:     Dim strMessageClass As String = GetMessageClass()

60:     lblDefaultClass.Text = strMessageClass

70:     Select Case strMessageClass
            ' Only mail and post folders have a mail/post choice to restore.
            Case "IPM.Note", "IPM.Post"
80:             If cboPostMail.Items.Count > 0 Then
90:                 cboPostMail.SelectedIndex = ConfigureListSetting.strMailPostType
100:            End If
110:    End Select
120:    LoadDefault()

130:    ApplyMappings()
140:    GridResize()
150:    Exit Sub
L0:
160:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.optDefaultForm_CheckedChanged", "")
    End Sub
    ''' <summary>
    ''' Stores form type 2, shows the custom panel and previews the class that would be loaded.
    ''' Fields are retrieved only when a message class is typed and LoadForm is not in the middle of
    ''' setting controls, since LoadForm loads them itself.
    ''' </summary>
    Private Sub optCustomForm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCustomForm.CheckedChanged
10:     On Error GoTo L0

20:     ConfigureListSetting.strFormType = 2

30:     panelCustom.Visible = True
40:     PanelDefault.Visible = False

50:     If Trim(ConfigureListSetting.strMessageClass) <> "" Then
60:         lblCustomFormEg.Text = cboClass.Text & "." & ConfigureListSetting.strMessageClass
70:     Else
80:         lblCustomFormEg.Text = cboClass.Text
90:     End If
100:    If txtMessageClass.Text <> "" Then
110:        If Not blnJustLoaded Then
                ' Reads the fields of the typed custom class and reapplies the saved mappings.
                Retrieve_Custom_Form_fields()
            End If
120:    End If
130:    Exit Sub
L0:
140:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.optCustomForm_CheckedChanged", "")
    End Sub
    ''' <summary>
    ''' Updates the preview of the full class and stores the selected index in strMailPostType.
    ''' LoadForm uses that same value to select cboPostMail.
    ''' </summary>
    Private Sub cboClass_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboClass.SelectedIndexChanged
10:     On Error GoTo L0

20:     If Trim(txtMessageClass.Text) <> "" Then
30:         lblCustomFormEg.Text = cboClass.Text & "." & Trim(txtMessageClass.Text)
40:     Else
50:         lblCustomFormEg.Text = cboClass.Text
60:     End If

70:     ConfigureListSetting.strMailPostType = cboClass.SelectedIndex
80:     Exit Sub
L0:
90:     subGlobalErrorHandler(Err, Erl, "fCommonMappings.cboClass_Click", "")
    End Sub
    ''' <summary>
    ''' Index 1 means Post; any other index, including -1 when nothing is selected, shows IPM.Note.
    ''' The fields reload unless LoadForm is setting controls.
    ''' </summary>
    Private Sub cboPostMail_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPostMail.SelectedIndexChanged
10:     On Error GoTo L0

20:     If cboPostMail.SelectedIndex <> 1 Then
30:         lblDefaultClass.Text = "IPM.Note"
40:     Else
50:         lblDefaultClass.Text = "IPM.Post"
60:     End If

70:     If Not blnJustLoaded Then LoadDefault()
80:     Exit Sub
L0:
90:     subGlobalErrorHandler(Err, Erl, "fCommonMappings.cboPostMail_Click", "")
    End Sub
    ''' <summary>
    ''' Loads fields for the cboClass class extended by the typed custom class.
    ''' </summary>
    Private Sub cmdRetrieve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRetrieve.Click
        Retrieve_Custom_Form_fields()
    End Sub
    ''' <summary>
    ''' Requires text in txtMessageClass. The text is saved untrimmed to ConfigureListSetting, and
    ''' the trimmed value is appended to the cboClass text with a dot. Text of only spaces falls
    ''' back to the bare cboClass class. Example: IPM.Task with "Review" loads IPM.Task.Review. The
    ''' fields load twice, then ApplyMappings reapplies the saved mappings and GridResize re-sorts
    ''' the rows.
    ''' </summary>
    Public Sub Retrieve_Custom_Form_fields()
10:     On Error GoTo L0
        Dim strMessageClass As String
30:     If txtMessageClass.Text <> "" Then
40:         ConfigureListSetting.strMessageClass = txtMessageClass.Text
50:         If Trim(ConfigureListSetting.strMessageClass) <> "" Then
60:             strMessageClass = cboClass.Text & "." & Trim(ConfigureListSetting.strMessageClass)
70:         Else
80:             strMessageClass = cboClass.Text
90:         End If
100:        LoadFields(strMessageClass)
110:        LoadFields(strMessageClass)
120:        ApplyMappings()
130:        GridResize()
140:    End If

150:    Exit Sub
L0:
160:    subGlobalErrorHandler(Err, Erl, "fCommonMappings.Retrieve_Custom_Form_fields", "")
    End Sub
    ''' <summary>
    ''' Reloads the default form's fields and reapplies the saved mappings on request.
    ''' </summary>
    Private Sub cmdLoadDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoadDefault.Click
        LoadDefault()
    End Sub
    ''' <summary>
    ''' Opens the menu that holds the two auto-create choices, placed by the button.
    ''' </summary>
    Private Sub cmdAutoCreateSPFields_Click(sender As Object, e As EventArgs) Handles cmdAutoCreateSPFields.Click
        ShowPopUpMenuButton(ctxFields, cmdAutoCreateSPFields)
    End Sub

    ''' <summary>
    ''' Asks once for confirmation, then creates fields for every Outlook field still unmapped.
    ''' </summary>
    Private Sub AllFieldsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AllFieldsToolStripMenuItem.Click
10:     On Error GoTo L1
        Dim intReply As Integer

20:     intReply = MsgBox(LANG_CONFIRMATION_NEW_FIELDS_AUTO_CREATED_IN_SHAREPOINT, MsgBoxStyle.YesNo, "PeldeNor SharePoint Publisher Helper (Personal)")

30:     If intReply = vbYes Then
40:         AutoCreateFields(mSharePoint.AutoCreateFieldsMode.All)
50:     End If
L0:
60:     Exit Sub
L1:
70:     subGlobalErrorHandler(Err, Erl, "fCommonMappings.AllFieldsToolStripMenuItem_Click", "")
80:     Resume L0
    End Sub

    ''' <summary>
    ''' No confirmation is asked here; AutoCreateFields shows a chooser for picking fields, and
    ''' cancelling it creates nothing.
    ''' </summary>
    Private Sub ForTheFollowingFieldsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ForTheFollowingFieldsToolStripMenuItem.Click
10:     On Error GoTo L1
20:     AutoCreateFields(mSharePoint.AutoCreateFieldsMode.UserChosenFields)
L0:
30:     Exit Sub
L1:
40:     subGlobalErrorHandler(Err, Erl, "fCommonMappings.ForTheFollowingFieldsToolStripMenuItem_Click", "")
50:     Resume L0
    End Sub

    ''' <summary>
    ''' Maps or creates SharePoint fields for Outlook fields that have nothing in column 2. First,
    ''' the unmapped rows are collected and optionally narrowed by a chooser dialog. Next, they are
    ''' matched to predefined list columns not used by any mapping, searched in a copied dictionary
    ''' so removals leave objListFields untouched. Finally, new fields are created for the rest
    ''' under candidate names. The list is then reloaded and those candidate names are written into
    ''' the grid.
    ''' </summary>
    Public Sub AutoCreateFields(ByVal [Type] As mSharePoint.AutoCreateFieldsMode)
10:     On Error GoTo L76
20:     Dim Row As Integer
30:     Dim blnSuccess As Boolean = False
40:     Dim fldCollectionFieldsToadd As Collection = New Collection()
50:     Dim strItem As String = ""
        ' Predefined list field being matched in the second pass, or an existing field found by
        ' candidate name in the third.
        Dim objFieldSP As cSharePointField
        ' Data type text of the Outlook field, which GetEquivalentSharePointDataType converts into
        ' DataType.
        Dim strFieldName As String
        ' SharePoint type for the field to be created; NoteType is fixed to RichTextFullHtml for
        ' every field created here.
        Dim DataType As Microsoft.SharePoint.Client.FieldType
100:    Dim NoteType As SPNoteFieldType = SPNoteFieldType.RichTextFullHtml
110:    Dim objSelectedFields As cOutlookFields = New cOutlookFields
120:    Dim objMappedFields As cOutlookFields = New cOutlookFields
        ' objfrmFields is the chooser dialog; frmChosenFields briefly refers to the same instance
        ' to read its selection.
        Dim objfrmFields As frmChooseFieldsToBeCreated, frmChosenFields As frmChooseFieldsToBeCreated
        ' For each mapped row, the field that GetSharePointFieldName returns for its Outlook name
        ' is removed from the copied list, so the predefined pass does not offer a field that is
        ' already in use.
        Dim objOutlookField As cOutlookField
140:    Dim objSharePointList As cSharePointFields = New cSharePointFields
150:    Dim strSpFieldcreated As String = ""
160:    Dim strFieldCaption As String = ""
170:    Dim objFieldsTobeCreated As New Dictionary(Of String, String)
        ' Candidate internal name from GetCandidateSharePointFieldNameFromOutlookFieldName; an
        ' empty candidate means that Outlook field is neither created nor filled in.
        Dim strSharePointFieldName As String
        ' True when the field must be created, either because no field has that name or because
        ' one exists with a different type. It is False only when an existing field already has
        ' both the name and the type, and that field is then reused.
        Dim blnIsText As Boolean

180:    objSharePointList.dicList = New Dictionary(Of String, cSharePointField)(Me.objListFields.dicList)

190:    For Row = 0 To (FPS.ActiveSheet.RowCount - 1)
200:        strItem = FPS.ActiveSheet.GetText(Row, 0)

210:        strFieldCaption = Trim(FPS.ActiveSheet.GetText(Row, 2))

220:        If strFieldCaption = "" Then
230:            objOutlookField = Me.objOutlookFields.dicList(strItem)

240:            objSelectedFields.dicList.Add(objOutlookField.FieldName, objOutlookField)
250:        Else
260:            If Me.objOutlookFields.dicList.ContainsKey(strItem) Then
270:                objOutlookField = Me.objOutlookFields.dicList(strItem)
280:                objMappedFields.dicList.Add(objOutlookField.FieldName, objOutlookField)

290:                strSpFieldcreated = fNZ(GetSharePointFieldName(strItem), Microsoft.VisualBasic.VariantType.Char)

300:                If Trim(strSpFieldcreated) <> "" Then
310:                    objSharePointList.dicList.Remove(strSpFieldcreated)
320:                End If
330:            End If
340:        End If
350:    Next

360:    If objSelectedFields.dicList.Count = 0 Then
            ' Nothing is created when every row already has a SharePoint field.
            Me.lblWarning.Text = mLanguages.LANG_ALL_FIELDS_ALREADY_MAPPED
            Exit Sub
        End If

370:    If [Type] = mSharePoint.AutoCreateFieldsMode.UserChosenFields Then
380:        objfrmFields = New frmChooseFieldsToBeCreated
390:        objfrmFields.LoadFields(objSelectedFields)

400:        If objfrmFields.ShowDialog() = Windows.Forms.DialogResult.OK Then
410:            frmChosenFields = objfrmFields
420:            objSelectedFields = frmChosenFields.objSelectedFields
430:            frmChosenFields = Nothing

440:            On Error Resume Next
450:            objfrmFields.Close()
460:            objfrmFields = Nothing
470:            Err.Clear()
480:        Else
490:            On Error Resume Next
500:            objfrmFields.Close()
510:            objfrmFields = Nothing
520:            Err.Clear()
530:            Exit Sub
540:        End If
550:    End If

560:    If objSelectedFields.dicList.Count = 0 Then Exit Sub

570:    On Error GoTo L76
580:    For Each objFieldSP In objSharePointList.dicList.Values
590:        If IsPreDefinedSharPointListFields(objFieldSP.Name) Then
600:            strItem = ""
610:            Select Case OutlookItemType
                    ' For mail and post items, a Text field named Title pairs with Subject. A Note
                    ' field named Comment, Body, Description or Comments pairs with HTMLBody. A
                    ' name and type combination not listed leaves strItem empty, so that field is
                    ' not used. Example: in a task list, a Choice field named Priority fills the
                    ' Importance row with Priority's caption, and Importance is then not created.
                    Case Microsoft.Office.Interop.Outlook.OlItemType.olMailItem, Microsoft.Office.Interop.Outlook.OlItemType.olPostItem
620:                    Select Case objFieldSP.Name
                            Case "Title"
630:                            If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "Subject"
                                End If
640:                        Case "Comment", "Body", "Description", "Comments"
650:                            If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Note Then
                                    strItem = "HTMLBody"
                                End If
660:                    End Select
670:                Case Microsoft.Office.Interop.Outlook.OlItemType.olJournalItem
680:                    Select Case objFieldSP.Name
                            ' Journal items pair Title with Subject and a Note field named
                            ' Comment, Body or Description with Body; unlike mail, Comments is not
                            ' matched here.
                            Case "Title"
690:                            If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "Subject"
                                End If
700:                        Case "Comment", "Body", "Description"
710:                            If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Note Then
                                    strItem = "Body"
                                End If
720:                    End Select
730:                Case Microsoft.Office.Interop.Outlook.OlItemType.olTaskItem
740:                    Select Case objFieldSP.Name
                            ' Task lists also pair Status, Priority, StartDate, DueDate and
                            ' PercentComplete with Outlook fields of the matching kind, each only
                            ' when the SharePoint type fits.
                            Case "Title"
750:                            If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "Subject"
                                End If
760:                        Case "Comment", "Body", "Description"
770:                            If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Note Then
                                    strItem = "Body"
                                End If
780:                        Case "Status"
790:                            If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Choice Then
                                    strItem = "Status"
                                End If
800:                        Case "Priority"
810:                            If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Choice Then
                                    strItem = "Importance"
                                End If
820:                        Case "StartDate"
830:                            If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.DateTime Then
                                    strItem = "StartDate"
                                End If
840:                        Case "DueDate"
850:                            If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.DateTime Then
                                    strItem = "DueDate"
                                End If
860:                        Case "PercentComplete"
870:                            If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Number Then
                                    strItem = "PercentComplete"
                                End If
880:                    End Select
890:                Case Microsoft.Office.Interop.Outlook.OlItemType.olAppointmentItem
900:                    Select Case objFieldSP.Name
                            ' In appointment lists, EventDate pairs with Start and EndDate with
                            ' End, both only as DateTime fields.
                            Case "Title"
910:                            If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "Subject"
                                End If
920:                        Case "Comment", "Body", "Description", "Comments"
930:                            If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Note Then
                                    strItem = "Body"
                                End If
940:                        Case "Location"
950:                            If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "Location"
                                End If
960:                        Case "Priority"
970:                            If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Choice Then
                                    strItem = "Importance"
                                End If
980:                        Case "EndDate"
990:                            If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.DateTime Then
                                    strItem = "End"
                                End If
1000:                       Case "EventDate"
1010:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.DateTime Then
                                    strItem = "Start"
                                End If
1020:                   End Select
1030:               Case Microsoft.Office.Interop.Outlook.OlItemType.olContactItem
1040:                   Select Case objFieldSP.Name
                            ' Contact Title pairs with LastName, and the work address fields pair
                            ' with the Business address parts. WorkAddress must be a Note field,
                            ' while the others must be Text.
                            Case "Title"
1050:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "LastName"
                                End If
1060:                       Case "Comment", "Body", "Description", "Comments"
1070:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Note Then
                                    strItem = "Body"
                                End If
1080:                       Case "FirstName"
1090:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "FirstName"
                                End If
1100:                       Case "FullName"
1110:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "FullName"
                                End If
1120:                       Case "Email"
1130:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "Email1Address"
                                End If
1140:                       Case "Company"
1150:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "CompanyName"
                                End If
1160:                       Case "JobTitle"
1170:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "JobTitle"
                                End If
1180:                       Case "WorkPhone"
1190:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "BusinessTelephoneNumber"
                                End If
1200:                       Case "HomePhone"
1210:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "HomeTelephoneNumber"
                                End If
1220:                       Case "CellPhone"
1230:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "MobileTelephoneNumber"
                                End If
1240:                       Case "WorkFax"
1250:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "BusinessFaxNumber"
                                End If
1260:                       Case "WorkAddress"
1270:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Note Then
                                    strItem = "BusinessAddress"
                                End If
1280:                       Case "WorkCity"
1290:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "BusinessAddressCity"
                                End If
1300:                       Case "WorkState"
1310:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "BusinessAddressState"
                                End If
1320:                       Case "WorkZip"
1330:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "BusinessAddressPostalCode"
                                End If
1340:                       Case "WorkCountry"
1350:                           If objFieldSP.FieldType = Microsoft.SharePoint.Client.FieldType.Text Then
                                    strItem = "BusinessAddressCountry"
                                End If
1360:                   End Select
1370:           End Select

1380:           If strItem <> "" Then
1390:               If objSelectedFields.dicList.ContainsKey(strItem) Then
1400:                   For Row = 0 To (FPS.ActiveSheet.RowCount - 1)
1410:                       If FPS.ActiveSheet.GetText(Row, 0) = strItem Then
1420:                           FPS.ActiveSheet.SetText(Row, 2, objFieldSP.Caption)
1430:                           objSelectedFields.dicList.Remove(strItem)
1440:                           Exit For
1450:                       End If
1460:                   Next
1470:               End If
1480:           End If
1490:       End If
1500:   Next

1510:   blnIsText = True
1520:   If objSelectedFields.dicList.Count > 0 Then
1530:       For Each objOutlookField In objSelectedFields.dicList.Values
1540:           blnIsText = True
1550:           strItem = objOutlookField.FieldName
1560:           strFieldName = GetDataType(objOutlookField.FieldType)
1570:           DataType = GetEquivalentSharePointDataType(strFieldName)

1580:           strSharePointFieldName = GetCandidateSharePointFieldNameFromOutlookFieldName(strItem)

1590:           If strSharePointFieldName <> "" Then
1600:               objFieldsTobeCreated.Add(strItem, strSharePointFieldName)

1610:               If objListFields.dicList.ContainsKey(strSharePointFieldName) Then
1620:                   objFieldSP = objListFields.dicList(strSharePointFieldName)
1630:                   If objFieldSP.FieldType <> DataType Then
1640:                       blnIsText = True
1650:                   Else
1660:                       blnIsText = False
1670:                   End If
1680:               End If
1690:               If blnIsText Then
1700:                   fldCollectionFieldsToadd.Add(NewFieldSP(strSharePointFieldName, DataType, False, NoteType))
1710:               End If
1720:           End If
1730:       Next
1740:   End If

1750:   If fldCollectionFieldsToadd.Count > 0 Then
1760:       Dim SharePointClient As cSharePointConnection = Nothing

1770:       SharePointClient = ConnectToSharePointListCommonCode(Me.tCaseListSiteURL, Me.tCaseListName, Me.tCaseListGUID, False)

1780:       If SharePointClient IsNot Nothing Then
1790:           blnSuccess = SharePointClient.AddNewFields(fldCollectionFieldsToadd)
1800:       End If
1810:   Else
1820:       blnSuccess = True
1830:   End If
1840:   If blnSuccess Then
1850:       Me.LoadSPList(Me.tCaseListSiteURL, Me.tCaseListName, Me.tCaseListGUID, True)

1860:       For Each objOutlookField In objSelectedFields.dicList.Values
1870:           For Row = 0 To (FPS.ActiveSheet.RowCount - 1)
1880:               If FPS.ActiveSheet.GetText(Row, 0) = objOutlookField.FieldName Then
                    ' A field with no candidate name keeps its blank cell.
1890:                   If objFieldsTobeCreated.ContainsKey(objOutlookField.FieldName) Then FPS.ActiveSheet.SetText(Row, 2, objFieldsTobeCreated.Item(objOutlookField.FieldName))
1900:                   Exit For
1910:               End If
1920:           Next
1930:       Next
1940:   End If
1950:   Exit Sub
' An error in any pass ends here, including a row whose column 0 text is not a key of
' objOutlookFields. Nothing is created or written after that point.
L76:
1960:   subGlobalErrorHandler(Err, Erl, "fCommonMappings.AutoCreateFields", "")
    End Sub
    ''' <summary>
    ''' Returns True for the 34 internal names listed and False for any other. AutoCreateFields uses
    ''' it to decide which existing list fields may be matched to Outlook fields. Category,
    ''' V3Comments, Facilities, ParticipantsPicker, FreeBusy, AssignedTo and WebPage pass here but
    ''' have no Outlook pairing there, so they are not filled.
    ''' </summary>
    Public Function IsPreDefinedSharPointListFields(ByVal strSharePointFieldName As String) As Boolean
        IsPreDefinedSharPointListFields = False
        Select Case strSharePointFieldName
            Case "Title"
                Return True
            Case "Comment"
                Return True
            Case "Body"
                Return True
            Case "Category"
                Return True
            Case "V3Comments"
                Return True
            Case "Description"
                Return True
            Case "EventDate"
                Return True
            Case "EndDate"
                Return True
            Case "Facilities"
                Return True
            Case "Location"
                Return True
            Case "ParticipantsPicker"
                Return True
            Case "FreeBusy"
                Return True
            Case "StartDate"
                Return True
            Case "DueDate"
                Return True
            Case "PercentComplete"
                Return True
            Case "AssignedTo"
                Return True
            Case "Priority"
                Return True
            Case "Status"
                Return True
            Case "FirstName"
                Return True
            Case "FullName"
                Return True
            Case "Email"
                Return True
            Case "Company"
                Return True
            Case "JobTitle"
                Return True
            Case "WorkPhone"
                Return True
            Case "HomePhone"
                Return True
            Case "CellPhone"
                Return True
            Case "WorkFax"
                Return True
            Case "WorkAddress"
                Return True
            Case "WorkCity"
                Return True
            Case "WorkState"
                Return True
            Case "WorkZip"
                Return True
            Case "WorkCountry"
                Return True
            Case "WebPage"
                Return True
            Case "Comments"
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Clears TopMost as the form loads; SelectSiteList also clears it before showing the chooser
    ''' dialog.
    ''' </summary>
    Private Sub fCommonMappings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.TopMost = False
    End Sub
End Class
