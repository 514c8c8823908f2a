' Drives a spread grid where each row pairs an Outlook field (column 0) and its data type (column
' 1) with a SharePoint list column picked from a combo box in that row (column 2). Loading
' connects to the list and keeps its fields in the shared objListFields. It then builds the combos
' and, on first load, locks the first two columns and fills column 2 from the saved mapping.
' Saving reads the grid back into a new cMappings keyed by Outlook field and rejects duplicate or
' empty mappings. It then stores the result in the team's configured lists under a folder-and-list
' key, persists them and pushes choice, note and user column settings to the list in one batch.
' Picking the new-field entry in a combo creates a column on the list and rebuilds the combos.
Imports PeldeNor.SharePointPublisherHelperP.mOutlookSupportedFields
Imports PeldeNor.SharePointPublisherHelperP.mSharePoint
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports Microsoft.SharePoint.Client
Imports PeldeNor.SharePointPublisherHelperP.mVariables

Partial Public Class fMappings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills every label, option, button, menu item and the window title from the LANG_ constants,
    ''' so all visible text follows the language module.
    ''' </summary>
    Private Sub LoadCaptions()
10:     On Error GoTo L0

20:     lblForOutlookFolder.Text = LANG_FOR_OUTLOOK_FOLDER
30:     optRetrieveFirstItem.Text = LANG_RETRIEVE_FROM_FIRST_ITEM
40:     lblFormCaption.Text = LANG_WHICH_FORM_TO_USE
50:     optDefaultForm.Text = LANG_DEFAULT_FORM
60:     optCustomForm.Text = LANG_CUSTOM_FORM
70:     lblSpecifyMessageClassForCustomForm.Text = LANG_SPECIFY_MESSAGE_CLASS
80:     lblAvailableClass.Text = LANG_AVAILABLE_CLASS
90:     lblCustomFormName.Text = LANG_CUSTOM_FORM_NAME
100:    lblMapFieldsBetween.Text = LANG_lblSelectListPublish
110:    lblOptional.Text = LANG_PREDEFINED_FIELDS
120:    lblCustomFields.Text = LANG_USER_DEFINED_FIELDS
130:    lblMapFieldsBetween.Text = LANG_lblMapFieldsBetween
140:    lblFormClass.Text = LANG_FORM_CLASS
150:    lblSelectMailorPost.Text = LANG_lblSelectMailorPost
160:    cmdRetrieve.Text = LANG_LOAD
170:    cmdLoadDefault.Text = LANG_LOAD
180:    cmdSharePointListURL.Text = LANG_SPECIFY_URL
190:    cmdClearApp.Text = LANG_CLEAR
200:    cmdAutoCreateSPFields.Text = LANG_cmdAutoCreateSPFields
210:    cmdSave.Text = LANG_SAVE
220:    cmdExit.Text = LANG_EXIT
230:    Me.Text = LANG_COMMON_FIELDS_MAPPING
240:    AllFieldsToolStripMenuItem.Text = LANG_FOR_ALL_UNMAPPED_FIELDS
250:    ForTheFollowingFieldsToolStripMenuItem.Text = LANG_FOR_THE_FOLLOWING_FIELDS

260:    Exit Sub
L0:
270:    subGlobalErrorHandler(Err, Erl, "fMappings.LoadCaptions", "")
    End Sub
    ''' <summary>
    ''' Blanks the SharePoint column (column 2) on every row. Once the loop switches to Resume Next,
    ''' that setting stays in force for the remaining rows, so a failure on one row skips only that
    ''' row instead of reaching the handler.
    ''' </summary>
    Private Sub ResetGrids()
10:     On Error GoTo L0

20:     Dim lRow As Integer
        Dim sExcls As String
30:     For lRow = 0 To FPS.ActiveSheet.RowCount - 1
40:         sExcls = ""
50:         On Error Resume Next
60:         FPS.ActiveSheet.SetText(lRow, 2, sExcls)
70:         Err.Clear()
        Next
90:     Exit Sub
L0:
100:    subGlobalErrorHandler(Err, Erl, "fMappings.ResetGrids", "")
    End Sub
    ''' <summary>
    ''' Connects through ConnectToSharePointListCommonCode and leaves quietly when that returns
    ''' Nothing. The fields go into the shared objListFields, which ApplyMappings, cmdSave_Click,
    ''' AddUpdateChoiceItems and DuplicateFields all read, so this must run before any of them.
    ''' blnPass is handed to GetListFields, and the fields are used only when it is still True
    ''' afterwards. An empty field dictionary is reported as a missing list. "[X]" is replaced by
    ''' the URL box text before the box is cleared; reversing those two steps would put an empty URL
    ''' in the message.
    ''' </summary>
    Private Sub LoadSPList(strURL As String, strListName As String, strListGUID As String, Optional blnReload As Boolean = False)
