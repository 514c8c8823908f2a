''' <summary>
''' A dialog where the user types or picks a SharePoint URL, sees the sites and lists under it in
''' tvSites, and returns one list through SelectedListName, SelectedSiteURL and SelectedListGUID
''' with DialogResult OK. The caller seeds SelectedSiteURL and SelectedListName before showing it;
''' Load moves them into the URL box and strListName, clears them, and runs RetreiveSharePointList.
''' Later URL changes go through ShowAllSharePointLists, which only starts tmrRetrieve, and the Tick
''' runs the retrieval. Site nodes keep their URL in Tag and list nodes keep a GUID, and NodeClick
''' tells them apart by a leading "{". Collapsed sites hold one empty placeholder child that
''' BeforeExpand swaps for ExpandSite's results.
''' </summary>
Public Class fChooseSharePointList
    Public SelectedListName As String
    Public SelectedSiteURL As String
    ''' <summary>
    ''' Name of the list to highlight once the tree loads; Load fills it from the caller's
    ''' SelectedListName.
    ''' </summary>
    Private strListName As String = ""
    Public SelectedListGUID As String
    ''' <summary>
    ''' Set only while BeforeExpand is loading a site, so an expand raised during that load's
    ''' DoEvents calls skips loading and keeps its placeholder.
    ''' </summary>
    Public blnExpandingSite As Boolean = False
    Public blnLoadSavedListSettings As Boolean = True
    ''' <summary>
    ''' Filter passed to every GetWebSite call and to frmNewList.LoadListInfo.
    ''' </summary>
    Public intListType As mSharePoint.enCreateListType = 0
    ''' <summary>
    ''' Reentry guard: ShowAllSharePointLists does nothing while it is True, and ExpandSite restores
    ''' its prior value when done.
    ''' </summary>
    Private blnAlreadyLoaded As Boolean = False
    ''' <summary>
    ''' Recreated for each retrieval or expansion and set back to Nothing at its end.
    ''' </summary>
    Private objSharePointTest As cSharePointConnection
    ''' <summary>
    ''' Site URL under which New list and New site create items; NodeClick sets it to a clicked
    ''' site's URL or a clicked list's parent site URL, and RetreiveSharePointList empties it.
    ''' </summary>
    Private ChosenSiteParentURL As String = ""
    ''' <summary>
    ''' Last node passed to NodeClick; the create handlers put the new node under it, or under its
    ''' parent when it is a list.
    ''' </summary>
    Private objChosenTreeNode As TreeNode = Nothing

    ''' <summary>
    ''' Empties the selection so a caller reading the fields after Cancel finds nothing, and hides
    ''' rather than closes so the form object stays usable.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        DialogResult = Windows.Forms.DialogResult.Cancel
        SelectedListName = ""
        SelectedSiteURL = ""
        Me.Hide()
    End Sub

    Private Sub cmdConfirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfirm.Click
        SelectList()

    End Sub

    Private Sub cmdRetrieveLists_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRetrieveLists.Click
        ShowAllSharePointLists()
    End Sub

    Private Function GetParentSiteURL(strSubSiteUrL As String) As String
        On Error GoTo L0
        Dim strParentURL As String = fncClearEndSlash(strSubSiteUrL)

        If Len(strParentURL) > 7 Then
            Dim lngPos As Long = InStrRev(strParentURL, "/")
            strParentURL = Strings.Left(strParentURL, lngPos)
        End If

        GetParentSiteURL = fncClearEndSlash(strParentURL)

        Exit Function

L0:
        subGlobalErrorHandler(Err, Erl, "fMain.GetParentSiteURL", "")
    End Function
    ''' <summary>
    ''' Matches strListName against each list name with a case-sensitive compare and, on a hit,
    ''' fills the three Selected fields as a side effect. The loop has no Exit For, so with
    ''' duplicate names the last match sets the fields; with no match the result is False.
    ''' </summary>
    Private Function IsDirectSharePointListPath(dicLists As Dictionary(Of String, cField), _
                                                    ByVal strListName As String, _
                                                    SiteURL As String) As Boolean
        Dim blnDirectListPath As Boolean = False
        On Error GoTo L0
        Dim objField As cField = Nothing

        For Each objField In dicLists.Values

            If objField.sName = strListName Then
                SelectedListGUID = objField.GUID
                SelectedListName = strListName
                SelectedSiteURL = SiteURL
                blnDirectListPath = True
            End If

        Next
        Return blnDirectListPath
        Exit Function

