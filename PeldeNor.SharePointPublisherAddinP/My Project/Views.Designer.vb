'Strongly typed access to Views.resx, written by hand: the Outlook table views that mViews.LoadView
'puts on a folder. Every item type shows the same columns; the views differ only in their grouping.
Namespace My.Resources

    Friend Module Views

        Private ReadOnly resourceMan As New Global.System.Resources.ResourceManager("PeldeNor.SharePointPublisherAddinP.Views", GetType(Views).Assembly)

        ''' <summary>
        ''' The view with its columns, grouped by the resources named (none: not grouped).
        ''' </summary>
        Private Function TableView(ParamArray strGroupBy() As String) As String
            Dim strXML As String = "<?xml version=""1.0""?>" & vbCrLf & "<view type=""table"">" & vbCrLf & resourceMan.GetString("Columns")
            If strGroupBy.Length > 0 Then
                strXML &= "<groupby>" & String.Concat(Array.ConvertAll(strGroupBy, Function(s) resourceMan.GetString(s))) & "</groupby>" & vbCrLf & "<groupbydefault>2</groupbydefault>" & vbCrLf
            End If
            Return strXML & "</view>"
        End Function

        Friend ReadOnly Property Messages_with_SharePoint_ID As String = TableView()
        Friend ReadOnly Property Messages_grouped_by_SharePoint_List As String = TableView("GroupByList")
        Friend ReadOnly Property Messages_grouped_by_SharePoint_Site As String = TableView("GroupBySite")
        Friend ReadOnly Property Messages_grouped_by_SharePoint_Site_and_List As String = TableView("GroupBySite", "GroupByList")
        Friend ReadOnly Property Appointments_with_SharePoint_ID As String = Messages_with_SharePoint_ID
        Friend ReadOnly Property Appointments_grouped_by_SharePoint_List As String = Messages_grouped_by_SharePoint_List
        Friend ReadOnly Property Appointments_grouped_by_SharePoint_Site As String = Messages_grouped_by_SharePoint_Site
        Friend ReadOnly Property Appointments_grouped_by_SharePoint_Site_and_List As String = Messages_grouped_by_SharePoint_Site_and_List
        Friend ReadOnly Property Tasks_with_SharePoint_ID As String = Messages_with_SharePoint_ID
        Friend ReadOnly Property Tasks_grouped_by_SharePoint_List As String = Messages_grouped_by_SharePoint_List
        Friend ReadOnly Property Tasks_grouped_by_SharePoint_Site As String = Messages_grouped_by_SharePoint_Site
        Friend ReadOnly Property Tasks_grouped_by_SharePoint_Site_and_List As String = Messages_grouped_by_SharePoint_Site_and_List
        Friend ReadOnly Property Journals_with_SharePoint_ID As String = Messages_with_SharePoint_ID
        Friend ReadOnly Property Journals_grouped_by_SharePoint_List As String = Messages_grouped_by_SharePoint_List
        Friend ReadOnly Property Journals_grouped_by_SharePoint_Site As String = Messages_grouped_by_SharePoint_Site
        Friend ReadOnly Property Journals_grouped_by_SharePoint_Site_and_List As String = Messages_grouped_by_SharePoint_Site_and_List
        Friend ReadOnly Property Contacts_with_SharePoint_ID As String = Messages_with_SharePoint_ID
        Friend ReadOnly Property Contacts_grouped_by_SharePoint_List As String = Messages_grouped_by_SharePoint_List
        Friend ReadOnly Property Contacts_grouped_by_SharePoint_Site As String = Messages_grouped_by_SharePoint_Site
        Friend ReadOnly Property Contacts_grouped_by_SharePoint_Site_and_List As String = Messages_grouped_by_SharePoint_Site_and_List

    End Module

End Namespace
