' Entry point of a helper process that reads a pipe-delimited parameter string and then either
' runs interactive mapping dialogs for an Outlook folder or publishes Outlook items to SharePoint
' through a Redemption RDO session. Main parses the fields by position and picks a branch.
' ToSharePoint is the per-item core, called by CreateUpdateItemToSharePoint for listed entry IDs
' and by PublishWholeFolder for each supported item in a folder. Results go back by writing a temp
' file and passing its path, with an action code, to subSendMessage. Main must first set the
' shared module state (SelectedKey, objSelectedConfigureList, RootFolderStoreID,
' RootFolderEntryID, blnCommonList, intOutlookItemType), because the publishing routines read it.
Option Explicit On

Imports PeldeNor.SharePointPublisherHelperP
Imports PeldeNor.SharePointPublisherHelperP.mVariables
Imports PeldeNor.SharePointPublisherHelperP.mCommonCodes

Public Module mMain

	Public Sub Main()

		' Errors not locally suppressed jump to L4, which hands them to the global error handler.
		On Error GoTo L4

		Dim strLine As Object
		Dim enAction As mVariables.enActionMode
		Dim strData As String = ""
		Dim strEntryID As String
		Dim intItemProcessingType As Integer = 0
		Dim intSkipProcessedItem As Integer = 0
		Dim strCommand As Object
		Dim objConfiguredList As New cConfiguredList

		System.Windows.Forms.Application.EnableVisualStyles()
		System.Windows.Forms.Application.DoEvents()

		' When there are no command-line arguments, the string is read from parameters.txt in the
		' Windows temp folder, then from the ProcessParameters registry value; if both are empty,
		' End terminates the process.
		Dim strParameter As String = Command()
		If strParameter = "" Then
			Const mPARAMETER_DIRECTORY As String = "parameters.txt"
			Dim processParameterFilePath As String = ""
			processParameterFilePath = fncClearEndSlash(mFileHandling.GetWindowsTempFolder()) & "\" & mPARAMETER_DIRECTORY
			If My.Computer.FileSystem.FileExists(processParameterFilePath) Then
				strParameter = My.Computer.FileSystem.ReadAllText(processParameterFilePath)
				On Error Resume Next
				' The file is deleted right after it is read, so a later launch cannot pick up the
				' same parameters; errors from the delete are ignored.
				mFileHandling.DeleteFileIOWithoutConfirmation(processParameterFilePath)
				If strParameter = "" Then
					strParameter = Trim$(ReadSettingFromRegistry("", "ProcessParameters", ""))
					If strParameter = "" Then
						MsgBox("Invalid command!" & vbNewLine & "Empty Parameter File", vbCritical, "PeldeNor SharePoint Publisher Helper (Personal)")
						End
					End If
				End If
			Else
				strParameter = Trim$(ReadSettingFromRegistry("", "ProcessParameters", ""))
				If strParameter = "" Then
					MsgBox("Invalid command!" & vbNewLine & "Parameter File Exist Not", vbCritical, "PeldeNor SharePoint Publisher Helper (Personal)")
					End
				End If
			End If
		End If

		On Error GoTo L4

		intOutlookVersion = ReadSettingFromRegistry("", "intOutlookVersion", "0")

		' Asterisks become spaces before splitting, so "A*B" arrives as "A B"; a field can never
		' hold a literal asterisk.
		strParameter = Trim$(Replace(strParameter, "*", " "))

		' Field positions: 0 action mode, 1 user name, 2 user email, 3 root folder path, 4 store
		' ID, 5 folder entry ID, 6 newline-separated item entry IDs, 7 selected key, 8 common-list
		' flag, 9 processing type, 10 skip-processed flag, 11 Outlook item type.
		strCommand = Split(strParameter, "|")
		'Copy Email Address

		On Error Resume Next
		' Resume Next lets a string with fewer fields leave these globals unset instead of failing
		' on the index.
		OutlookCurrentUserName = DecodeValue(fNZ(strCommand(1), VariantType.Char))
		OutlookCurrentUserEmail = DecodeValue(fNZ(strCommand(2), VariantType.Char))

		Err.Clear()

		On Error GoTo L4

		' The RDO session must be started here because every later folder and message lookup goes
		' through objRdoSession.
		InitializeLanguagePhrases()
		funcStartRedemption()
		StartRdoSession()


		LoadSupportFields()

		objUISettings = New cUISettings()

		objTeamSettings = New cGlobalSettings()
		objTeamSettings.ReadSettings(False)
		showProgressDialog()

		' Any occurrence of "MappingMode" in the string selects this branch; only fields 3 to 5
		' are read in it.
		If InStr(strParameter, "MappingMode") > 0 Then
			strRootFolderPath = fNZ(strCommand(3), VariantType.Char)
			RootFolderStoreID = fNZ(strCommand(4), VariantType.Char)
			RootFolderEntryID = fNZ(strCommand(5), VariantType.Char)
			' A non-empty folder path opens the folder-specific list chooser; an empty path opens
			' the common-list chooser below.
			If strRootFolderPath <> "" Then
				' The chooser repeats after each round; the loop ends when a dialog returns with
				' SelectedKey empty or when the folder can no longer be resolved.
				Do While True
					objConfiguredList = New cConfiguredList
					objSelectedConfigureList = New cConfiguredList
					fList = New fChooseLists
					On Error Resume Next
					Dim objFolder As Object = Nothing
					On Error Resume Next
					' A failed lookup leaves objFolder as Nothing, which ends the loop instead of
					' raising an error.
					objFolder = objRdoSession.GetFolderFromID(RootFolderEntryID, RootFolderStoreID)
					If objFolder Is Nothing Then
						Exit Do
					End If

					fList.oufOutlookFolder = objFolder
					fList.strFolder = objFolder.Name
					objFolder = Nothing
					On Error GoTo L4
					' The progress dialog is closed before each modal dialog and reopened only
					' after a selection is made.
					EndProgressDialog()
					fList.TopMost = True
					fList.ShowDialog()
					If SelectedKey <> "" Then
						showProgressDialog()

						' The key "NEW" keeps the blank cConfiguredList; any other key loads the
						' stored configuration.
						If SelectedKey <> "NEW" Then
							objConfiguredList = objTeamSettings.GetConfigureListFromKey(SelectedKey)
						End If
						objConfiguredList.blnFolderSpecific = True
						fChooseList = New fChooseSharePointList
						fMappingDialog = New fMappings
						fMappingDialog.ConfigureListSetting = objConfiguredList
						fMappingDialog.LoadForm()
						fMappingDialog.TopMost = True
						EndProgressDialog()
						' For a new configuration the site and list picker is shown instead of the
						' mapping dialog; a False result hides and discards the dialog.
						If SelectedKey = "NEW" Then
							If fMappingDialog.SelectSiteList = False Then
								fMappingDialog.Visible = False
								fMappingDialog = Nothing
							End If
						Else
							fMappingDialog.ShowDialog()
						End If
					End If
					fList = Nothing
					' SelectedKey is cleared so the next round starts empty; an empty key here
					' means the user chose nothing, so the loop exits.
					If SelectedKey <> "" Then
						SelectedKey = ""
					Else
						Exit Do
					End If
				Loop
			Else
				Do While True
					Dim objFolder As Object = Nothing
					On Error Resume Next
					objFolder = objRdoSession.GetFolderFromID(RootFolderEntryID, RootFolderStoreID)
					If objFolder Is Nothing Then
						Exit Do
					Else
						On Error GoTo L4
						objConfiguredList = New cConfiguredList
						objSelectedConfigureList = New cConfiguredList
						fCommonList = New fChooseCommonLists
						fCommonList.oufFolder = objFolder
						fCommonList.OutlookTypeTag = PreviousSelectedTab
						EndProgressDialog()
						fCommonList.TopMost = True
						fCommonList.ShowDialog()
						If SelectedKey <> "" Then
							fChooseList = New fChooseSharePointList
							showProgressDialog()

							If SelectedKey <> "NEW" Then
								' Common configurations come from the CommonConfiguredLists
								' dictionary and also become the selected list used for
								' publishing.
								objConfiguredList = GetConfigureObjectFromDictionary(SelectedKey, CommonConfiguredLists)
								objSelectedConfigureList = objConfiguredList
							End If
							objConfiguredList.blnFolderSpecific = False
							fCommonMappingDialog = New fCommonMappings
							fCommonMappingDialog.ConfigureListSetting = objConfiguredList
							fCommonMappingDialog.LoadForm()
							fCommonMappingDialog.TopMost = True
							EndProgressDialog()
							If SelectedKey = "NEW" Then
								If fCommonMappingDialog.SelectSiteList = False Then
									fCommonMappingDialog.Visible = False
									fCommonMappingDialog = Nothing
								End If
							Else
								fCommonMappingDialog.ShowDialog()
							End If
						End If
						fCommonList = Nothing
						If SelectedKey <> "" Then
							SelectedKey = ""
						Else
							Exit Do
						End If
					End If
				Loop
			End If
		Else

			' A missing field among 0 to 8 is not guarded here and goes to L4.
			enAction = fNZ(strCommand(0), vbInteger)
			strRootFolderPath = fNZ(strCommand(3), VariantType.Char)
			RootFolderStoreID = fNZ(strCommand(4), VariantType.Char)
			RootFolderEntryID = fNZ(strCommand(5), VariantType.Char)
			strData = fNZ(strCommand(6), VariantType.Char)
			strLine = Split(strData, vbNewLine)
			SelectedKey = fNZ(strCommand(7), VariantType.Char)
			blnCommonList = fNZ(strCommand(8), vbBoolean)
			On Error Resume Next
			' Fields 9 to 11 are optional; when any is missing, the affected variables stay at
			' their defaults.
			intItemProcessingType = fNZ(strCommand(9), vbInteger)
			intSkipProcessedItem = fNZ(strCommand(10), VariantType.Char)
			intOutlookItemType = fNZ(strCommand(11), VariantType.Char)
			Err.Clear()
			On Error GoTo L4
			objTeamSettings = New cGlobalSettings()
			objTeamSettings.ReadSettings(False)
			objSelectedConfigureList = New cConfiguredList
			' A common list is looked up by item type and key, then by folder path and key; errors
			' from either lookup are ignored, so a failure leaves Nothing for the check below.
			If blnCommonList Then
				On Error Resume Next
				objSelectedConfigureList = Nothing
				objSelectedConfigureList = objTeamSettings.GetCommonConfigureListFromKeyAndItemType(intOutlookItemType, SelectedKey)
				If objSelectedConfigureList Is Nothing Then
					objSelectedConfigureList = objTeamSettings.GetCommonConfigureListFromKey2_RDO(strRootFolderPath, SelectedKey)
				End If
			Else
				objSelectedConfigureList = objTeamSettings.GetConfigureListFromKey(SelectedKey)
			End If
			On Error GoTo L4

			' With no configuration, the user is told to sync, and control skips straight to
			' cleanup at L3.
			If objSelectedConfigureList Is Nothing Then
				subSendMessage("Unexpected Error! Please sync the Team Settings and try again!")
				GoTo L3
			End If

			If enAction = mVariables.enActionMode.SF_TO_SHAREPOINT Or enAction = mVariables.enActionMode.OWA_NEW_APPOINTMENT Then
				' Each non-empty line of field 6 is an item entry ID in the store given by field
				' 4.
				For Each strEntryID In strLine
					If strEntryID <> "" Then
						CreateUpdateItemToSharePoint(RootFolderStoreID, strEntryID)
					End If
				Next
			ElseIf enAction = mVariables.enActionMode.DELETE_FROM_SHAREPOINT Then

				' The delete runs only for a positive processing type, and the result file
				' (data|store|type|) is sent only when DeleteItemFromSharePoint returns True.
				If intItemProcessingType > 0 Then
					If DeleteItemFromSharePoint(intItemProcessingType) Then

						Dim tmpFileName As String = mFileHandling.GetTempFullFilePath()
						Dim strDataToSend As String = ""

						strDataToSend = strData & "|" & RootFolderStoreID & "|" & CStr(intItemProcessingType) & "|"
						My.Computer.FileSystem.WriteAllText(tmpFileName, strDataToSend, False)
						subSendMessage(mVariables.enActionMode.SEND_DELETE_ACTION & "|" & tmpFileName & "|")
					End If
				End If
			ElseIf enAction = mVariables.enActionMode.PUBLISH_FOLDER Then

				PublishWholeFolder(objSelectedConfigureList, intSkipProcessedItem)

				If objTeamSettings.OpenPublishedItemInWebBrowser Then
					Dim strWebPage As String
					' The list view address is the configured site URL followed by "/Lists/", the
					' list name and "/AllItems.aspx"; a failure to launch the browser is ignored.
					strWebPage = fncClearEndSlash(objSelectedConfigureList.ListSiteURL) & "/Lists/" & objSelectedConfigureList.ListName & "/AllItems.aspx"
					On Error Resume Next
					Process.Start(strWebPage)
					Err.Clear()
				End If
			End If
		End If