L0:
        subGlobalErrorHandler(Err, Erl, "fMain.IsDirectSharePointListPath", "")
    End Function

    ''' <summary>
    ''' Rebuilds tvSites from the URL box. With blnStartUp False, a URL that names a list found on
    ''' its site selects that list and closes the dialog at once. Otherwise the first site returned
    ''' is filled with its lists and expanded, and every other site gets a lazy-load placeholder.
    ''' </summary>
    Private Sub RetreiveSharePointList(Optional blnStartUp As Boolean = False)
        On Error GoTo L1
        ' This stays True for the whole retrieval. DoEvents and the write to txtSiteURL.Text can
        ' raise events that call ShowAllSharePointLists, and this flag makes them return early. It
        ' is cleared at L0, and at L1 after an error.
        blnAlreadyLoaded = True
        Dim objTopLevelSiteInfo As Dictionary(Of String, cField) = Nothing
        Dim objInnerInfo As Dictionary(Of String, cField) = Nothing
        Dim objList As cField, objDetail As cField
		Dim objSiteNode As TreeNode = Nothing, objSubNode As TreeNode = Nothing
        Dim pos As Integer = 0
		Dim blnShowLevels As Boolean = False
        Dim strTempListName As String = "", strSubWebURL As String = ""

        lblWarning.Visible = False
        ' Clears the old tree and the chosen node and parent URL, so the New list and New site
        ' buttons cannot aim at nodes that are gone.
        tvSites.Nodes.Clear()
        ChosenSiteParentURL = ""
        objChosenTreeNode = Nothing

        ' An empty box jumps to L0 before any dialog is shown; EndProgressDialog is still called
        ' there.
        If Trim(txtSiteURL.Text) = "" Then GoTo L0
		showProgressDialog()
        strTempListName = strListName
        strListName = ""
        strSubWebURL = GetSiteURLAndListName(Trim(txtSiteURL.Text), strListName)
        objSharePointTest = New cSharePointConnection(strSubWebURL)
        lblWarning.Text = LANG_PLEASE_WAIT_PROCESSING
        lblWarning.Visible = True

        ' An empty ServerPath means the connection could not be set up from the URL, so the user
        ' is told to enter a valid one.
        If objSharePointTest.ServerPath = "" Then
            lblWarning.Text = LANG_ENTER_VALID_URL
            GoTo L0
        End If

        objTopLevelSiteInfo = New Dictionary(Of String, cField)
        objInnerInfo = New Dictionary(Of String, cField)
        lblWarning.Text = LANG_PLEASE_WAIT_RETRIEVING
        lblWarning.Visible = True

        ' GetWebSite fills two dictionaries: entries in objTopLevelSiteInfo become site nodes and
        ' entries in objInnerInfo become list nodes tagged with their GUID. This call passes True
        ' as the third argument, and ExpandSite passes False.
        If Not objSharePointTest.GetWebSite(objTopLevelSiteInfo, objInnerInfo, True, "", intListType) Then
            lblWarning.Text = LANG_ENTER_VALID_URL
            GoTo L0
        End If

        ' At startup the URL came from saved history rather than the caller, so a list name in it
        ' never auto-confirms the dialog.
        If blnStartUp = False Then

            ' When the URL names a list that exists on that site, SelectList sets DialogResult OK
            ' and hides the form, and the tree is never built.
            If strListName <> "" And objInnerInfo.Count > 0 Then

                If IsDirectSharePointListPath(objInnerInfo, strListName, objSharePointTest.ServerPath) Then
                    SelectList()
                    GoTo L0
                End If

            End If

        End If

        ' Puts the caller's list name back for the highlight below and shows only the site part of
        ' the URL in the box.
        strListName = strTempListName
        txtSiteURL.Text = strSubWebURL

        If objTopLevelSiteInfo.Count > 0 Then

            ' saveURLsToRegistry returns True only for a URL not already saved, so the dropdown
            ' gets it once.
            If saveURLsToRegistry(Trim(txtSiteURL.Text)) Then
                txtSiteURL.Items.Add(LCase(Trim(txtSiteURL.Text)))
            End If

            ' Sites are keyed by their URL, so Find on the parent URL (searching all levels) nests
            ' a site under a parent already in the tree. Otherwise the site goes at the root,
            ' unless a root node with that key exists; in that case objSiteNode stays Nothing and
            ' the site is skipped.
            For Each objList In objTopLevelSiteInfo.Values

                Application.DoEvents()
                pos = pos + 1
                On Error GoTo L1
                ' Check and add site
                Dim strParentSiteURL As String = GetParentSiteURL(objList.sURL)
                Dim objNodeList() As TreeNode = tvSites.Nodes.Find(strParentSiteURL, True)

                If objNodeList.Length > 0 Then
                    Dim objNode As TreeNode = objNodeList(0)
					objSiteNode = objNode.Nodes.Add(objList.sURL, objList.sName & " (" & LCase(objList.sURL) & ")", "site")
					objSiteNode.Tag = objList.sURL
                Else

                    If tvSites.Nodes.ContainsKey(objList.sURL) = False Then
                        objSiteNode = tvSites.Nodes.Add(objList.sURL, objList.sName & " (" & LCase(objList.sURL) & ")", "site")
						objSiteNode.Tag = objList.sURL
                    End If

                End If

				If objSiteNode IsNot Nothing Then objSiteNode.ImageKey = "site"

                ' pos counts every site, including skipped ones, so only the first entry gets its
                ' lists loaded now. Every other site gets a child with empty text, which
                ' BeforeExpand treats as the load-on-expand marker.
                If pos = 1 Then

                    If objInnerInfo.Count > 0 Then

                        For Each objDetail In objInnerInfo.Values
                            Application.DoEvents()
                            ' blnShowLevels is set True just before its test, so every list in
                            ' objInnerInfo goes through the branch below.
                            blnShowLevels = True

                            If blnShowLevels Then

                                If objSiteNode IsNot Nothing Then

                                    If objSiteNode.Nodes.ContainsKey(objDetail.sURL) = False Then
                                        objSubNode = objSiteNode.Nodes.Add(objDetail.sURL, objDetail.sName, GetSharePointListTypeIcon(objDetail.ListType))
										objSubNode.Tag = objDetail.GUID
										objSubNode.ImageKey = GetSharePointListTypeIcon(objDetail.ListType)
                                        ' Preselects the list whose name equals strListName,
                                        ' ignoring case. This happens only when that list's site
                                        ' URL, passed through fncClearEndSlash, trimming and
                                        ' LCase, matches the URL box in the same form. NodeClick
                                        ' then fills the Selected fields as if the user had
                                        ' clicked.
                                        strSubWebURL = GetSiteURLAndListName(objDetail.sURL, "")

                                        '10.5.2017
                                        If LCase(Trim(fncClearEndSlash(txtSiteURL.Text))) = LCase(fncClearEndSlash(strSubWebURL)) Then

                                            If LCase(objDetail.sName) = LCase(strListName) Then
                                                tvSites.SelectedNode = objSubNode
                                                NodeClick(objSubNode)
                                            End If

                                        End If

                                    End If

                                End If

                            End If

                        Next

                    End If

                    ' The lists belong to the first site only, so they are cleared once it is
                    ' filled.
                    objInnerInfo.Clear()

                    If objSiteNode IsNot Nothing Then
                        objSiteNode.Expand()
                    End If

                Else

                    If objSiteNode IsNot Nothing Then
                        objSiteNode.Nodes.Add(New TreeNode("", 22, 22))
                        objSiteNode.Collapse()
                    End If

                End If

                ' Reset each pass so a skipped site cannot reuse the previous iteration's node.
                objSiteNode = Nothing
            Next

        End If

        lblWarning.Text = ""

' Both the early exits (GoTo L0) and normal completion end here, so the reentry flag and the
' progress display are reset; L1 resets them after an error.
L0:         'Disposing objects
        objSharePointTest = Nothing
        blnAlreadyLoaded = False

        If objTopLevelSiteInfo IsNot Nothing Then
            objTopLevelSiteInfo.Clear()
        End If

        objTopLevelSiteInfo = Nothing

        If objInnerInfo IsNot Nothing Then
            objInnerInfo.Clear()
        End If

        objInnerInfo = Nothing
        objList = Nothing
        objDetail = Nothing
        EndProgressDialog()
        Exit Sub '8.2.2017
L1:
        ' Error path: closes the progress display, stops the timer so it does not retry, and
        ' clears the reentry guard before reporting.
        EndProgressDialog()
        tmrRetrieve.Enabled = False
        blnAlreadyLoaded = False
        subGlobalErrorHandler(Err, Erl, "fMain.RetreiveSharePointList", "")

    End Sub

    Private Sub fChooseSharePointList_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    ''' <summary>
    ''' TopMost is turned off so the form does not stay above other windows, and objUISettings is
    ''' created if no earlier code has made it.
    ''' </summary>
    Private Sub fChooseSharePointList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        Me.TopMost = False

        If objUISettings Is Nothing Then
            objUISettings = New cUISettings
        End If

        Me.Text = LANG_CHOOSE_A_LIST
		Me.lblEnterChoose.Text = LANG_ENTER_OR_CHOOSE_LIST_URL
		Me.lblSelectListOrSite.Text = LANG_SELECT_PARTICULAR_LIST
        Me.cmdRetrieveLists.Text = LANG_RETRIEVE
        Me.lblWarning.Text = LANG_WARNING_ENTER_LIST_URL
        Me.cmdConfirm.Text = LANG_CONTINUE & " >>"
        Me.cmdCancel.Text = LANG_CANCEL
		Me.cmdNewSite.Text = LANG_NEW_SITE
		Me.cmdNewList.Text = LANG_NEW_LIST

        ' The caller hands in the starting URL and list name through the public Selected fields.
        ' These are cleared so that SelectList cannot succeed until a list is chosen in this
        ' session.
        txtSiteURL.Text = SelectedSiteURL
        strListName = SelectedListName
        SelectedListGUID = ""
        SelectedSiteURL = ""
        SelectedListName = ""

        Dim strLoadedSiteURL As String = ""
        ' Fills the dropdown from saved history and returns the first saved entry, which is the
        ' most recent because saving puts new URLs first.
        strLoadedSiteURL = LoadURLsFromRegistry()

        ' A caller URL gets a full retrieval that may auto-select a named list. With none, the
        ' latest saved URL is loaded in startup mode, which only builds the tree.
        If Trim(txtSiteURL.Text) <> "" Then
            RetreiveSharePointList(False)
        Else

            If Trim(strLoadedSiteURL) <> "" Then
                txtSiteURL.Text = strLoadedSiteURL
            End If

            RetreiveSharePointList(True)
        End If

        Exit Sub

L0:
        subGlobalErrorHandler(Err, Erl, "TTS_M.Form_Load", "")

    End Sub

    ''' <summary>
    ''' A Tag starting with "{" marks a list node; anything else is a site. A site click clears the
    ''' selection, so Continue warns until a list is picked. A list click takes the name from the
    ''' node text, the site URL from the parent's Tag and the GUID from its own Tag. If the parent's
    ''' Tag is empty, SelectedSiteURL keeps its earlier value.
    ''' </summary>
    Private Sub NodeClick(ByVal e As TreeNode)
        On Error GoTo L0
        Dim strSubSiteUrL As String = ""
        objChosenTreeNode = e

        If Strings.Left(e.Tag, 1) <> "{" Then
            ChosenSiteParentURL = e.Tag
            SelectedListName = ""
            SelectedSiteURL = ""
            SelectedListGUID = ""
            e.SelectedImageKey = "site"
        Else
            SelectedListName = e.Text
            strSubSiteUrL = e.Parent.Tag
            ChosenSiteParentURL = strSubSiteUrL
            If strSubSiteUrL <> "" Then
                SelectedSiteURL = strSubSiteUrL
            End If
            SelectedListGUID = e.Tag
            e.SelectedImageKey = "selected"
        End If

        Exit Sub

L0:
        subGlobalErrorHandler(Err, Erl, "TTS_M.NodeClick", "")

    End Sub

	''' <summary>
	''' Confirms with whatever selection the last NodeClick stored; double-clicking a site node
	''' leaves the fields empty and shows the warning.
	''' </summary>
	Private Sub tvSites_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvSites.DoubleClick
		SelectList()
        
    End Sub

	''' <summary>
	''' Any error in NodeClick is dropped here instead of reaching the global handler.
	''' </summary>
	Private Sub tvSites_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvSites.NodeMouseClick
		On Error Resume Next
		NodeClick(e.Node)
		Err.Clear()
	End Sub

    Private Sub fChooseSharePointList_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        On Error Resume Next
        ' Enforces a minimum size of 530 by 500 once a resize drag ends.
        If Me.Width < 530 Then Me.Width = 530
        If Me.Height < 500 Then Me.Height = 500
        Err.Clear()
    End Sub
	Private Sub tmrRetrieve_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRetrieve.Tick
		On Error GoTo L0
		' Stopping the timer first makes each request from ShowAllSharePointLists run one
		' retrieval, outside the event that asked for it.
		tmrRetrieve.Stop()
		tmrRetrieve.Enabled = False
		' Hides the progress bar that ShowAllSharePointLists showed.
		RetreiveSharePointList(False)
		pb.Visible = False
		Exit Sub
