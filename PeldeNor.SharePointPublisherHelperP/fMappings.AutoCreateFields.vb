' Fills in blank SharePoint column entries of the mapping grid FPS, where column 0 holds the
' Outlook field name and column 2 the SharePoint field name, for the current OutlookItemType. A
' first pass splits grid rows into mapped and unmapped fields and drops already mapped SharePoint
' fields from a working copy of objListFields. Unmapped fields, optionally narrowed by a dialog,
' are first matched to predefined SharePoint list fields by name and type. Any that are left get a
' candidate SharePoint name, and missing fields are created through a SharePoint connection. The
' list is then loaded again and the names are written into the grid.
#Region "Imports Statements"
Imports Microsoft.Office.Interop
Imports FarPoint.Win.Spread
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.SharePoint.Client
Imports System.ComponentModel

#End Region

Partial Public Class fMappings
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Type decides whether the user picks the fields to handle: with
    ''' AutoCreateFieldsMode.UserChosenFields a selection dialog is shown, and with any other value
    ''' every unmapped grid row is handled. Uses the form state FPS, objOutlookFields,
    ''' objListFields, OutlookItemType and the tCaseList site, name and GUID.
    ''' </summary>
    Public Sub AutoCreateFields(Type As AutoCreateFieldsMode)
        ' Any error not covered by the local On Error Resume Next blocks jumps to ErrorHandler,
        ' which reports it and ends the method without resuming.
        On Error GoTo ErrorHandler
        '----------------------------------------------------------------------------------------------
        '  applies only to user mappings form where the user field is blank
        '  If there are SharePoint fields matching there native types yet, create them
        '----------------------------------------------------------------------------------------------
        Dim Ri As Integer 'row index
        Dim OutlookFieldName As String
        Dim ObjSharePointField As cSharePointField
        Dim SharePointFieldName As String
        Dim SharePointDataType As FieldType
        'this does not matter as it matter in case of Note field only
        Dim MultiRichText As SPNoteFieldType = SPNoteFieldType.RichTextFullHtml
        Dim OutlookFieldsFieldNameInSharePoint As String
        ' Starts as False and stays False if no SharePoint connection is obtained, which skips the
        ' final grid update.
        Dim SucCreateNewFields As Boolean
        Dim objNewFields As Collection
        Dim objSelectedFields As cOutlookFields
        Dim objUserSelectedFields As cOutlookFields
        Dim ObjDummy As cOutlookField
        Dim objMappingFile As cOutlookField
        Dim objSharePointFieldsTemp As cSharePointFields
        ' True here means a new SharePoint field should be created for the current Outlook field;
        ' it is set back to True for every field and only cleared when a field of the same name
        ' and type already exists.
        Dim mSharePointFieldFoundForOlkField As Boolean
        Dim TargetOutlookFieldName As String
        objNewFields = New Collection
        objSelectedFields = New cOutlookFields
        objUserSelectedFields = New cOutlookFields

        objSharePointFieldsTemp = New cSharePointFields
        TargetOutlookFieldName = ""
        ' The dictionary constructor copies the entries, so the removals in the first pass shrink
        ' only this working copy and leave objListFields whole for the existence check in the
        ' second pass.
        objSharePointFieldsTemp.dicList = New Dictionary(Of String, cSharePointField)(objListFields.dicList)

        Dim tSharePointFieldName = ""

        ' Filled in the second pass with Outlook field name to candidate SharePoint name, then
        ' read after creation to write those names into grid column 2.
        Dim dictOutlookFieldNameToSharepointName As Dictionary(Of String, String) = New Dictionary(Of String, String)
        ' First pass: each grid row is either unmapped (blank column 2) or mapped, and mapped rows
        ' take their SharePoint field out of the candidates for predefined matching.
        For Ri = 0 To FPS.ActiveSheet.RowCount - 1
            OutlookFieldName = FPS.ActiveSheet.GetText(Ri, 0)
            ' Trimmed so that a cell holding only spaces counts as unmapped.
            SharePointFieldName = Trim(FPS.ActiveSheet.GetText(Ri, 2))
            If SharePointFieldName = "" Then
                'this field was left unmapped
                ObjDummy = objOutlookFields.dicList.Item(OutlookFieldName)
                objUserSelectedFields.dicList.Add(ObjDummy.FieldName, ObjDummy)
            Else
                If objOutlookFields.dicList.ContainsKey(OutlookFieldName) Then
                    ObjDummy = objOutlookFields.dicList.Item(OutlookFieldName)
                    objSelectedFields.dicList.Add(ObjDummy.FieldName, ObjDummy)
                    ' When this yields a non-blank name, that SharePoint field is removed from the
                    ' working copy so it cannot be matched to a second Outlook field;
                    ' Dictionary.Remove just returns False if the name is not a key.
                    tSharePointFieldName = fNZ(GetSharePointFieldName(OutlookFieldName), vbString)
                    If Trim(tSharePointFieldName) <> "" Then

                        objSharePointFieldsTemp.dicList.Remove(tSharePointFieldName)

                    End If
                End If
            End If
        Next

        ' Nothing is left blank, so the method only shows the warning and does no SharePoint work.
        If objUserSelectedFields.dicList.Count = 0 Then
            lblWarning.Text = LANG_ALL_FIELDS_ALREADY_MAPPED
            Exit Sub
        Else
            If Type = AutoCreateFieldsMode.UserChosenFields Then
                Dim mfrmChooseFieldsToBeCreated As frmChooseFieldsToBeCreated
                mfrmChooseFieldsToBeCreated = New frmChooseFieldsToBeCreated
                mfrmChooseFieldsToBeCreated.LoadFields(objUserSelectedFields)
                If mfrmChooseFieldsToBeCreated.ShowDialog = DialogResult.OK Then
                    With mfrmChooseFieldsToBeCreated
                        ' The dialog's selection replaces the full unmapped set, so only the
                        ' fields the user ticked go on to matching and creation.
                        objUserSelectedFields = .objSelectedFields
                    End With
                    ' Closing the dialog is best effort; any error from Close is ignored and
                    ' cleared before the handler is restored further down.
                    On Error Resume Next
                    mfrmChooseFieldsToBeCreated.Close()
                    mfrmChooseFieldsToBeCreated = Nothing
                    Err.Clear()
                Else
                    On Error Resume Next
                    mfrmChooseFieldsToBeCreated.Close()
                    mfrmChooseFieldsToBeCreated = Nothing
                    Err.Clear()
                    Exit Sub
                End If
            End If


            ' Reached with zero when the user confirmed the dialog with nothing selected; nothing
            ' is created or changed.
            If objUserSelectedFields.dicList.Count = 0 Then
                Exit Sub
            End If
            ' Restores the shared handler after the Resume Next used for closing the dialog.
            On Error GoTo ErrorHandler

            ' Predefined matching: each SharePoint field still unmapped in the working copy is
            ' paired with a standard Outlook property only when both its name and its FieldType
            ' fit the current item type; for a mail item, a Title of type Text gives Subject,
            ' while a Title of any other type gives no match.
            For Each ObjSharePointField In objSharePointFieldsTemp.dicList.Values
                If IsPreDefinedSharPointListFields(ObjSharePointField.Name) Then
                    ' Cleared on every field so that a match from the previous field is never
                    ' carried over.
                    OutlookFieldName = ""
                    Select Case OutlookItemType
                        Case OlItemType.olMailItem, OlItemType.olPostItem
                            Select Case ObjSharePointField.Name
                                ' The outer Case list only filters the names that the inner Select
                                ' Case handles; a name must appear in both to be mapped.
                                Case "Title", "Comment", "Body", "Description", "Comments"
                                    Select Case ObjSharePointField.Name
                                        Case "Title"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "Subject"
                                            End If
                                        ' For mail and post items the Note body fields map to
                                        ' HTMLBody, while journal, task, appointment and contact
                                        ' items map them to Body.
                                        Case "Comment", "Body", "Description", "Comments"
                                            If ObjSharePointField.FieldType = FieldType.Note Then
                                                OutlookFieldName = "HTMLBody"
                                            End If
                                    End Select

                            End Select
                        ' Unlike mail items, journal items do not accept the name Comments here.
                        Case OlItemType.olJournalItem
                            Select Case ObjSharePointField.Name
                                Case "Title", "Comment", "Body", "Description"
                                    Select Case ObjSharePointField.Name
                                        Case "Title"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "Subject"
                                            End If
                                        Case "Comment", "Body", "Description"
                                            If ObjSharePointField.FieldType = FieldType.Note Then
                                                OutlookFieldName = "Body"
                                            End If
                                    End Select
                            End Select
                        ' Task items also map Status and Priority only when they are Choice
                        ' fields, the dates only when DateTime, and PercentComplete only when
                        ' Number.
                        Case OlItemType.olTaskItem
                            Select Case ObjSharePointField.Name
                                Case "Title", "Comment", "Body", "Description", "Status", "Priority", "StartDate", "DueDate", "PercentComplete"
                                    Select Case ObjSharePointField.Name
                                        Case "Title"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "Subject"
                                            End If
                                        Case "Comment", "Body", "Description"
                                            If ObjSharePointField.FieldType = FieldType.Note Then
                                                OutlookFieldName = "Body"
                                            End If
                                        Case "Status"
                                            If ObjSharePointField.FieldType = FieldType.Choice Then
                                                OutlookFieldName = "Status"
                                            End If
                                        Case "Priority"
                                            If ObjSharePointField.FieldType = FieldType.Choice Then
                                                'Setting Field type to Choice cause we create Outlook choice field for Importance field in case of Troubleticket Library
                                                OutlookFieldName = "Importance"
                                            End If
                                        Case "StartDate"
                                            If ObjSharePointField.FieldType = FieldType.DateTime Then
                                                OutlookFieldName = "StartDate"
                                            End If
                                        Case "DueDate"
                                            If ObjSharePointField.FieldType = FieldType.DateTime Then
                                                OutlookFieldName = "DueDate"
                                            End If
                                        Case "PercentComplete"
                                            If ObjSharePointField.FieldType = FieldType.Number Then
                                                OutlookFieldName = "PercentComplete"
                                            End If
                                    End Select
                            End Select
                        ' For appointments EventDate maps to Start and EndDate to End, both only
                        ' when the SharePoint field is DateTime.
                        Case OlItemType.olAppointmentItem
                            Select Case ObjSharePointField.Name
                                Case "Title", "Comment", "Body", "Description", "Comments", "Location", "Priority", "EndDate", "EventDate"
                                    Select Case ObjSharePointField.Name
                                        Case "Title"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "Subject"
                                            End If
                                        Case "Comment", "Body", "Description", "Comments"
                                            If ObjSharePointField.FieldType = FieldType.Note Then
                                                OutlookFieldName = "Body"
                                            End If
                                        Case "Location"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "Location"
                                            End If
                                        Case "Priority"
                                            If ObjSharePointField.FieldType = FieldType.Choice Then
                                                'Setting Field type to Choice cause we create Outlook choice field for Importance field in case of Troubleticket Library
                                                OutlookFieldName = "Importance"
                                            End If
                                        Case "EndDate"
                                            If ObjSharePointField.FieldType = FieldType.DateTime Then
                                                OutlookFieldName = "End"
                                            End If
                                        Case "EventDate"
                                            If ObjSharePointField.FieldType = FieldType.DateTime Then
                                                OutlookFieldName = "Start"
                                            End If
                                    End Select
                            End Select
                        ' For contacts the Text field Title maps to LastName, not Subject, and the
                        ' phone and work-address fields map to the Business and Home properties.
                        Case OlItemType.olContactItem
                            Select Case ObjSharePointField.Name
                                Case "Title", "Comment", "Body", "Description", "Comments", "FirstName", "FullName", "Email", "Company", "JobTitle", "WorkPhone", "HomePhone", "CellPhone", "WorkFax", "WorkAddress", "WorkCity", "WorkState", "WorkZip", "WorkCountry", "WebPage"
                                    Select Case ObjSharePointField.Name
                                        Case "Title"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "LastName"
                                            End If
                                        Case "Comment", "Body", "Description", "Comments"
                                            If ObjSharePointField.FieldType = FieldType.Note Then
                                                OutlookFieldName = "Body"
                                            End If
                                        Case "FirstName"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "FirstName"
                                            End If
                                        Case "FullName"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "FullName"
                                            End If
                                        Case "Email"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "Email1Address"
                                            End If
                                        Case "Company"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "Company"
                                            End If
                                        Case "JobTitle"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "JobTitle"
                                            End If
                                        Case "WorkPhone"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "BusinessTelephoneNumber"
                                            End If
                                        Case "HomePhone"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "HomeTelephoneNumber"
                                            End If
                                        Case "CellPhone"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "MobileTelephoneNumber"
                                            End If
                                        Case "WorkFax"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "BusinessFaxNumber"
                                            End If
                                        Case "WorkAddress"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "BusinessAddress"
                                            End If
                                        Case "WorkCity"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "BusinessAddressCity"
                                            End If
                                        Case "WorkState"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "BusinessAddressState"
                                            End If
                                        Case "WorkZip"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "BusinessAddressPostalCode"
                                            End If
                                        Case "WorkCountry"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "BusinessAddressCountry"
                                            End If
                                        Case "WebPage"
                                            If ObjSharePointField.FieldType = FieldType.Text Then
                                                OutlookFieldName = "WebPage"
                                            End If
                                    End Select
                            End Select
                    End Select

                    ' A match is used only if that Outlook field is still in the selected unmapped
                    ' set; the first grid row with that name gets the SharePoint field's Caption,
                    ' and the field is removed so it is not created in the second pass.
                    If OutlookFieldName <> "" Then
                        If objUserSelectedFields.dicList.ContainsKey(OutlookFieldName) Then
                            For Ri = 0 To FPS.ActiveSheet.RowCount - 1
                                If FPS.ActiveSheet.GetText(Ri, 0) = OutlookFieldName Then
                                    FPS.ActiveSheet.SetText(Ri, 2, ObjSharePointField.Caption)
                                    objUserSelectedFields.dicList.Remove(OutlookFieldName)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            Next
            ' Second pass over the fields that predefined matching left unmapped: each gets an
            ' equivalent SharePoint type and a candidate name, and a new field is queued unless a
            ' field with that name and type already exists.
            mSharePointFieldFoundForOlkField = True
            If objUserSelectedFields.dicList.Count > 0 Then
                For Each objMappingFile In objUserSelectedFields.dicList.Values
                    mSharePointFieldFoundForOlkField = True
                    OutlookFieldName = objMappingFile.FieldName
                    ' Despite its name this holds the Outlook field's DataType, which is turned
                    ' into a SharePoint FieldType on the next line.
                    OutlookFieldsFieldNameInSharePoint = objMappingFile.DataType
                    SharePointDataType = GetEquivalentSharePointDataType(OutlookFieldsFieldNameInSharePoint)
                    ' A blank candidate skips the field completely: nothing is created for it and
                    ' its grid row stays blank.
                    TargetOutlookFieldName = GetCandidateSharePointFieldNameFromOutlookFieldName(OutlookFieldName)

                    If TargetOutlookFieldName <> "" Then
                        ' Keys come from the dictionary of selected fields, so each Outlook field
                        ' name is added once.
                        dictOutlookFieldNameToSharepointName.Add(OutlookFieldName, TargetOutlookFieldName)
                        ' Checked against the full objListFields, not the working copy, so a name
                        ' already used by a mapped field also counts as existing.
                        If objListFields.dicList.ContainsKey(TargetOutlookFieldName) Then
                            'now check wether it is of equivalent datatype
                            ObjSharePointField = objListFields.dicList.Item(TargetOutlookFieldName)
                            ' Only an exact FieldType match stops creation; an existing field of
                            ' the same name but a different type still leaves the flag True, so a
                            ' new field is queued.
                            If ObjSharePointField.FieldType <> SharePointDataType Then
                                'this is wrong. diff type of the field is serving the same puropose
                                mSharePointFieldFoundForOlkField = True
                            Else
                                mSharePointFieldFoundForOlkField = False
                            End If
                        End If
                        If mSharePointFieldFoundForOlkField Then

                            objNewFields.Add(NewFieldSP(TargetOutlookFieldName, SharePointDataType, False, MultiRichText))
                        End If
                    End If
                Next
            End If

            ' The connection is opened only when there is something to create; with nothing queued
            ' the run counts as a success, so candidate names of existing fields still reach the
            ' grid.
            If objNewFields.Count > 0 Then
                Dim ConnectToSharePoint As cSharePointConnection = Nothing
                ConnectToSharePoint = ConnectToSharePointListCommonCode(tCaseListSiteURL, tCaseListName, tCaseListGUID, True)
                ' If the connection comes back as Nothing, SucCreateNewFields stays False and the
                ' grid is left as it was after predefined matching.
                If Not ConnectToSharePoint Is Nothing Then
                    SucCreateNewFields = ConnectToSharePoint.AddNewFields(objNewFields)
                End If
            Else
                SucCreateNewFields = True
            End If
            If SucCreateNewFields Then
                ' LoadSPList runs with the same site, list and GUID before names are written, so
                ' the grid is filled only after the new fields were added.
                LoadSPList(tCaseListSiteURL, tCaseListName, tCaseListGUID, True)
                ' Writes the candidate name, not a caption, into the first grid row of each
                ' remaining field; fields with no candidate have no dictionary entry and stay
                ' blank.
                For Each objMappingFile In objUserSelectedFields.dicList.Values
                    For Ri = 0 To FPS.ActiveSheet.RowCount - 1
                        If FPS.ActiveSheet.GetText(Ri, 0) = objMappingFile.FieldName Then
                            If dictOutlookFieldNameToSharepointName.ContainsKey(objMappingFile.FieldName) Then
                                FPS.ActiveSheet.SetText(Ri, 2, dictOutlookFieldNameToSharepointName(objMappingFile.FieldName))
                            End If
                            Exit For
                        End If
                    Next
                Next
            End If
        End If
        ' Keeps normal completion from falling through into ErrorHandler.
        Exit Sub
ErrorHandler:
        ' Reports the error with the method name; there is no Resume, so any partial grid changes
        ' made before the error remain.
        subGlobalErrorHandler(Err, Erl, "fMappings.AutoCreateFields", "")
    End Sub


End Class