' Normal exit: closes the progress dialog and calls subEnd.
L3:
		EndProgressDialog()
		subEnd()
		Exit Sub
L4:
		subGlobalErrorHandler(Err, Erl(), "App.Main", "")
	End Sub
	''' <summary>
	''' CInt turns True into -1 and False into 0, so the registry stores "-1" or "0".
	''' </summary>
	Public Sub WriteTrailEndTokenToRegistry(ByVal blnValidSession As Boolean)
		WriteSettingToRegistry("", "intSessionToken", CStr(CInt(blnValidSession)))
	End Sub
	''' <summary>
	''' Publishes each supported item of the root folder and sends one batch-finished message when
	''' at least one item was handled.
	''' </summary>
	Public Sub PublishWholeFolder(ByVal objConfigureList As cConfiguredList, Optional ByVal intSkipProcessedItem As Integer = 0)
		On Error GoTo L0
		Dim objItem As Object = Nothing
		Dim lngProcessedItems As Long = 0
		Dim lngItemCount As Long

		' SelectedKey is overwritten with "site/list" so that every result message from
		' ToSharePoint carries this target.
		SelectedKey = objConfigureList.ListSiteURL & "/" & objConfigureList.ListName
		Dim objFolder As Object = Nothing
		On Error Resume Next
		objFolder = objRdoSession.GetFolderFromID(RootFolderEntryID, RootFolderStoreID)
		Err.Clear()
		' When the IDs do not resolve, the folder is found by path: the global path first,
		' otherwise the configured list's strFolderPath.
		If objFolder Is Nothing Then
			If mVariables.strRootFolderPath = "" Then
				mVariables.strRootFolderPath = objConfigureList.strFolderPath
			End If
			If mVariables.strRootFolderPath <> "" Then
				On Error Resume Next
				objFolder = mRedemption.funcFolderFromPathRDO(mVariables.strRootFolderPath, False)
				Err.Clear()
			End If
		End If
		On Error GoTo L0
		If Not objFolder Is Nothing Then
			lngItemCount = objFolder.Items.Count

			If lngItemCount > 0 Then
				Dim objProgressDialog As New frmProgressDialog2

				On Error Resume Next
				' The bar runs from 0 to the total item count, but only supported items advance
				' it, so it may stop short of the maximum.
				objProgressDialog.pb.Maximum = lngItemCount
				objProgressDialog.pb.Minimum = 0
				objProgressDialog.Show()
				For Each objItem In objFolder.Items
					' The flag is checked before each item; once set, the remaining items are
					' skipped.
					If mVariables.blnSkipBatchProcessing Then
						Exit For
					End If
					If IsSupportedOutlookItem(objItem) Then
						System.Windows.Forms.Application.DoEvents()
						lngProcessedItems += 1
						On Error Resume Next
						objProgressDialog.pb.Value = CInt(lngProcessedItems)
						' [X] and [Y] become the processed count and the total, so with 3 of 10
						' done the label shows 3 and 10.
						objProgressDialog.lblProgress.Text = Replace(Replace(LANG_CHECKING_UNPROCESSED_ITEM, "[X]", CStr(lngProcessedItems)), "[Y]", CStr(lngItemCount))

						' The label switches to the publishing phrase only when ToSharePoint
						' returns True.
						If ToSharePoint(objItem, , intSkipProcessedItem, True, mVariables.RootFolderStoreID, objItem.EntryID) Then
							objProgressDialog.lblProgress.Text = Replace(Replace(LANG_PUBLISHING_ITEM, "[X]", CStr(lngProcessedItems)), "[Y]", CStr(lngItemCount))
						End If
					End If
				Next
				On Error Resume Next
				objProgressDialog.Close()
				objProgressDialog = Nothing
				Err.Clear()

				If lngProcessedItems > 0 Then
					subSendMessage(mVariables.enActionMode.BATCH_FINISH_NO_NOTICE)
				End If
			End If
		End If
		objFolder = Nothing
		Exit Sub
L0:
		subGlobalErrorHandler(Err, Erl(), "App.PublishWholeFolder", "")
	End Sub

	''' <summary>
	''' Matching is by substring on the upper-cased message class, so a derived class such as
	''' "IPM.Note.SMIME" also counts as supported.
	''' </summary>
	Public Function IsSupportedOutlookItem(ByVal ouiItem As Object) As Boolean
		On Error GoTo L0
		Dim blnSupportedItem As Boolean = False
		Dim MClass As String = ""

		MClass = UCase(ouiItem.MessageClass)

		If InStr(MClass, "IPM.NOTE") > 0 Or InStr(MClass, "IPM.ACTIVITY") > 0 Or InStr(MClass, "IPM.APPOINTMENT") > 0 _
				Or InStr(MClass, "IPM.TASK") > 0 Or InStr(MClass, "IPM.CONTACT") > 0 Or InStr(MClass, "IPM.POST") > 0 _
				Or InStr(MClass, "IPM.SCHEDULE.MEETING.REQUEST") > 0 Then
			blnSupportedItem = True
		End If

		Return blnSupportedItem
L0:
		subGlobalErrorHandler(Err, Erl(), "App.IsSupportedOutlookItem", "")
	End Function

	''' <summary>
	''' A message that cannot be fetched by its IDs is skipped without any message; whether to open
	''' in the browser comes from the team settings.
	''' </summary>
	Public Sub CreateUpdateItemToSharePoint(ByVal StoreID As String, ByVal EntryID As String)
		On Error GoTo L0

		Dim ouiItem As Object = Nothing
		Dim blnInOpenFormReader As Boolean
		On Error Resume Next
		ouiItem = objRdoSession.GetMessageFromID(EntryID, StoreID)
		Err.Clear()

		blnInOpenFormReader = False
		blnInOpenFormReader = objTeamSettings.OpenPublishedItemInWebBrowser

		If Not ouiItem Is Nothing Then
			ToSharePoint(ouiItem, blnInOpenFormReader, , , StoreID, EntryID)
		End If
		ouiItem = Nothing

		Exit Sub
L0:
		subGlobalErrorHandler(Err, Erl(), "CreateUpdateItemToSharePoint", "")
	End Sub

	''' <summary>
	''' True only when the item carries a SharePoint item ID and its stored site and list equal the
	''' configured ones, ignoring case, so "Tasks" matches "tasks".
	''' </summary>
	Public Function IsToUpdatePublishedItemConfirmsToAppliedConfiguredList(ByVal objItem As Object, ByVal objConfiguredList As cConfiguredList) As Boolean
		On Error GoTo L0
		Dim strSPItemID As String
		Dim strSPSiteURL As String
		Dim strSPListName As String
		Dim blnUpdateToSameLocation As Boolean = False
		On Error GoTo L0

		strSPItemID = CStr(mRedemption.GetFieldValueFromItemRDO(objItem, "SharePointItemID", VariantType.String, False))
		strSPSiteURL = CStr(mRedemption.GetFieldValueFromItemRDO(objItem, "SharePointSite", VariantType.String, False))
		strSPListName = CStr(mRedemption.GetFieldValueFromItemRDO(objItem, "SharePointList", VariantType.String, False))


		If strSPItemID <> "" Then
			If LCase(objConfiguredList.ListSiteURL) = LCase(strSPSiteURL) And _
					LCase(objConfiguredList.ListName) = LCase(strSPListName) Then
				blnUpdateToSameLocation = True
			End If
		End If
		Return blnUpdateToSameLocation

L0:
		subGlobalErrorHandler(Err, Erl(), "mMain.IsToUpdatePublishedItemConfirmsToAppliedConfiguredList", "")
	End Function
	''' <summary>
	''' Publishes one item. It returns False when an already published item is skipped or
	''' republishing is refused, and True once processing finishes. Success is reported through a
	''' temp file whose path is sent with an action code.
	''' </summary>
	Public Function ToSharePoint(ByVal ouiItem As Object, Optional ByVal blnOpenInBrowser As Boolean = False, Optional ByVal intSkipProcessedItem As Integer = 0, Optional ByVal blnBatchMode As Boolean = False, Optional ByVal StoreID As String = "", Optional ByVal EntryID As String = "") As Boolean
		On Error GoTo L5
		Dim MyItem As cData
		Dim SharePointItemID As Integer = 0
		Dim TmpID As Integer
		Dim blnIsMailItem As Boolean = False
		Dim strItemSubject As String = ""
		Dim MClass As String = ""
		Dim blnModeUpdated As Boolean

		If Not ouiItem Is Nothing Then

			MClass = UCase(ouiItem.MessageClass)

			If InStr(MClass, "IPM.NOTE") Or InStr(MClass, "IPM.POST") > 0 Then
				blnIsMailItem = True

			End If

			On Error Resume Next
			' The subject is wrapped as " 'subject' " for insertion into messages; a missing
			' subject leaves it empty.
			strItemSubject = ouiItem.Subject
			If strItemSubject <> "" Then
				strItemSubject = " '" & strItemSubject & "' "
			End If
			Err.Clear()

			On Error GoTo L5

			MyItem = New cData
			' A positive value from FromItem means the item was already published under that
			' SharePoint ID.
			SharePointItemID = MyItem.FromItem(ouiItem)
			TmpID = 0

			If SharePointItemID > 0 Then
				If intSkipProcessedItem Then
					Return False
				End If

				' Published to another list: either refused with a message, or treated as new by
				' resetting the ID and jumping to the create path at L2.
				If IsToUpdatePublishedItemConfirmsToAppliedConfiguredList(ouiItem, objSelectedConfigureList) = False Then
					If objTeamSettings.intDontAllowRepublish Then
						'ShowMessage
						subSendMessage(Replace(LANG_ITEM_ALREADY_PUBLISHED_EARLIER, "[X]", strItemSubject))
						Exit Function
					Else
						SharePointItemID = 0
						GoTo L2
					End If
				Else
					blnModeUpdated = False
					TmpID = MyItem.ToSharePoint(mSharePoint.SharePointActionMode.UpdateListItem, SharePointItemID, blnIsMailItem)

					' When the update returns a new positive ID, that ID is adopted and the
					' batch-update message is used.
					If TmpID > 0 And TmpID <> SharePointItemID Then
						SharePointItemID = TmpID
						blnModeUpdated = True
					End If
				End If
			Else