L0:
		subGlobalErrorHandler(Err, Erl, "modSharePoint.tmrRetrieve_Tick", "")
	End Sub

	''' <summary>
	''' The URLsList setting holds URLs separated by vbNewLine. Each non-empty entry is lowercased
	''' and added to the dropdown, and the first one is returned, or "" when there is none.
	''' </summary>
	Private Function LoadURLsFromRegistry() As String     'P.151
		On Error GoTo L1

        Dim strURLs As String, arrURL As Object, URL As Object, strOpeningURL As String = ""
        Dim pos As Integer = 0

        On Error Resume Next
        ' A failed read leaves strURLs as Nothing, which VB compares equal to "", so nothing is
        ' loaded.
        strURLs = ReadSettingFromRegistry("", "URLsList", "")
        Err.Clear()

        On Error GoTo L1

        If strURLs <> "" Then
            arrURL = Split(strURLs, vbNewLine)

            For Each URL In arrURL

                If CStr(URL) <> "" Then

                    If pos = 0 Then
                        strOpeningURL = LCase(CStr(URL))
                    End If

                    txtSiteURL.Items.Add(LCase(CStr(URL)))
                    pos = pos + 1
                End If

            Next

		End If

		Return strOpeningURL
		Exit Function
L1:
		subGlobalErrorHandler(Err, Erl, "fMain.LoadURLsFromRegistry", "")
    End Function

    ''' <summary>
    ''' Puts strURL at the front of the saved history unless it is already there. Returns True only
    ''' when a new entry was written into the list, so callers can add it to the dropdown.
    ''' </summary>
    Private Function saveURLsToRegistry(strURL As String) As Boolean 'P.306
        On Error GoTo L1

        Dim strURLs As String, arrURL As Object, URL As Object

        On Error Resume Next
        strURLs = ReadSettingFromRegistry("", "URLsList", "")
        Err.Clear()
        On Error GoTo L1
        Dim blnSave As Boolean = True
        arrURL = Split(strURLs, vbNewLine)

        If strURLs <> "" Then

            For Each URL In arrURL         'P.323
                If URL <> "" Then
                    If LCase(CStr(URL)) = LCase(strURL) Or LCase(CStr(URL)) = LCase(strURL) & "/" Or LCase(CStr(URL)) & "/" = LCase(strURL) Then
                        blnSave = False
                        Exit For
                    End If
                End If
            Next
        End If

        ' saveURLsToRegistry is set True before the write, and errors from WriteSettingToRegistry
        ' are ignored.
        If blnSave Then   'P.345
            saveURLsToRegistry = True
            Dim intCount As Integer
            intCount = 0
            strURLs = "" 'P.352

            For Each URL In arrURL
                If URL <> "" Then
                    ' Keeps at most 19 old entries, so with the new URL in front the history never
                    ' exceeds 20.
                    If intCount < 19 Then
                        If strURLs = "" Then
                            strURLs = LCase(CStr(URL))
                        Else
                            strURLs = strURLs & vbNewLine & LCase(CStr(URL))
                        End If
                        intCount = intCount + 1
                    End If
                End If
            Next

            ' An empty old list gives just the new URL; otherwise the new URL comes first,
            ' followed by the older entries.
            If strURLs = "" Then
                strURLs = LCase(strURL)
            Else
                strURLs = LCase(strURL) & vbNewLine & strURLs
            End If

            On Error Resume Next
            WriteSettingToRegistry("", "URLsList", strURLs)
            Err.Clear()
        End If

        Exit Function