10:     On Error GoTo L0


20:     Dim blnPass As Boolean = True

30:     Dim objSPConnection As cSharePointConnection = Nothing

40:     objSPConnection = ConnectToSharePointListCommonCode(strURL, strListName, strListGUID, True)

50:     If objSPConnection Is Nothing Then Exit Sub
60:     objListFields = objSPConnection.GetListFields(blnPass)

70:     If blnPass Then
80:         If objListFields IsNot Nothing Then
90:             If objListFields.dicList.Count > 0 Then
100:                ApplyMappings(blnReload)
                Else
120:                lblWarning.Text = Replace(LANG_SHAREPOINT_LIST_DOES_NOT_EXIST, "[X]", txtSharePointListURL.Text)
130:                txtSharePointListURL.Text = ""
                End If
            End If
        End If

170:    Exit Sub
L0:
180:    subGlobalErrorHandler(Err, Erl, "fMappings.LoadSPList", "")
    End Sub

    ''' <summary>
    ''' Rebuilds the column 2 editors from objListFields. blnReload is False on form load and True
    ''' after a column has been added from the grid; in that case the saved mapping must not
    ''' overwrite choices the user has already made in this session.
    ''' </summary>
    Private Sub ApplyMappings(Optional blnReload As Boolean = False)
10:     On Error GoTo L0


20:     If objListFields Is Nothing Then Exit Sub

        'load Grids with SharePoint fields details

70:     If objListFields.dicList.Count > 0 Then
            Dim lRow As Long
            Dim sText, sPrevText As String
            ' Each row with text in column 1 gets its own ComboBoxCellType and ListBox. ToListBox
            ' receives that data-type text, so the options offered can differ from row to row, and
            ' rows with an empty column 1 keep their current cell type.
            Dim objCol As ComboBoxCellType

80:         For lRow = 0 To FPS.ActiveSheet.RowCount - 1

90:             With FPS.ActiveSheet
100:                sText = .GetText(lRow, 0)
110:                sPrevText = .GetText(lRow, 1)
                    'add combo box to grid that are specific to sharepoint list fields
120:                If sPrevText <> "" Then
130:                    objCol = New ComboBoxCellType
140:                    .Cells(lRow, 2).CellType = objCol
150:                    Dim objListBox As New ListBox

160:                    objListFields.ToListBox(objListBox, sPrevText)
                        ' Sorted is set after ToListBox has added the items, and a ListBox
                        ' re-sorts its existing items when Sorted becomes True.
                        With objListBox
170:                        .BackColor = Color.Beige
180:                        .BorderStyle = BorderStyle.Fixed3D
190:                        .ForeColor = Color.Red
200:                        .ItemHeight = 30
210:                        .Sorted = True
                        End With
220:                    objCol.ListControl = objListBox
                    End If
                End With
            Next

250:        If blnReload = False Then
260:            LockCells(0, 1, 0, FPS.ActiveSheet.RowCount - 1, True)

                'only load config mapping on form load
270:            ApplySelectedMapping(ConfigureListSetting.Mappings)
            End If
        End If


300:    Exit Sub
L0:
310:    subGlobalErrorHandler(Err, Erl, "fMappings.ApplyMappings", "")
    End Sub


    ''' <summary>
    ''' Writes saved mappings into column 2. For each mapping, every row is scanned and its Outlook
    ''' name compared case-insensitively. A match counts only when the mapping's SharePointField
    ''' key, the internal name stored by cmdSave_Click, is still in objListFields.dicList; the cell
    ''' then shows that field's Caption, not the key. Mappings whose column has left the list leave
    ''' the row unchanged. Example: with 5 saved mappings of which 4 columns still exist, and
    ''' blnShowAppliedMappingCount True, the label reads "Only 4 mapped fields association applied
    ''' out of 5".
    ''' </summary>
    Private Sub ApplySelectedMapping(objMappings As cMappings, Optional blnShowAppliedMappingCount As Boolean = False)
