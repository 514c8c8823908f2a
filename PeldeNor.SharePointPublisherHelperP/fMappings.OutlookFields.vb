' Builds the list of Outlook fields that the mapping grid offers for SharePoint mapping, based on
' the selected folder's default item type or a chosen message class. The three option handlers
' each record a form-type code in ConfigureListSetting and then fill the grid through LoadFields,
' which collects built-in fields from cOutlookFields, adds user properties read from a temporary
' item of the custom class, and appends the synthetic Body, HTMLBody and ToEmailAddress entries.
' The field names go into objOutlookFields.dicList, which is copied into the FPS grid before rows
' are coloured and locked. The shared flag blnJustLoaded lets every LoadFields call return at once
' until one completes a run.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook.OlItemType
Imports Microsoft.Office.Interop.Outlook.OlUserPropertyType
Imports PeldeNor.SharePointPublisherHelperP.mOutlookSupportedFields

Partial Public Class fMappings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces objOutlookFields with a fresh cOutlookFields on each run, so earlier entries are
    ''' dropped. An empty class uses the folder's DefaultItemType, a class equal to a base IPM name
    ''' uses that type's field set, and any other text is matched by substring to a field set and
    ''' also creates a throwaway item to read its user properties. If objFolder is Nothing the grid
    ''' is left untouched but blnJustLoaded is still cleared.
    ''' </summary>
    Public Sub LoadFields(Optional ByVal strCustomMessageClass As String = "")
10:     If blnJustLoaded = True Then Exit Sub
20:     On Error GoTo L0
30:     Dim objMailItem As Object = Nothing
40:     Dim intItemCount As Integer
50:     Dim objUserProperties As Object, objItemProperty As Object
60:     Dim objOutlookProperty As cOutlookField
70:     Dim blnSkip As Boolean
80:     Dim blnBodyTextAdded As Boolean = False
90:     Dim blnEmailAddresCheck As Boolean = False
100:    intItemCount = 0
110:    On Error GoTo L0
120:    If Not objFolder Is Nothing Then
130:        OutlookItemType = objFolder.DefaultItemType
140:        If OutlookItemType = Outlook.OlItemType.olMailItem Or OutlookItemType = Outlook.OlItemType.olPostItem Then
150:            blnBodyTextAdded = True
160:        End If
170:        objOutlookFields = New cOutlookFields()
180:        If strCustomMessageClass = "" Then
190:            Select Case OutlookItemType
                    ' Only the mail field sets turn on blnEmailAddresCheck, which later adds the
                    ' ToEmailAddress entry.
                    Case Outlook.OlItemType.olMailItem
200:                    objOutlookFields.GetMailFields()
210:                    blnEmailAddresCheck = True
220:                Case Outlook.OlItemType.olPostItem
230:                    objOutlookFields.GetPostFields()
250:                Case Outlook.OlItemType.olAppointmentItem
260:                    objOutlookFields.GetAppontmentFields()
270:                Case Outlook.OlItemType.olContactItem
280:                    objOutlookFields.GetContactFields()
290:                Case Outlook.OlItemType.olTaskItem
300:                    objOutlookFields.GetTaskFields()
310:                Case Outlook.OlItemType.olJournalItem
320:                    objOutlookFields.GetJournalFields()
330:            End Select
340:        ElseIf strCustomMessageClass = "IPM.Post" Then
350:            objOutlookFields.GetPostFields()
360:        ElseIf strCustomMessageClass = "IPM.Note" Then
370:            objOutlookFields.GetMailFields()
                blnEmailAddresCheck = True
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
                    ' InStr finds the base class anywhere in the text, and the first match in this
                    ' order wins. For example, "IPM.Note.Invoice" contains "IPM.Note", so it gets
                    ' the mail fields. A class matching none of these still gets a temporary item,
                    ' but dicList then starts empty.
                    blnEmailAddresCheck = True
490:            ElseIf InStr(strCustomMessageClass, "IPM.Post") > 0 Then
500:                objOutlookFields.GetPostFields()
510:            ElseIf InStr(strCustomMessageClass, "IPM.Appointment") > 0 Then
520:                objOutlookFields.GetAppontmentFields()
530:            ElseIf InStr(strCustomMessageClass, "IPM.Task") > 0 Then
540:                objOutlookFields.GetTaskFields()
550:            ElseIf InStr(strCustomMessageClass, "IPM.Activity") > 0 Then
560:                objOutlookFields.GetJournalFields()
570:            ElseIf InStr(strCustomMessageClass, "IPM.Contact") > 0 Then
580:                objOutlookFields.GetContactFields()
590:            End If

600:            On Error Resume Next
610:            objMailItem = objFolder.Items.Add(strCustomMessageClass)
620:            Err.Clear()
630:        End If
640:        'Load all fields
650:        On Error GoTo L0
660:        If Not objMailItem Is Nothing Then
670:            objUserProperties = objMailItem.UserProperties
680:            If Not objUserProperties Is Nothing Then
690:                If objUserProperties.Count > 0 Then
700:                    For intItemCount = 1 To objUserProperties.Count
710:                        blnSkip = False
720:                        objItemProperty = objUserProperties.Item(intItemCount)
730:                        If Not objItemProperty Is Nothing Then
740:                            objOutlookProperty = New cOutlookField
750:                            With objOutlookProperty
760:                                .FieldName = objItemProperty.Name
770:                                If objItemProperty.Type = olOutlookInternal Then
780:                                    If IsDateFieldOutlookInternal(objItemProperty.Name) Then
790:                                        .FieldType = 5
800:                                    ElseIf objItemProperty.Name = "Recipients" Then
810:                                        .FieldType = 1 'change recipient to fake attachments
820:                                    Else
830:                                        blnSkip = True
840:                                        .FieldType = objItemProperty.Type
850:                                    End If
860:                                Else
870:                                    If IsChoiceDataType(objItemProperty.Name) = True Then
880:                                        .FieldType = 2000000
890:                                    Else
900:                                        .FieldType = objItemProperty.Type
910:                                    End If
920:                                End If
930:                                .UserDefined = objItemProperty.IsUserProperty
940:                                .SharePointField = ""
950:                            End With
960:                            If blnSkip = False Then
970:                                If objOutlookFields.dicList.ContainsKey(objOutlookProperty.FieldName) = False Then
980:                                    objOutlookFields.dicList.Add(objOutlookProperty.FieldName, objOutlookProperty)
990:                                End If
1000:                           End If
1010:                       End If
1020:                   Next
1030:               End If
1040:               objUserProperties = Nothing
1050:           End If
                ' The temporary item only served to expose the form's UserProperties, so it is
                ' deleted straight away, and any failure to delete it is ignored so that loading
                ' can continue.
                On Error Resume Next
1060:           objMailItem.Delete()
1070:           objMailItem = Nothing
                ' Clears any error left by the deletion so that it cannot reach the handler once
                ' On Error GoTo L0 is restored.
                Err.Clear()
1080:       End If
            ' Body is always added, but HTMLBody is added only when the folder's default type is
            ' mail or post. That test uses the folder type, not the custom class.
            On Error GoTo L0
1090:       AddBodyFields(objOutlookFields, blnBodyTextAdded)
1100:       If blnEmailAddresCheck = True Then
1110:           AddToEmailAddressField(objOutlookFields)
1120:       End If
1130:       If objOutlookFields.dicList.Count > 0 Then
1140:           FPS.ActiveSheet.SetArray(0, 0, objOutlookFields.ToArray)
1150:           FPS.ActiveSheet.RowCount = objOutlookFields.dicList.Count
1160:       End If
1170:       LoadBackColorForGrid()

1180:       FPS.ActiveSheet.SetMultipleRowHeights(0, FPS.ActiveSheet.RowCount, 16)
1190:       If FPS.ActiveSheet.RowCount > 0 Then
1200:           LockCells(0, 1, 0, FPS.ActiveSheet.RowCount - 1, True)
1210:       End If
1220:   End If

1230:   blnJustLoaded = False
1240:   Exit Sub
' After an error the handler runs and the sub ends without resetting blnJustLoaded or finishing
' the grid setup.
L0:     ' 
1250:   subGlobalErrorHandler(Err, Erl, "fMappings.Form_Load", "")
    End Sub

    ''' <summary>
    ''' Reads the text in column 3 of each row with CBool. True colours columns 0 and 1 light green,
    ''' False colours them beige, and an empty cell leaves the row unchanged.
    ''' </summary>
    Private Sub LoadBackColorForGrid()
10:     Dim strValue As String
20:     Dim lngRowCount As Long
30:     On Error GoTo L0
40:     For lngRowCount = 0 To FPS.ActiveSheet.RowCount - 1
50:         strValue = FPS.ActiveSheet.GetText(lngRowCount, 3)
60:         If strValue <> "" Then
70:             If CBool(strValue) = True Then  'Select green color for those which checked
80:                 FPS.ActiveSheet.Cells(lngRowCount, 0).BackColor = Color.LightGreen
90:                 FPS.ActiveSheet.Cells(lngRowCount, 1).BackColor = Color.LightGreen
100:            Else 'Select Beige color
110:                FPS.ActiveSheet.Cells(lngRowCount, 0).BackColor = Color.Beige
120:                FPS.ActiveSheet.Cells(lngRowCount, 1).BackColor = Color.Beige
130:            End If
140:        End If
150:    Next
160:    Exit Sub
' Text that CBool cannot convert raises an error that lands here, so the rows after it keep their
' old colours.
L0:     ' 
170:    subGlobalErrorHandler(Err, Erl, "fMappings.LoadBackColorForGrid", "")
    End Sub

    ''' <summary>
    ''' Names listed here are given FieldType 2000000 in LoadFields when they are not internal
    ''' properties. The match ignores case because the name is lowercased first.
    ''' </summary>
    Public Function IsChoiceDataType(ByVal strOutlookProperty As String) As Boolean
10:     Select Case LCase(strOutlookProperty)
            ' Every entry must stay lowercase, since the value being tested has already been put
            ' through LCase.
            Case "importance", "flagstatus", "flagicon", "sensitivity", "bodyformat", "busystatus", _
            "downloadstate", "status", "meetingstatus", "netmeetingtype", "gender", _
            "selectedmailingaddress", "delegationstate", "ownership", "responsestatus", "recurrencestate"
                ' Any other name leaves the function at its default result, False.
                IsChoiceDataType = True
20:     End Select
    End Function

    ''' <summary>
    ''' Adds the Body entry and, when blnHTMLBody is True, an HTMLBody entry. Both use FieldType
    ''' 1000000, are not user-defined and have no SharePoint field yet.
    ''' </summary>
    Private Sub AddBodyFields(ByRef objOutlookFields As cOutlookFields, Optional ByVal blnHTMLBody As Boolean = False)
        'Now Add body text field
10:     On Error GoTo L0
20:     Dim objOutlookProperty As cOutlookField
30:     objOutlookProperty = New cOutlookField
40:     With objOutlookProperty
50:         .FieldName = "Body"
60:         .FieldType = 1000000
70:         .UserDefined = False
80:         .SharePointField = ""
90:     End With
        ' An existing entry with the same name, from the built-in set or a user property, is kept
        ' and this one is discarded, because dicList keys must be unique.
        If objOutlookFields.dicList.ContainsKey(objOutlookProperty.FieldName) = False Then
100:        objOutlookFields.dicList.Add(objOutlookProperty.FieldName, objOutlookProperty)
110:    End If

120:    If blnHTMLBody = True Then
130:        objOutlookProperty = New cOutlookField
140:        With objOutlookProperty
150:            .FieldName = "HTMLBody"
160:            .FieldType = 1000000
170:            .UserDefined = False
180:            .SharePointField = ""
190:        End With
            ' Uses the same duplicate check as Body, so an existing HTMLBody entry wins.
            If objOutlookFields.dicList.ContainsKey(objOutlookProperty.FieldName) = False Then
200:            objOutlookFields.dicList.Add(objOutlookProperty.FieldName, objOutlookProperty)
210:        End If
220:    End If
230:    objOutlookProperty = Nothing
240:    Exit Sub
' Errors are passed to the shared handler, and entries added before the failure remain in dicList.
L0:     ' 
250:    subGlobalErrorHandler(Err, Erl, "fMappings.AddBodyFields", "")
    End Sub

    ''' <summary>
    ''' Returns False, meaning keep the field, for user properties and for built-in properties whose
    ''' lowercased name is a key in dicSupportFields. All other properties return True.
    ''' </summary>
    Private Function IsUnwantedFields(ByVal objItemProperty As Outlook.ItemProperty) As Boolean
10:     On Error GoTo L0
20:     IsUnwantedFields = True
30:     If objItemProperty.IsUserProperty = False Then
40:         If dicSupportFields.ContainsKey(LCase(objItemProperty.Name)) Then
50:             IsUnwantedFields = False
60:         End If
70:     Else
80:         IsUnwantedFields = False
90:     End If
100:    Exit Function
' Because the result is set to True before any property access, an error reported here leaves the
' field classed as unwanted.
L0:     ' 
110:    subGlobalErrorHandler(Err, Erl, "fMappings.IsUnwantedFields", "")
    End Function

    ''' <summary>
    ''' Adds a text entry, FieldType 1, named ToEmailAddress to mail field lists, so the recipient
    ''' address can be mapped as plain text.
    ''' </summary>
    Private Sub AddToEmailAddressField(ByRef objOutlookFields As cOutlookFields)
        'Email Address is added since SharePoint email field is not syncable
10:     On Error GoTo L0
20:     Dim objOutlookProperty As cOutlookField
30:     objOutlookProperty = New cOutlookField
40:     With objOutlookProperty
50:         .FieldName = "ToEmailAddress"
60:         .FieldType = 1
70:         .UserDefined = False
80:         .SharePointField = ""
90:     End With
        ' Skipped when a field of that name has already been collected.
        If objOutlookFields.dicList.ContainsKey(objOutlookProperty.FieldName) = False Then
100:        objOutlookFields.dicList.Add(objOutlookProperty.FieldName, objOutlookProperty)
110:    End If
230:    objOutlookProperty = Nothing
240:    Exit Sub
L0:     ' 
250:    subGlobalErrorHandler(Err, Erl, "fMappings.AddToEmailAddressField", "")
    End Sub

    ''' <summary>
    ''' Maps the folder's default item type to its base message class. Any other type, or no folder,
    ''' gives an empty string.
    ''' </summary>
    Public Function GetMessageClass() As String
10:     Dim strClass As String = ""
20:     On Error GoTo L0
30:     If Not objFolder Is Nothing Then
40:         Select Case objFolder.DefaultItemType
                ' These strings match the exact-name branches in LoadFields. Passing one of them
                ' there selects a built-in field set without creating a temporary item.
                Case Outlook.OlItemType.olMailItem
50:                 strClass = "IPM.Note"
60:             Case Outlook.OlItemType.olPostItem
70:                 strClass = "IPM.Post"
80:             Case Outlook.OlItemType.olAppointmentItem
90:                 strClass = "IPM.Appointment"
100:            Case Outlook.OlItemType.olTaskItem
110:                strClass = "IPM.Task"
120:            Case Outlook.OlItemType.olContactItem
130:                strClass = "IPM.Contact"
140:            Case Outlook.OlItemType.olJournalItem
150:                strClass = "IPM.Activity"
160:        End Select
180:    End If
190:    Return strClass
' When an error is handled here, the function reaches its end without Return, so the caller gets
' Nothing rather than "".
L0:     ' 
210:    subGlobalErrorHandler(Err, Erl, "fMappings.GetMessageClass", "")
    End Function

    ''' <summary>
    ''' Form type "0" hides both option panels and loads the fields for the folder's default item
    ''' type, with no custom class.
    ''' </summary>
    Private Sub optRetrieveFirstItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRetrieveFirstItem.CheckedChanged
10:     On Error GoTo L0
20:     ConfigureListSetting.strFormType = "0"
30:     Me.panelCustom.Visible = False
40:     Me.PanelDefault.Visible = False
50:     LoadFields("")
60:     LoadFields()
70:     ApplyMappings(False)
80:     GridResize()
90:     Exit Sub
L0:     ' 
100:    subGlobalErrorHandler(Err, Erl, "fMappings.optDefaultForm_CheckedChanged", "")
    End Sub

    ''' <summary>
    ''' Form type "1" shows the default panel with the folder's base class. For mail and post
    ''' folders it restores the saved mail/post choice in cboPostMail before LoadDefault reads that
    ''' choice.
    ''' </summary>
    Private Sub optDefaultForm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDefaultForm.CheckedChanged