L2:
				TmpID = MyItem.ToSharePoint(mVariables.enActionMode.SF_TO_SHAREPOINT, SharePointItemID, blnIsMailItem)
				If TmpID > 0 Then
					blnModeUpdated = True
				End If
			End If
			On Error GoTo L5
			' On the create path the new ID from TmpID becomes the reported ID; zero means nothing
			' was created and no message is sent.
			If SharePointItemID = 0 Then
				SharePointItemID = TmpID
			End If
			If SharePointItemID > 0 Then
				If blnModeUpdated Then
					Dim tmpFileName As String = mFileHandling.GetTempFullFilePath()
					Dim strDataToSend As String = ""
					' The file holds entry|store|spID|key|common|type|open|batch|, with each
					' Boolean written as -1 or 0.
					strDataToSend = EntryID & "|" & StoreID & "|" & CStr(SharePointItemID) & "|" & SelectedKey & "|" & CStr(CInt(blnCommonList)) & "|" & CStr(intOutlookItemType) & "|" & CStr(CInt(blnOpenInBrowser)) & "|" & CStr(CInt(blnBatchMode)) & "|"
					My.Computer.FileSystem.WriteAllText(tmpFileName, strDataToSend, False)
					subSendMessage(mVariables.enActionMode.BATCH_UPDATE_SUCCESS & "|" & tmpFileName & "|")

				Else
					Dim tmpFileName As String = mFileHandling.GetTempFullFilePath()
					Dim strDataToSend As String = ""

					' This file has the same fields without the open-in-browser flag; it is also
					' sent when an update keeps the same ID.
					strDataToSend = EntryID & "|" & StoreID & "|" & CStr(SharePointItemID) & "|" & SelectedKey & "|" & CStr(CInt(blnCommonList)) & "|" & CStr(intOutlookItemType) & "|" & CStr(CInt(blnBatchMode)) & "|"
					My.Computer.FileSystem.WriteAllText(tmpFileName, strDataToSend, False)
					subSendMessage(mVariables.enActionMode.UPDATE_SUCCESS & "|" & tmpFileName & "|")
				End If
			End If
		End If
		Return True
L5:
		subGlobalErrorHandler(Err, Erl(), "ToSharePoint", "")
	End Function
End Module