10:     On Error GoTo L0

        Dim lRow As Long
        Dim strOutlookField, strSharePointField As String
        Dim objFieldMap As cMapping
        Dim objSharePointField As cSharePointField
70:     Dim intMappingCount As Integer = objMappings.dicList.Count
80:     Dim intMappingSuccessCount As Integer = 0

90:     For Each objFieldMap In objMappings.dicList.Values
            'get list field properties
100:        For lRow = 0 To FPS.ActiveSheet.RowCount - 1
110:            strOutlookField = FPS.ActiveSheet.GetText(lRow, 0)
                'locate outlook field and map it
120:            If LCase(strOutlookField) = LCase(objFieldMap.OutlookField) Then
                    'apply if sharepoint field name is retrieved
                    'update field mapping text value
130:                If objListFields.dicList.ContainsKey(objFieldMap.SharePointField) Then
140:                    intMappingSuccessCount = intMappingSuccessCount + 1
150:                    objSharePointField = objListFields.dicList(objFieldMap.SharePointField)
160:                    strSharePointField = objSharePointField.Caption
170:                    FPS.ActiveSheet.SetText(lRow, 2, strSharePointField)
                    End If
                End If
            Next
        Next

220:    If blnShowAppliedMappingCount Then
230:        If intMappingSuccessCount = intMappingCount Then
240:            lblWarning.Text = "All " & intMappingCount & " mapped fields association applied successfully!"
            Else
260:            lblWarning.Text = "Only " & intMappingSuccessCount & " mapped fields association applied out of " & intMappingCount
            End If
        End If

290:    Exit Sub
L0:
300:    subGlobalErrorHandler(Err, Erl, "fMappings.ApplySelectedMapping", "")
    End Sub
    ''' <summary>
    ''' Sets four columns on the active sheet: Outlook field, data type, SharePoint field and a
    ''' hidden user-defined-field column. Every other routine here reads and writes columns 0 to 2
    ''' by index, so their order must stay as set.
    ''' </summary>
    Private Sub subSetupGrid()

10:     On Error GoTo L0


40:     With FPS.ActiveSheet
50:         .ColumnCount = 4

60:         .ColumnHeader.Cells(0, 0).Text = LANG_OUTLOOK_FIELD
70:         .ColumnHeader.Cells(0, 1).Text = LANG_DATA_TYPE
80:         .ColumnHeader.Cells(0, 1).HorizontalAlignment = CellHorizontalAlignment.Center
90:         .ColumnHeader.Cells(0, 2).Text = LANG_SHAREPOINT_FIELD
100:        .ColumnHeader.Cells(0, 3).Text = "User Defined Field"
110:        .Columns(3).Visible = False
        End With

        'sort spread grid
        With FPS
            ' Auto-sort lets users reorder rows by clicking a header. The routines in this form
            ' find rows by scanning their text, not by fixed position, so they still work after a
            ' sort.
            Dim iCols As Integer
130:        For iCols = 0 To .Sheets(0).ColumnCount - 1
                'sort grid
140:            .Sheets(0).Columns(iCols).AllowAutoSort = True
            Next iCols
        End With

170:    Exit Sub
L0:
180:    subGlobalErrorHandler(Err, Erl, "fMappings.subSetupGrid", "")
    End Sub

    ''' <summary>
    ''' Locks or unlocks the block from (Row, Col) to (row2, col2). The parameters take columns
    ''' first while Cells takes rows first, so the call LockCells(0, 1, 0, RowCount - 1, True) in
    ''' ApplyMappings locks columns 0 and 1 across all rows.
    ''' </summary>
    Public Sub LockCells(Col As Long, col2 As Long, Row As Long, row2 As Long, celllock As Boolean)