10:     On Error GoTo L0
20:     ConfigureListSetting.strFormType = "1"
30:     Me.panelCustom.Visible = False
40:     Me.PanelDefault.Visible = True
50:     Dim strCls As String = GetMessageClass()
60:     lblDefaultClass.Text = strCls
70:     If strCls = "IPM.Note" Or strCls = "IPM.Post" Then
80:         If cboPostMail.Items.Count > 0 Then
90:             cboPostMail.SelectedIndex = ConfigureListSetting.strMailPostType
100:        End If
110:    End If
120:    LoadDefault()
130:    ApplyMappings(False)
140:    GridResize()
150:    Exit Sub
L0:     ' 
160:    subGlobalErrorHandler(Err, Erl, "fMappings.optDefaultForm_CheckedChanged", "")
    End Sub

    ''' <summary>
    ''' Form type "2" shows the custom panel and previews the full class name as cboClass.Text
    ''' followed by the saved suffix. Fields are reloaded only when txtMessageClass has text and
    ''' blnJustLoaded is False.
    ''' </summary>
    Private Sub optCustomForm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCustomForm.CheckedChanged
10:     On Error GoTo L0
20:     ConfigureListSetting.strFormType = "2"
30:     Me.panelCustom.Visible = True
40:     Me.PanelDefault.Visible = False
50:     If Trim(ConfigureListSetting.strMessageClass) <> "" Then
60:         Me.lblCustomFormEg.Text = Me.cboClass.Text & "." & ConfigureListSetting.strMessageClass
70:     Else
80:         Me.lblCustomFormEg.Text = Me.cboClass.Text
90:     End If
100:    If Me.txtMessageClass.Text <> "" Then
            'Custom Form click Retrieve to Load
110:        If Not blnJustLoaded Then Retrieve_Custom_Form_fields()
120:    End If
130:    Exit Sub
L0:     ' 
140:    subGlobalErrorHandler(Err, Erl, "fMappings.optCustomForm_CheckedChanged", "")
    End Sub

    ''' <summary>
    ''' Lets the user load the custom form's fields on demand.
    ''' </summary>
    Private Sub cmdRetrieve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRetrieve.Click
        Me.Retrieve_Custom_Form_fields()
    End Sub

    ''' <summary>
    ''' Saves txtMessageClass.Text as the class suffix and loads the fields for the combined class.
    ''' Nothing happens when the box is empty.
    ''' </summary>
    Public Sub Retrieve_Custom_Form_fields()
