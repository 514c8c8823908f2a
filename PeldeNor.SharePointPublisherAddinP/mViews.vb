' Builds and opens custom Outlook table views that show SharePoint publishing data for the items
' in a folder. LoadView is the entry point: it finds a view by name or creates one, registers the
' three SharePoint user properties on the folder through a throwaway item, and then loads the
' view's XML definition. To get that XML, GetViewID turns the view name into a resource key, and
' GetViewXML and ExtractResourceTextContent read the matching embedded resource. The four
' description constants serve as view names, as lookup keys and as the entries PopulateTPOViews
' puts into the shared objViewList. Every routine reports errors through subGlobalErrorHandler and
' passes Erl, which is why the statements carry numeric line labels.
Imports AMTWebEditNET
Imports FarPoint.Win.Spread
Imports PeldeNor.SharePointPublisherHelperP.modErrorHandling
Imports Microsoft.Office.Interop

Public Module mViews

    ''' <summary>
    ''' These descriptions are used in two ways: as the Outlook view name and as the value GetViewID
    ''' matches. Changing the text therefore changes both the visible view name and which resource
    ''' is found.
    ''' </summary>
    Public Const VIEW_ID_DESC As String = "Items with SharePoint ID"
    Public Const VIEW_LIST_DESC As String = "Items grouped by SharePoint List"
    Public Const VIEW_SITE_DESC As String = "Items grouped by SharePoint Site"
    Public Const VIEW_SITE_LIST_DESC As String = "Items grouped by SharePoint Site and List"

    ''' <summary>
    ''' Names of the text user properties that AddTPOFieldsToOutlookFolder registers as folder
    ''' fields, so that views can show them as columns.
    ''' </summary>
    Public Const PUBLISHED_SITE As String = "SharePointSite"
    Public Const PUBLISHED_LIST As String = "SharePointList"
    Public Const PUBLISHED_ID As String = "SharePointItemID"
    ''' <summary>
    ''' Shared list of available view descriptions. PopulateTPOViews replaces it with a new instance
    ''' on each call.
    ''' </summary>
    Public objViewList As New PeldeNor.SharePointPublisherHelperP.cSingleList

    ''' <summary>
    ''' Maps the folder's default item type and a view description to a resource key, for example a
    ''' task folder with VIEW_LIST_DESC gives "TASKS_LIST". Any unmatched type or description
    ''' returns an empty string.
    ''' </summary>
    Private Function GetViewID(ByVal oufFolder As Outlook.MAPIFolder, ByVal strViewDesc As String) As String
10:     On Error GoTo Error_Handler

20:     Dim strID As String = ""

30:     If oufFolder.DefaultItemType = Outlook.OlItemType.olAppointmentItem Then
40:         Select Case strViewDesc
                ' A calendar folder with VIEW_SITE_DESC gives "APPOINTMENTS_SITE". A description
                ' that matches none of the four cases leaves strID empty.
                Case VIEW_ID_DESC
50:                 strID = "APPOINTMENTS_ID"
60:             Case VIEW_LIST_DESC
70:                 strID = "APPOINTMENTS_LIST"
80:             Case VIEW_SITE_DESC
90:                 strID = "APPOINTMENTS_SITE"
100:            Case VIEW_SITE_LIST_DESC
110:                strID = "APPOINTMENTS_SITE_LIST"
120:        End Select
130:    ElseIf oufFolder.DefaultItemType = Outlook.OlItemType.olTaskItem Then
140:        Select Case strViewDesc
                Case VIEW_ID_DESC
150:                strID = "TASKS_ID"
160:            Case VIEW_LIST_DESC
170:                strID = "TASKS_LIST"
180:            Case VIEW_SITE_DESC
190:                strID = "TASKS_SITE"
200:            Case VIEW_SITE_LIST_DESC
210:                strID = "TASKS_SITE_LIST"
220:        End Select
230:    ElseIf oufFolder.DefaultItemType = Outlook.OlItemType.olMailItem Or oufFolder.DefaultItemType = Outlook.OlItemType.olPostItem Then
240:        Select Case strViewDesc
                ' Mail and post folders share the same MESSAGES keys, so both use the same view
                ' definitions.
                Case VIEW_ID_DESC