10:     On Error GoTo L0

20:     FPS.ActiveSheet.Cells(Row, Col, row2, col2).Locked = celllock
30:     Exit Sub
L0:
40:     subGlobalErrorHandler(Err, Erl, "fMappings.LockCells", "")
    End Sub

    ''' <summary>
    ''' Hides rather than closes the form. Hide does not raise FormClosing, so SaveUISettings does
    ''' not run on this path, and clearing objMappings drops any mapping built in this session.
    ''' </summary>
    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        objMappings = Nothing
        Hide()
    End Sub

    ''' <summary>
    ''' Builds a fresh cMappings from every row whose column 2 is not blank, keyed by the trimmed
    ''' Outlook name; when two rows share an Outlook name, the first row wins. The stored
    ''' SharePointField is the internal name looked up from the displayed caption, which is the key
    ''' ApplySelectedMapping later expects. objMappings is replaced before validation, so after a
    ''' rejected save it holds the rejected set. On success, Close raises FormClosing, which saves
    ''' the UI settings, and any error from Dispose is ignored.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
10:     On Error GoTo L0


        Dim lRow As Long
30:     Dim strSPValue As String = ""
40:     Dim strOutlookValue As String = ""
        Dim objMapping As cMapping
70:     objMappings = New cMappings
        Dim strOutlookField, strFieldName, strWarning As String

80:     For lRow = 0 To FPS.ActiveSheet.RowCount - 1
90:         strSPValue = FPS.ActiveSheet.GetText(lRow, 2)
100:        If Trim(strSPValue) <> "" Then
110:            strOutlookValue = FPS.ActiveSheet.GetText(lRow, 0)
120:            objMapping = New cMapping
130:            With objMapping
140:                .OutlookField = Trim(strOutlookValue)
                    'get field name from SharePoint list to save
150:                strFieldName = objListFields.GetSharePointFieldName(Trim(strSPValue))
160:                .SharePointField = strFieldName
                End With
180:            If Not objMappings.dicList.ContainsKey(objMapping.OutlookField) Then objMappings.dicList.Add(objMapping.OutlookField, objMapping)
            End If
        Next

220:    strWarning = DuplicateFields(objMappings)
230:    If strWarning <> "" Then
240:        lblWarning.Text = strWarning
            ' A duplicate target ends the save before anything reaches the configured lists.
            Exit Sub
        End If

260:    If TotalMappedFieldsCount(objMappings) = 0 Then
270:        lblWarning.Text = LANG_WARNING_REQUIRE_AT_LEAST_ONE_FIELD_MAPPING
            ' With no mapped field, nothing is stored and the user stays on the form.
            Exit Sub
        End If
290:    With ConfigureListSetting
300:        .EntryID = objFolder.EntryID
310:        .strFolderPath = txtCurrentFolder.Text
320:        .ListSiteURL = tCaseListSiteURL
330:        .ListName = tCaseListName
340:        .ListGUID = tCaseListGUID
350:        .Mappings = objMappings
360:        .blnFolderSpecific = True

            ' The key combines the folder EntryID, site URL and list name, so each folder-and-list
            ' pair holds one setting: a new pair is added and an existing one is replaced.
            ' objSelectedConfigureList then points at the same object, and the whole collection is
            ' serialized and saved. AddUpdateChoiceItems runs after that and has its own handler,
            ' so a failure while updating the schema leaves the saved mapping in place.
            SelectedKey = GetKeyNameFolder(.EntryID, .ListSiteURL, .ListName)

370:        If Not objTeamSettings.objConfiguredLists.DicList.ContainsKey(SelectedKey) Then
380:            objTeamSettings.objConfiguredLists.DicList.Add(SelectedKey, ConfigureListSetting)
            Else
400:            objTeamSettings.objConfiguredLists.DicList(SelectedKey) = ConfigureListSetting
            End If

            'update reference to new configuration list class
420:        objSelectedConfigureList = ConfigureListSetting


430:        objTeamSettings.SaveConfiguredList("ConfiguredLists", objTeamSettings.objConfiguredLists.ToStringValues)

            'perform advance tasks on sharepoint list to improve user experience
440:        AddUpdateChoiceItems()

450:        subSendMessage(0)
        End With

460:    Close()
470:    On Error Resume Next
480:    Dispose()
490:    Err.Clear()

520:    Exit Sub
L0:
530:    subGlobalErrorHandler(Err, Erl, "fMappings.cmdSave.Click", "")
    End Sub


    ''' <summary>
    ''' Serializes the given configured lists with ToStringValues and writes them to the
    ''' "ConfiguredLists" value under the key that EncodeFolderPath builds from strRootFolderPath.
    ''' </summary>
    Public Sub SaveConfiguredListsToRegistry(strSiteAndListPath As String, CommonConfiguredLists As cConfiguredLists)
10:     On Error GoTo L0

20:     WriteSettingToRegistry(EncodeFolderPath(strRootFolderPath), "ConfiguredLists", CommonConfiguredLists.ToStringValues)

30:     Exit Sub
L0:
40:     subGlobalErrorHandler(Err, Erl, "fMappings.SaveConfiguredListsToRegistry", "")
    End Sub

    ''' <summary>
    ''' Queues schema changes for mapped columns according to the data type in column 1, keyed by
    ''' internal name so each column is updated once, with the first row winning. "Choice" rows are
    ''' queued only when GetChoiceList returns a list for the Outlook field, and they become
    ''' single-value with no fill-in. "Note" rows get MultipleValues, plus rich text and full HTML
    ''' only for HTMLBody. "User" rows get MultipleValues. Rows whose name lookup comes back empty
    ''' are skipped, and the batch is sent in one call only when something was queued.
    ''' </summary>
    Private Sub AddUpdateChoiceItems()
        'look for choice fields and tries to add items that is already selected
        Dim lRow As Long
        Dim strSPValue As String
        Dim strInternalFieldName As String
        Dim strDisplayFieldName As String
        Dim strOutlookField, strDataType As String
        Dim ChoiceList As List(Of String)
60:     ChoiceList = Nothing

70:     Dim dicFieldsToUpdate As New Dictionary(Of String, SPFieldUpdate)

90:     On Error GoTo L0
        'loop through all mappings
100:    For lRow = 0 To FPS.ActiveSheet.RowCount - 1
110:        strSPValue = FPS.ActiveSheet.GetText(lRow, 2)
120:        strDataType = FPS.ActiveSheet.GetText(lRow, 1)
130:        If Trim(strSPValue) <> "" Then
140:            strOutlookField = FPS.ActiveSheet.GetText(lRow, 0)
150:            If strDataType = "Choice" Then

160:                strInternalFieldName = objListFields.GetSharePointFieldName(Trim(strSPValue), FieldType.Choice)
170:                If strInternalFieldName <> "" Then
180:                    ChoiceList = GetChoiceList(strOutlookField)
190:                    If ChoiceList IsNot Nothing Then
200:                        Dim objFTU As New SPFieldUpdate
210:                        With objFTU
220:                            .InternalName = strInternalFieldName
230:                            .DisplayName = Trim(strSPValue)
240:                            .DataType = FieldType.Choice
250:                            .ChoiceList = ChoiceList
260:                            .MultipleValues = False
270:                            .FillInChoice = False
280:                            .blnMultiSelect = False
                            End With
300:                        If Not dicFieldsToUpdate.ContainsKey(strInternalFieldName) Then dicFieldsToUpdate.Add(strInternalFieldName, objFTU)
                        End If
                    End If
340:            ElseIf strDataType = "Note" Then
350:                strInternalFieldName = Trim(fNZ(objListFields.GetSharePointFieldName(Trim(strSPValue), FieldType.Note), VariantType.Char))
                    'it is note field
360:                If strInternalFieldName <> "" Then
370:                    Dim objFTU As New SPFieldUpdate
380:                    With objFTU
390:                        .InternalName = strInternalFieldName
400:                        .DisplayName = Trim(strSPValue)
410:                        .DataType = FieldType.Note
420:                        .ChoiceList = Nothing
430:                        .MultipleValues = True
440:                        If strOutlookField = "HTMLBody" Then
450:                            .RichText = True
460:                            .FullHTML = True
                            Else
480:                            .RichText = False
490:                            .FullHTML = False
                            End If
                        End With
510:                    If Not dicFieldsToUpdate.ContainsKey(strInternalFieldName) Then dicFieldsToUpdate.Add(strInternalFieldName, objFTU)
                    End If
540:            ElseIf strDataType = "User" Then
550:                strInternalFieldName = Trim(fNZ(objListFields.GetSharePointFieldName(Trim(strSPValue), FieldType.User), VariantType.Char))
560:                If strInternalFieldName <> "" Then
570:                    Dim objFTU As New SPFieldUpdate
580:                    With objFTU
590:                        .InternalName = strInternalFieldName
600:                        .DisplayName = Trim(strSPValue)
610:                        .DataType = FieldType.User
620:                        .ChoiceList = Nothing
630:                        .MultipleValues = True
                        End With
650:                    If Not dicFieldsToUpdate.ContainsKey(strInternalFieldName) Then dicFieldsToUpdate.Add(strInternalFieldName, objFTU)
                    End If
                End If
            End If
        Next

        'update list fields choice items here
710:    If dicFieldsToUpdate.Count > 0 Then
720:        UpdateSharePointCaseFieldSchemaSPBatch(dicFieldsToUpdate)
        End If

740:    dicFieldsToUpdate.Clear()
750:    dicFieldsToUpdate = Nothing
760:    Exit Sub
L0:
770:    subGlobalErrorHandler(Err, Erl, "fMappings.AddUpdateChoiceItems", "")
    End Sub
    ''' <summary>
    ''' Opens its own cSharePointConnection from the case list URL, name and GUID instead of using
    ''' ConnectToSharePointListCommonCode, and returns what UpdateFieldSchemaOfListBatch reports. On
    ''' error it returns Nothing, which a Boolean function yields as False.
    ''' </summary>
    Public Function UpdateSharePointCaseFieldSchemaSPBatch(dicFieldsToUpdate As Dictionary(Of String, SPFieldUpdate)) As Boolean