L1:
        subGlobalErrorHandler(Err, Erl, "fMain.saveURLsToRegistry", "")

    End Function

	''' <summary>
	''' Enter in the URL box asks for a retrieval through the timer.
	''' </summary>
	Private Sub txtSiteURL_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSiteURL.KeyUp
		If e.KeyCode = Keys.Enter Then
			ShowAllSharePointLists()
		End If
    End Sub
	Private Sub txtSiteURL_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSiteURL.SelectedIndexChanged
		ShowAllSharePointLists()
    End Sub

    ''' <summary>
    ''' Does not retrieve directly: it clears the selection, shows pb and enables tmrRetrieve, whose
    ''' Tick does the work.
    ''' </summary>
    Private Sub ShowAllSharePointLists()
		On Error GoTo L0
        On Error Resume Next
        ' Once the dialog has returned OK, or while a retrieval is running, further requests are
        ' ignored.
        If DialogResult = Windows.Forms.DialogResult.OK Then Exit Sub
        If blnAlreadyLoaded Then Exit Sub
        SelectedListName = ""
        SelectedSiteURL = ""
		pb.Visible = True
		tmrRetrieve.Enabled = True
		Err.Clear()

		Exit Sub
L0:
		subGlobalErrorHandler(Err, Erl, "fMain.ShowAllSharePointLists", "")
    End Sub

    ''' <summary>
    ''' Closes with OK only when both a list name and a site URL are set, which happens only after a
    ''' list node is chosen; otherwise it shows a warning.
    ''' </summary>
    Private Sub SelectList()
		On Error GoTo L0
        If SelectedListName <> "" And SelectedSiteURL <> "" Then
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        Else
            lblWarning.Text = LANG_PLEASE_SELECT_A_LIST_TO_CONTINUE
            lblWarning.Visible = True
        End If

		Exit Sub
L0:
		subGlobalErrorHandler(Err, Erl, "fMain.SelectList", "")
    End Sub

	''' <summary>
	''' Loads a site's content the first time it is expanded. A site that is still lazy has exactly
	''' one child whose text is empty.
	''' </summary>
	Private Sub tvSites_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvSites.BeforeExpand
		On Error GoTo L0
		On Error Resume Next
        ' Expands that happen while another site is loading do not load anything; their
        ' placeholder stays for a later expand.
        If blnExpandingSite Then Exit Sub

		If e.Node.GetNodeCount(False) = 1 And e.Node.FirstNode.Text = "" Then
			blnExpandingSite = True

			If Not ExpandSite(e.Node) Then
				'Not possible to expand
			End If

			' The placeholder is removed whether or not ExpandSite found anything, so a site with
			' no content loses its expand marker and is not queried again.
			e.Node.FirstNode.Remove()
			blnExpandingSite = False
		End If

		Err.Clear()
		Exit Sub
L0:
		blnExpandingSite = False
		subGlobalErrorHandler(Err, Erl, "fMain.tvSites_BeforeExpand", "")
	End Sub

	''' <summary>
	''' Queries the site in the node's Tag and adds one level under it: lists first, then subsites,
	''' each subsite with its own placeholder. Returns True if any list or subsite was added; after
	''' an error the handler runs and the result stays False.
	''' </summary>
	Private Function ExpandSite(ByRef objSiteNode As TreeNode) As Boolean
		On Error GoTo L0

        Dim blnHasSite As Boolean = False
		Dim objTopLevelSiteInfo As Dictionary(Of String, cField) = Nothing
		Dim objInnerInfo As Dictionary(Of String, cField) = Nothing
		Dim objList As cField, objDetail As cField
        Dim objNewSiteNode As TreeNode = Nothing
        Dim objSubNode As TreeNode = Nothing
        Dim pos As Integer = 0
		Dim blnShowLevels As Boolean = False, strSiteURL As String = objSiteNode.Tag
		' Saved here and written back at the end, so expanding a node leaves the retrieval guard
		' as it found it.
		Dim blnWasLoading As Boolean = blnAlreadyLoaded

		lblWarning.Visible = False
		objSharePointTest = New cSharePointConnection(strSiteURL)
		lblWarning.Text = LANG_PLEASE_WAIT_PROCESSING
		lblWarning.Visible = True

		If objSharePointTest.ServerPath <> "" Then

		    objTopLevelSiteInfo = New Dictionary(Of String, cField)
		    objInnerInfo = New Dictionary(Of String, cField)

		    ' Lists found here are preselected by the same name and site match as in
		    ' RetreiveSharePointList.
		    If objSharePointTest.GetWebSite(objTopLevelSiteInfo, objInnerInfo, False, "", intListType) Then

                If objInnerInfo IsNot Nothing Then

                    If objInnerInfo.Count > 0 Then

                        For Each objDetail In objInnerInfo.Values
                            Application.DoEvents()
                            blnShowLevels = True

                            If blnShowLevels Then
                                blnHasSite = True

                                If objSiteNode IsNot Nothing Then

                                    If objSiteNode.Nodes.ContainsKey(objDetail.sURL) = False Then
                                        objSubNode = objSiteNode.Nodes.Add(objDetail.sURL, objDetail.sName, GetSharePointListTypeIcon(objDetail.ListType))
                                        objSubNode.Tag = objDetail.GUID
                                        objSubNode.ImageKey = GetSharePointListTypeIcon(objDetail.ListType)
                                        strSiteURL = GetSiteURLAndListName(objDetail.sURL, "")

                                        '10.5.2017
                                        If LCase(Trim(txtSiteURL.Text)) = LCase(fncClearEndSlash(strSiteURL)) Then

                                            If LCase(objDetail.sName) = LCase(strListName) Then
                                                tvSites.SelectedNode = objSubNode
                                                NodeClick(objSubNode)
                                            End If

                                        End If

                                    End If

                                End If

                            End If

                        Next

				    End If

			    End If

			    ' Dropped here, so the cleanup below finds Nothing and skips Clear.
			    objInnerInfo = Nothing

                If objTopLevelSiteInfo.Count > 0 Then
                    lblWarning.Text = LANG_PLEASE_WAIT_RETRIEVING
                    lblWarning.Visible = True

                    ' Each subsite gets a fresh node with no children, so it takes the placeholder
                    ' branch and is collapsed for lazy loading.
                    For Each objList In objTopLevelSiteInfo.Values
                        blnHasSite = True
                        Application.DoEvents()
                        pos = pos + 1
                        On Error GoTo L0
                        lblWarning.Text = LANG_PLEASE_WAIT & "'" & objList.sName & "'"
                        Dim objNode As TreeNode = objSiteNode
                        objNewSiteNode = objNode.Nodes.Add(objList.sURL, objList.sName & " (" & LCase(objList.sURL) & ")", "site")
                        objNewSiteNode.Tag = objList.sURL

                        If objNewSiteNode IsNot Nothing Then
                            objNewSiteNode.ImageKey = "site"
                        End If

                        If objNewSiteNode.Nodes.Count = 0 Then
                            objNewSiteNode.Nodes.Add(New TreeNode("", 22, 22))
                            objNewSiteNode.Collapse()
                        Else
                            objNewSiteNode.Expand()
                        End If

                        objNewSiteNode = Nothing
                    Next

                End If

                lblWarning.Text = ""
            End If

        End If

        'Disposing objects
		objSharePointTest = Nothing
        ' Cleanup on the success path; Return leaves before L0, which only runs after an error.
        blnAlreadyLoaded = blnWasLoading

        If objTopLevelSiteInfo IsNot Nothing Then
            objTopLevelSiteInfo.Clear()
        End If

        objTopLevelSiteInfo = Nothing

        If objInnerInfo IsNot Nothing Then
            objInnerInfo.Clear()
        End If

        objInnerInfo = Nothing
        objList = Nothing
        objDetail = Nothing
        Return blnHasSite