250:                strID = "MESSAGES_ID"
260:            Case VIEW_LIST_DESC
270:                strID = "MESSAGES_LIST"
280:            Case VIEW_SITE_DESC
290:                strID = "MESSAGES_SITE"
300:            Case VIEW_SITE_LIST_DESC
310:                strID = "MESSAGES_SITE_LIST"
320:        End Select
330:    ElseIf oufFolder.DefaultItemType = Outlook.OlItemType.olJournalItem Then
340:        Select Case strViewDesc
                Case VIEW_ID_DESC
350:                strID = "JOURNALS_ID"
360:            Case VIEW_LIST_DESC
370:                strID = "JOURNALS_LIST"
380:            Case VIEW_SITE_DESC
390:                strID = "JOURNALS_SITE"
400:            Case VIEW_SITE_LIST_DESC
410:                strID = "JOURNALS_SITE_LIST"
420:        End Select
430:    ElseIf oufFolder.DefaultItemType = Outlook.OlItemType.olContactItem Then
440:        Select Case strViewDesc
                ' Folders of any other item type, such as notes, match no branch and get an empty
                ' key.
                Case VIEW_ID_DESC
450:                strID = "CONTACTS_ID"
460:            Case VIEW_LIST_DESC
470:                strID = "CONTACTS_LIST"
480:            Case VIEW_SITE_DESC
490:                strID = "CONTACTS_SITE"
500:            Case VIEW_SITE_LIST_DESC
510:                strID = "CONTACTS_SITE_LIST"
520:        End Select
        End If

530:    GetViewID = strID

540:    Exit Function
' If an error occurs before the result is assigned, the function returns Nothing rather than an
' empty string.
Error_Handler:
550:    Call subGlobalErrorHandler(Err, Erl, "Views.GetViewID", "")
        Exit Function
    End Function

    ''' <summary>
    ''' Creates a new list before adding the entries, so repeated calls start empty and never add to
    ''' the list from an earlier call.
    ''' </summary>
    Public Sub PopulateTPOViews()
10:     On Error GoTo Error_Handler

20:     objViewList = New PeldeNor.SharePointPublisherHelperP.cSingleList
30:     With objViewList
40:         Call .dicList.Add(VIEW_ID_DESC, VIEW_ID_DESC)
50:         Call .dicList.Add(VIEW_LIST_DESC, VIEW_LIST_DESC)
60:         Call .dicList.Add(VIEW_SITE_DESC, VIEW_SITE_DESC)
70:         Call .dicList.Add(VIEW_SITE_LIST_DESC, VIEW_SITE_LIST_DESC)
80:     End With

90:     Exit Sub

Error_Handler:
100:    Call subGlobalErrorHandler(Err, Erl, "Views.PopulateTPOViews", "")
    End Sub


    ''' <summary>
    ''' Registers the SharePoint fields on the folder by adding them to a temporary item with
    ''' AddToFolderFields set to True, then saving and deleting that item. The item is held as
    ''' Object, so its members are late bound. Folders of an unmatched item type leave oitTest as
    ''' Nothing, and nothing is changed.
    ''' </summary>
    Public Sub AddTPOFieldsToOutlookFolder(ByVal oufFolder As Outlook.MAPIFolder)
10:     On Error GoTo Error_Handler

20:     Dim oitTest As Object = Nothing

        'Adds the custom properties to the standard
        '(Server supplied for online accounts and local name for cached exchange mode)

40:     On Error Resume Next

50:     If oufFolder.DefaultItemType = Outlook.OlItemType.olAppointmentItem Then
60:         oitTest = oufFolder.Items.Add("IPM.APPOINTMENT")
70:     ElseIf oufFolder.DefaultItemType = Outlook.OlItemType.olTaskItem Then
80:         oitTest = oufFolder.Items.Add("IPM.TASK")
90:     ElseIf oufFolder.DefaultItemType = Outlook.OlItemType.olMailItem Or oufFolder.DefaultItemType = Outlook.OlItemType.olPostItem Then
100:        oitTest = oufFolder.Items.Add("IPM.POST")
110:    ElseIf oufFolder.DefaultItemType = Outlook.OlItemType.olJournalItem Then
120:        oitTest = oufFolder.Items.Add("IPM.ACTIVITY")
130:    ElseIf oufFolder.DefaultItemType = Outlook.OlItemType.olContactItem Then
140:        oitTest = oufFolder.Items.Add("IPM.CONTACT")
150:    End If
160:    Err.Clear()

170:    On Error GoTo Error_Handler

180:    If Not oitTest Is Nothing Then
            'Adds the SharePoint fields