10:     On Error GoTo L0
20:     Dim objSPConnection As cSharePointConnection = Nothing
        'try this as workaround for internal field name issue that cannot be pulled from custom case forms
30:     objSPConnection = New cSharePointConnection(tCaseListSiteURL, tCaseListName, tCaseListGUID)

40:     If objSPConnection Is Nothing Then Exit Function
50:     Return objSPConnection.UpdateFieldSchemaOfListBatch(dicFieldsToUpdate)
70:     Exit Function
L0:
80:     subGlobalErrorHandler(Err, Erl, "fMappings.UpdateSharePointCaseFieldSchemaSPBatch(dicFieldsToUpdate)", "")
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first conflict found, or "" when there is none. For each mapping, GetDataType on
    ''' its column is stored in a Boolean; when that is True, the column is not checked for
    ''' duplicates. Otherwise, another mapping with the same SharePointField and a different Outlook
    ''' field fills LANG_WARNING_DUPLICATE_MAPPING. Example: with Subject and Body both mapped to
    ''' Title and Subject enumerated first, "[X]" becomes Subject and "[Y]" becomes Body. Dictionary
    ''' keys are Outlook names, so the OutlookField test only keeps a mapping from matching itself.
    ''' </summary>
    Private Function DuplicateFields(objMappings As cMappings) As String
