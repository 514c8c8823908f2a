''' <summary>
''' Shows the SharePoint mappings configured for an Outlook folder, or for a folder's type when no
''' path is given, and reports the user's pick through SelectedKey. The caller sets FolderPath and
''' FolderName, or oufFolder, then calls Load_ConfiguredLists before showing the form. OK or a
''' double-click stores the chosen row's Tag and hides the form, while Cancel empties SelectedKey.
''' </summary>
Public Class fChooseMapping
	' Form to choose an existing mapping

	Public FolderPath As String = ""
	Public FolderName As String = ""
	Public oufFolder As Object = Nothing

	Private objConfiguredLists As cConfiguredLists

	''' <summary>
	''' FolderPath takes precedence over oufFolder; with neither set the list stays empty. An empty
	''' registry setting yields an empty mapping list.
	''' </summary>
	Public Sub Load_ConfiguredLists()
10:		On Error GoTo ErrHandler

20:		lblFrom.Text = LANG_FROM_OUTLOOK_FOLDER
30:		lblChoose.Text = LANG_CHOOSE_AN_EXISTING_MAPPING
40:		cmdOK.Text = LANG_COPY_AND_CONFIRM
50:		cmdCancel.Text = LANG_CANCEL
60:		colList.Text = LANG_LIST_NAME
70:		colSite.Text = LANG_SHAREPOINT_SITE
80:		Me.Text = LANG_EXISTING_MAPPING

		Dim sText As String
90:		If FolderPath <> "" Then
100:		sText = ReadSettingFromRegistry(EncodeFolderPath(FolderPath), "ConfiguredLists", "")
110:		objConfiguredLists = New cConfiguredLists
120:		If sText <> "" Then
130:			objConfiguredLists.FromString(sText)
140:		End If
150:		objConfiguredLists.ToListView(lvLists)
160:		lblCurrentFolder.Text = FolderName
170:	Else
180:		If Not (oufFolder Is Nothing) Then
190:			objConfiguredLists = GetCommonSharePointListsFolderType(oufFolder)
200:			objConfiguredLists.ToListView(lvLists)
210:			lblFrom.Text = LANG_OUTLOOK_ITEM_TYPE
220:			lblCurrentFolder.Text = GetDefaultFolderTypeNameRDO(oufFolder)
230:		End If
240:	End If

260:	Exit Sub
ErrHandler:
270:	subGlobalErrorHandler(Err, Erl, "Load_ConfiguredLists", "")
	End Sub
	Private Sub ChooseMapping()
10:		On Error GoTo ErrHandler

20:		If Not lvLists.SelectedItems Is Nothing Then
30:			If lvLists.SelectedItems.Count > 0 Then
				' Only the first selected row counts, even with several selected.
				SelectedKey = lvLists.SelectedItems(0).Tag
40:				Me.Hide()
50:			Else
60:				lblWarning.Text = LANG_WARNING_CHOOSE_A_MAPPING_TO_COPY
70:			End If
80:		Else
90:			lblWarning.Text = LANG_WARNING_CHOOSE_A_MAPPING_TO_COPY
100:	End If

110:	Exit Sub
ErrHandler:
120:	subGlobalErrorHandler(Err, Erl, "ChooseMapping", "")
	End Sub

	Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
		ChooseMapping()
	End Sub
	Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
		' Cleared so a cancelled dialog keeps no earlier selection.
		SelectedKey = ""
		Me.Hide()
	End Sub

	Private Sub lvLists_DoubleClick(sender As Object, e As EventArgs) Handles lvLists.DoubleClick
		ChooseMapping()
	End Sub

End Class