190:        On Error Resume Next
200:        oitTest.UserProperties.Add(PUBLISHED_ID, Outlook.OlUserPropertyType.olText, True)
210:        oitTest.UserProperties.Add(PUBLISHED_LIST, Outlook.OlUserPropertyType.olText, True)
220:        oitTest.UserProperties.Add(PUBLISHED_SITE, Outlook.OlUserPropertyType.olText, True)
230:        On Error Resume Next
240:        oitTest.save()
250:        oitTest.Delete()
260:        Err.Clear()
270:    End If
280:    oitTest = Nothing

290:    Exit Sub

' Because the item creation and property steps run under Resume Next, this handler only catches
' errors from the statements outside those blocks.
Error_Handler:
300:    Call subGlobalErrorHandler(Err, Erl, "Views.AddTPOFieldsToOutlookFolder", "")
    End Sub

    ''' <summary>
    ''' ViewName must equal one of the VIEW_*_DESC constants, or GetViewID finds no resource for a
    ''' new view. An existing view is only applied; its XML is not refreshed.
    ''' </summary>
    Public Sub LoadView(ByRef oufFolder As Outlook.MAPIFolder, ByVal ViewName As String)
50:     On Error GoTo Error_Handler

        ' These locals start as Nothing, and the Is Nothing checks below rely on that.
        Dim viwMyView As Outlook.View
        Dim viwsViews As Outlook.Views

60:     viwsViews = oufFolder.Views

        'Gets the view if it exists
70:     On Error Resume Next
80:     viwMyView = viwsViews(ViewName)
90:     Err.Clear()
100:    On Error GoTo Error_Handler

        'If this view doesn't already exist, then add it to the folder
110:    If viwMyView Is Nothing Then
120:        On Error Resume Next
130:        viwMyView = viwsViews.Add(ViewName, Outlook.OlViewType.olTableView, Outlook.OlViewSaveOption.olViewSaveOptionThisFolderEveryone)
140:        Err.Clear()

150:        If viwMyView Is Nothing Then
160:            On Error Resume Next
170:            viwMyView = viwsViews.Add(ViewName, Outlook.OlViewType.olTableView, Outlook.OlViewSaveOption.olViewSaveOptionThisFolderOnlyMe)
180:            Err.Clear()
190:        End If

200:        If Not viwMyView Is Nothing Then
210:            Call AddTPOFieldsToOutlookFolder(oufFolder)

                'Add custom columns to the list
                Dim strXML As String
220:            Dim strViewID As String = GetViewID(oufFolder, ViewName)
230:            strXML = GetViewXML(strViewID)
240:            viwMyView.XML = strXML

                'Applies the new view
                On Error Resume Next
250:            viwMyView.Save()
                ' Save stores the new XML before Apply shows the view. Errors from either call are
                ' suppressed by the Resume Next above and then cleared.
                viwMyView.Apply()
260:            Err.Clear()
270:        Else
280:            Call PopupMessage("You don't have permission to create a new View in this folder!", "PeldeNor SharePoint Publisher (Personal) Addin")
290:        End If
300:    Else
            'Opens the view
310:        On Error Resume Next
320:        viwMyView.Apply()
330:        Err.Clear()
340:    End If

350:    viwMyView = Nothing

360:    Exit Sub

' Errors raised while setting the view XML land here, because that assignment runs under GoTo
' Error_Handler.
Error_Handler:
370:    Call subGlobalErrorHandler(Err, Erl, "Views.LoadView", "")
    End Sub

    ''' <summary>
    ''' Returns Nothing for a blank or whitespace-only ID, because the function result is then never
    ''' assigned.
    ''' </summary>
    Private Function GetViewXML(ByVal ViewID As String) As String
30:     On Error GoTo Error_Handler

        Dim sXMLFile As String

40:     If Trim(ViewID) <> "" Then
50:         sXMLFile = ExtractResourceTextContent(ViewID)
60:         GetViewXML = sXMLFile
70:     End If

80:     Exit Function
Error_Handler:
90:     Call subGlobalErrorHandler(Err, Erl, "Views.GetViewXML", "")
    End Function


    ''' <summary>
    ''' Matches case-insensitively, because the ID is uppercased first. For example, "tasks_site"
    ''' loads the Tasks_grouped_by_SharePoint_Site resource.
    ''' </summary>
    Public Function ExtractResourceTextContent(ByVal strRescID As String) As String

10:     Dim strXML As String = ""
20:     On Error GoTo Error_Handler

        ' strXML is initialised before the error handler is set up, so an unknown ID returns an
        ' empty string. An error, however, returns Nothing, because the function result is never
        ' assigned on that path.
        Dim strID As String