L0:
		tmrRetrieve.Enabled = False
		subGlobalErrorHandler(Err, Erl, "fMain.ExpandSite", "")
	End Function

	''' <summary>
	''' Needs a site or list chosen first. On OK from frmNewList it creates the list through a
	''' connection to ChosenSiteParentURL. The new list goes into the tree and is selected with
	''' NodeClick, so Continue works for it right away; on failure strError is shown.
	''' </summary>
	Private Sub cmdNewList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewList.Click
		On Error GoTo L1
		Dim blnCreated As Boolean = False

        ' Returns before the form is created, so nothing is left to dispose.
        If ChosenSiteParentURL = "" Then
            lblWarning.Text = "Choose a parent site or subsite under which the new list will be created!"
            Exit Sub
        End If

		Dim frmList As New frmNewList
		' TopMost stays True while the create call runs and goes back to False after.
		frmList.LoadListInfo(ChosenSiteParentURL, intListType)

		If frmList.ShowDialog = Windows.Forms.DialogResult.OK Then
            TopMost = True
            Dim strListTitle As String = ""
            Dim strListDescription As String = ""

            With frmList
                strListTitle = Trim(.tbTitle.Text)
                strListDescription = Trim(.tbDescription.Text)
                Dim enListType As enCreateListType = .ChosenListType
                Dim strListViewURL As String = ""
                Dim strListGUID As String = ""
                Dim strError As String = ""
                Dim newConnection As cSharePointConnection = Nothing
                newConnection = mSharePoint.GetSharePointConnection(ChosenSiteParentURL, "", "", False)

                If newConnection IsNot Nothing Then
                    blnCreated = newConnection.CreateNewList(strListTitle,
                                        strListDescription, enListType, strListGUID,
                                        strListViewURL, strError)
                End If

                If blnCreated Then

                    ' With no node clicked, the parent site is found by key, since site nodes are
                    ' keyed by their URL.
                    If objChosenTreeNode Is Nothing Then
                        'Attempt to choose parent parent node
                        Dim objNodeList() As TreeNode = tvSites.Nodes.Find(ChosenSiteParentURL, True)

                        If objNodeList IsNot Nothing Then

                            If objNodeList.Count > 0 Then
                                objChosenTreeNode = objNodeList(0)
                            End If

                        End If

					End If

					' Key for the new node: the lowercased parent URL after fncClearEndSlash,
					' followed by the relative view URL returned by the create call.
					Dim strURL As String = fncClearEndSlash(LCase(ChosenSiteParentURL)) & GetListViewURLRelative(strListViewURL)

                    If objChosenTreeNode IsNot Nothing Then
                        Dim objSubNode As TreeNode = Nothing

                        ' A chosen site gets the new list as a child; a chosen list gets it as a
                        ' sibling under its parent site.
                        If Strings.Left(objChosenTreeNode.Tag, 1) <> "{" Then
                            objSubNode = objChosenTreeNode.Nodes.Add(strURL, strListTitle, GetSharePointListTypeIcon(enListType))
                            objSubNode.Tag = strListGUID
                        Else
                            Dim objRefreshNode As TreeNode = Nothing
                            objRefreshNode = objChosenTreeNode.Parent

                            If objRefreshNode IsNot Nothing Then
                                objSubNode = objRefreshNode.Nodes.Add(strURL, strListTitle, GetSharePointListTypeIcon(enListType))
                                objSubNode.Tag = strListGUID
                            End If

                        End If

                        ' Sorts, then selects the new node and runs NodeClick so it becomes the
                        ' current selection.
                        tvSites.Sort()
                        tvSites.SelectedNode = objSubNode
                        tvSites.Select() '19.9.2014
                        tvSites.Select()
                        NodeClick(objSubNode)
                    End If

                Else
                    lblWarning.Text = strError
                End If

            End With

        End If

        TopMost = False
        On Error Resume Next
        frmList.Close()
        frmList.Dispose()
        frmList = Nothing
        Err.Clear()
        Exit Sub 'P.497
L1:
        subGlobalErrorHandler(Err, Erl, "fMain.cmdNewList_Click", "")


    End Sub

    ''' <summary>
    ''' Maps a list type to an image key name used for tree nodes.
    ''' </summary>
    Private Function GetSharePointListTypeIcon(SharePointListType As enSharePointListType) As String
        On Error GoTo L0
        Dim strIcon As String = ""

        Select Case SharePointListType
			Case enSharePointListType.GenericList
				strIcon = "list"
			Case enSharePointListType.IssueTracking
				strIcon = "issue"
			Case enSharePointListType.Announcements
				strIcon = "announcement"
			Case enSharePointListType.Contacts
				strIcon = "contact"
			Case enSharePointListType.Events
				strIcon = "event"
			Case enSharePointListType.Tasks
				strIcon = "task"
			Case enSharePointListType.GanttTasks
				strIcon = "gantt"
			Case enSharePointListType.Survey
				strIcon = "survey"
			Case enSharePointListType.Links
				strIcon = "link"
			Case enSharePointListType.DiscussionBoard
                strIcon = "discussion"
            ' Types not listed here, and the error path's empty result aside, fall back to the
            ' generic "list" key.
            Case Else
                strIcon = "list"
        End Select

		Return strIcon
		Exit Function