10:     On Error GoTo L1
20:     DuplicateFields = ""
        Dim objMap, objmap2 As cMapping
50:     Dim blnCheckMultiSelect As Boolean = False
60:     For Each objMap In objMappings.dicList.Values
70:         blnCheckMultiSelect = objListFields.GetDataType(objMap.SharePointField)
80:         For Each objmap2 In objMappings.dicList.Values
90:             If blnCheckMultiSelect = False And objMap.SharePointField = objmap2.SharePointField And objmap2.OutlookField <> objMap.OutlookField Then
                    DuplicateFields = Replace(Replace(LANG_WARNING_DUPLICATE_MAPPING, "[X]", objMap.OutlookField), "[Y]", objmap2.OutlookField)
110:                Exit Function
                End If
            Next
        Next
150:    Exit Function
L1:
170:    subGlobalErrorHandler(Err, Erl, "fMappings.DuplicateFields", "")
        ' The caller's <> "" test treats this Nothing as empty, so the save carries on after an
        ' error here.
        Return Nothing
    End Function

    ''' <summary>
    ''' Stores UI settings whenever the form closes, including the Close at the end of a successful
    ''' save.
    ''' </summary>
    Private Sub fMappings_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveUISettings()
    End Sub


    ''' <summary>
    ''' Acts only when the chosen entry is the "[NEW LIST FIELD]" placeholder; any other choice
    ''' stays as the combo set it. The new column's type comes from the row's data type through
    ''' GetEquivalentSharePointDataType. A blank or cancelled InputBox writes "" into the cell, so
    ''' the placeholder is not kept as a mapping. After a successful add, LoadSPList runs with
    ''' blnReload True to refresh objListFields and rebuild every combo with the new column. Only
    ''' then is the cell set to the new name.
    ''' </summary>
    Private Sub FPS_ComboCloseUp(sender As Object, e As EditorNotifyEventArgs) Handles FPS.ComboCloseUp