30:     strID = UCase(strRescID)
        ' Each key here must match a string built by GetViewID. A mismatch falls through to Case
        ' Else, which shows the uppercased ID in a message box.
        Select Case strID
            Case "APPOINTMENTS_ID"
40:             strXML = My.Resources.Views.Appointments_with_SharePoint_ID
50:         Case "APPOINTMENTS_LIST"
60:             strXML = My.Resources.Views.Appointments_grouped_by_SharePoint_List
70:         Case "APPOINTMENTS_SITE"
80:             strXML = My.Resources.Views.Appointments_grouped_by_SharePoint_Site
90:         Case "APPOINTMENTS_SITE_LIST"
100:            strXML = My.Resources.Views.Appointments_grouped_by_SharePoint_Site_and_List
110:        Case "TASKS_ID"
120:            strXML = My.Resources.Views.Tasks_with_SharePoint_ID
130:        Case "TASKS_LIST"
140:            strXML = My.Resources.Views.Tasks_grouped_by_SharePoint_List
150:        Case "TASKS_SITE"
160:            strXML = My.Resources.Views.Tasks_grouped_by_SharePoint_Site
170:        Case "TASKS_SITE_LIST"
180:            strXML = My.Resources.Views.Tasks_grouped_by_SharePoint_Site_and_List
190:        Case "MESSAGES_ID"
200:            strXML = My.Resources.Views.Messages_with_SharePoint_ID
210:        Case "MESSAGES_LIST"
220:            strXML = My.Resources.Views.Messages_grouped_by_SharePoint_List
230:        Case "MESSAGES_SITE"
240:            strXML = My.Resources.Views.Messages_grouped_by_SharePoint_Site
250:        Case "MESSAGES_SITE_LIST"
260:            strXML = My.Resources.Views.Messages_grouped_by_SharePoint_Site_and_List
270:        Case "JOURNALS_ID"
280:            strXML = My.Resources.Views.Journals_with_SharePoint_ID
290:        Case "JOURNALS_LIST"
300:            strXML = My.Resources.Views.Journals_grouped_by_SharePoint_List
310:        Case "JOURNALS_SITE"
320:            strXML = My.Resources.Views.Journals_grouped_by_SharePoint_Site
330:        Case "JOURNALS_SITE_LIST"
340:            strXML = My.Resources.Views.Journals_grouped_by_SharePoint_Site_and_List
350:        Case "CONTACTS_ID"
360:            strXML = My.Resources.Views.Contacts_with_SharePoint_ID
370:        Case "CONTACTS_LIST"
380:            strXML = My.Resources.Views.Contacts_grouped_by_SharePoint_List
390:        Case "CONTACTS_SITE"
400:            strXML = My.Resources.Views.Contacts_grouped_by_SharePoint_Site
410:        Case "CONTACTS_SITE_LIST"
420:            strXML = My.Resources.Views.Contacts_grouped_by_SharePoint_Site_and_List
430:        Case Else
440:            MsgBox(UCase(strRescID))
450:    End Select

        ExtractResourceTextContent = strXML
460:    Exit Function

' Labelled Global rather than Views in error reports.
Error_Handler:
470:    Call subGlobalErrorHandler(Err, Erl, "Global.ExtractResourceTextContent", "")
    End Function

    ''' <summary>
    ''' Deletes the named view if the folder has one. A missing view makes the lookup fail, and that
    ''' error is cleared, so the call does nothing.
    ''' </summary>
    Private Sub DeleteView(ByRef oufFolder As Outlook.MAPIFolder, ByVal strViewName As String)
10:     On Error GoTo Error_Handler

        ' The indexer raises an error for an unknown name, and that error is suppressed, so
        ' viwMyView stays Nothing in that case.
        Dim viwMyView As Outlook.View
        Dim viwsViews As Outlook.Views

60:     viwsViews = oufFolder.Views

        'Gets the view if it exists
70:     On Error Resume Next
80:     viwMyView = viwsViews(strViewName)

90:     Err.Clear()
100:    On Error GoTo Error_Handler

        'If this view already exist, then delete the view
110:    If Not viwMyView Is Nothing Then
120:        viwMyView.Delete()
130:    End If
140:    viwMyView = Nothing
150:    viwsViews = Nothing

160:    Exit Sub

Error_Handler:
170:    Call subGlobalErrorHandler(Err, Erl, "Views.DeleteView", "")
    End Sub
End Module