10:     On Error GoTo L0
30:     If Me.txtMessageClass.Text <> "" Then
40:         ConfigureListSetting.strMessageClass = Me.txtMessageClass.Text
            ' For example, cboClass "IPM.Note" with suffix "Invoice" gives "IPM.Note.Invoice". A
            ' suffix of only spaces passes the check above, but after Trim it leaves just
            ' "IPM.Note", which takes the exact-match branch in LoadFields and creates no
            ' temporary item.
            Dim strMessageClass As String
50:         If Trim(ConfigureListSetting.strMessageClass) <> "" Then
60:             strMessageClass = Me.cboClass.Text & "." & Trim(ConfigureListSetting.strMessageClass)
70:         Else
80:             strMessageClass = Me.cboClass.Text
90:         End If
100:        LoadFields(strMessageClass)
110:        LoadFields(strMessageClass)
120:        ApplyMappings(False)
130:        GridResize()
140:    End If
150:    Exit Sub
L0:     ' 
160:    subGlobalErrorHandler(Err, Erl, "fMappings.Retrieve_Custom_Form_fields", "")
    End Sub

    ''' <summary>
    ''' For mail and post folders, cboPostMail index 1 forces the post field set through "IPM.Post".
    ''' Any other index, or any other folder type, passes "" so that LoadFields uses the folder's
    ''' own default type.
    ''' </summary>
    Public Sub LoadDefault()
10:     On Error GoTo L0

20:     Dim strMessageClass As String = ""
30:     Dim strlbl As String = GetMessageClass()
40:     If strlbl = "IPM.Note" Or strlbl = "IPM.Post" Then
50:         If Me.cboPostMail.SelectedIndex = 1 Then
60:             strMessageClass = "IPM.Post"
70:         Else
80:             strMessageClass = ""
90:         End If
100:    End If

110:    LoadFields(strMessageClass)
120:    LoadFields(strMessageClass)
130:    ApplyMappings(False)

140:    Exit Sub
L0:     ' 
150:    subGlobalErrorHandler(Err, Erl, "fMappings.cmdLoadDefault_Click", "")
    End Sub

    ''' <summary>
    ''' Reloads the default form fields using the current cboPostMail choice.
    ''' </summary>
    Private Sub cmdLoadDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoadDefault.Click
        Me.LoadDefault()
    End Sub
End Class