L0:
		subGlobalErrorHandler(Err, Erl, "fMain.GetSharePointListTypeIcon", "")
    End Function

    ''' <summary>
    ''' Same flow as cmdNewList_Click, but for a subsite. The new node is keyed and tagged with the
    ''' returned site URL and gets a placeholder, so expanding it queries the new site.
    ''' </summary>
    Private Sub cmdNewSite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewSite.Click
        On Error GoTo L1
        Dim blnCreated As Boolean = False

        If ChosenSiteParentURL = "" Then
            lblWarning.Text = "Choose a parent site or subsite under which the new site will be created!"
            Exit Sub
        End If

        Dim frmSite As New frmNewSite
        frmSite.LoadSiteInfo(ChosenSiteParentURL)

        If frmSite.ShowDialog() = DialogResult.OK Then
            TopMost = True
            Dim strSiteName As String = "", strSiteDescription As String = "", strSiteTitle As String = ""
            Dim blnSamePermission As Boolean = True

            With frmSite
                strSiteName = Trim(.tbSiteName.Text)
                strSiteDescription = Trim(.tbDescription.Text)
                strSiteTitle = Trim(.tbTitle.Text)
                blnSamePermission = .chkSamePermission.Checked
                ' The combo's SelectedIndex is cast straight to SharePointSiteType, so the
                ' template list must follow that enum's order.
                Dim enSiteTemplate As SharePointSiteType = .cmbTemplate.SelectedIndex
                Dim strSiteURL As String = "", strError As String = ""
                Dim newConnection As cSharePointConnection = Nothing
                newConnection = mSharePoint.GetSharePointConnection(ChosenSiteParentURL, "", "", False)

                If newConnection IsNot Nothing Then
                    blnCreated = newConnection.CreateNewSite(strSiteTitle,
                                                     strSiteDescription,
                                                     strSiteName,
                                                     enSiteTemplate,
                                                     blnSamePermission,
                                                     strSiteURL,
                                                     strError)
                End If

                ' The parent node is found the same way as for a new list, and the new site goes
                ' beside a chosen list or under a chosen site.
                If blnCreated Then

                    '31.7.2017
                    If objChosenTreeNode Is Nothing Then
                        'Attempt to choose parent parent node
                        Dim objNodeList() As TreeNode = tvSites.Nodes.Find(ChosenSiteParentURL, True)

                        If objNodeList IsNot Nothing Then

                            If objNodeList.Count > 0 Then
                                objChosenTreeNode = objNodeList(0)
                            End If

                        End If

                    End If

                    If objChosenTreeNode IsNot Nothing Then
                        Dim objSubNode As TreeNode = Nothing

                        If Strings.Left(objChosenTreeNode.Tag, 1) <> "{" Then
                            objSubNode = objChosenTreeNode.Nodes.Add(strSiteURL, strSiteName & " (" & LCase(strSiteURL) & ")", "site")
                            objSubNode.Tag = strSiteURL
                        Else
                            Dim objRefreshNode As TreeNode = Nothing
                            objRefreshNode = objChosenTreeNode.Parent

                            If objRefreshNode IsNot Nothing Then
                                objSubNode = objRefreshNode.Nodes.Add(strSiteURL, strSiteName & " (" & LCase(strSiteURL) & ")", "site")
                                objSubNode.Tag = strSiteURL
                            End If

                        End If

                        ' The placeholder lets BeforeExpand load the new site's content when it is
                        ' opened.
                        If objSubNode IsNot Nothing Then
                            objSubNode.Nodes.Add(New TreeNode("", 22, 22))
                            objSubNode.Collapse()
                        End If

                        tvSites.Sort()
                        tvSites.SelectedNode = objSubNode
                        tvSites.Select() '19.9.2014
                        tvSites.Select()
                        NodeClick(objSubNode)
                    End If
                    '/31.7.2017

                Else
                    lblWarning.Text = strError
                End If

            End With

        End If

        TopMost = False
        On Error Resume Next
        frmSite.Close()
        frmSite.Dispose()
        frmSite = Nothing
        Err.Clear()
        Exit Sub
L1:
		subGlobalErrorHandler(Err, Erl, "fMain.cmdNewSite_Click", "")

    End Sub

	Private Sub tvSites_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvSites.AfterSelect

    End Sub
End Class