10:     On Error GoTo L1

        Dim strType, strValue, AddFieldName As String

60:     strValue = FPS.ActiveSheet.Cells(e.Row, e.Column).Text
70:     strType = FPS.ActiveSheet.GetText(e.Row, 1)


        Dim strColumnDataType As String


80:     strColumnDataType = GetEquivalentSharePointDataType(strType)

90:     If strValue = "[NEW LIST FIELD]" Then
110:        AddFieldName = InputBox(LANG_SPECIFY_UNIQUE_NAME, LANG_FIELD_NAME)
120:        strValue = ""
140:        If AddFieldName <> "" Then
150:            strValue = AddFieldName
160:            If AddNewFieldToSharePointList(AddFieldName, strColumnDataType) Then
170:                LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID, True)
180:                FPS.ActiveSheet.SetText(e.Row, e.Column, strValue)
                End If
            Else
210:            FPS.ActiveSheet.SetText(e.Row, e.Column, strValue)
            End If
        End If
' Both the normal path and the handler's Resume leave through here, so an error is logged once and
' then cleared.
exitsub:
240:    Exit Sub
L1:
250:    subGlobalErrorHandler(Err, Erl, "fMappings.FPS_ComboSelChange", "")
260:    Resume exitsub
    End Sub

    ''' <summary>
    ''' Connects with the last argument False, unlike LoadSPList. Builds one field definition string
    ''' with NewFieldSP, passing NoteType (RichTextOnly unless given), wraps it in a Collection and
    ''' returns the result of AddNewFields. The result is False when no connection is made, and
    ''' Nothing, read as False, on error.
    ''' </summary>
    Private Function AddNewFieldToSharePointList(strFieldName As String, DataType As FieldType, Optional NoteType As SPNoteFieldType = SPNoteFieldType.RichTextOnly) As Boolean

10:     On Error GoTo L0

20:     Dim blnStatus As Boolean = False
30:     Dim colFields As New Collection
40:     Dim objSPConnection As cSharePointConnection = Nothing
50:     objSPConnection = ConnectToSharePointListCommonCode(tCaseListSiteURL, tCaseListName, tCaseListGUID, False)
60:     If objSPConnection IsNot Nothing Then
70:         Dim objFTU As String = NewFieldSP(strFieldName, DataType, False, NoteType)
            'add field here
            colFields.Add(objFTU)
80:         blnStatus = objSPConnection.AddNewFields(colFields)
        End If
100:    Return blnStatus

L0:
120:    subGlobalErrorHandler(Err, Erl, "fMappings.AddNewFieldToSharePointList", "")
        Return Nothing
    End Function
End Class
