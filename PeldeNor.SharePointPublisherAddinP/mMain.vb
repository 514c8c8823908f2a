' Runs the Outlook side of the add-in. It starts up and shuts down the session, builds folder
' monitors from the team settings, and turns user commands into pipe-delimited parameter strings.
' Every publish, update, delete and mapping request goes out through subExecute to the
' SharePointPublisherProcessP process rather than being handled here. State lives in globals from
' the imported helper modules, such as objTeamSettings, colFolderMonitors, oua, blnEval and
' blnValidSession. subMain has to run first, because it loads the settings, user and license that
' the other procedures read. The confirmations, untagging and credential clearing work directly on
' Outlook items and the current user's registry.
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports PeldeNor.SharePointPublisherHelperP
Imports PeldeNor.SharePointPublisherHelperP.mAddin
Imports PeldeNor.SharePointPublisherHelperP.mCommonCodes
Imports PeldeNor.SharePointPublisherHelperP.mFileHandling
Imports PeldeNor.SharePointPublisherHelperP.mOutlookCode
Imports PeldeNor.SharePointPublisherHelperP.mRedemption
Imports PeldeNor.SharePointPublisherHelperP.mRegistry
Imports PeldeNor.SharePointPublisherHelperP.mVariables
Public Module mMain

    ''' <summary>
    ''' Created hidden in subMain and set to Nothing in subEndClientAddin; it is not disposed here.
    ''' </summary>
    Public fPopupMessage As frmPopupMessage


    ''' <summary>
    ''' Tears down in reverse order of startup: monitors first, then forms, then the RDO session and
    ''' COM references, and the Redemption library last. Resume Next makes sure every step runs even
    ''' if an earlier one throws, so a partly started session can still be shut down.
    ''' </summary>
    Public Sub subEndClientAddin()
        On Error Resume Next

        ' Drops each monitor's Items reference before the collection is cleared and released.
        Call StopAutomatedMonitoring()

        If Not colFolderMonitors Is Nothing Then
            colFolderMonitors.Clear()
        End If

        colFolderMonitors = Nothing

        ' The silent form is closed and disposed only if it exists, because subMain never creates
        ' it.
        If Not fSilentForm Is Nothing Then
            fSilentForm.Close()
            fSilentForm.Dispose()
            fSilentForm = Nothing
        End If

        fPopupMessage = Nothing

        ' The RDO session is closed before the namespace and application objects it was opened
        ' alongside are released.
        Call subShutdownRdoSession()

        Call ReleaseCOM(ounCurrNameSpace)
        ounCurrNameSpace = Nothing

        Call ReleaseCOM(oua)
        oua = Nothing

        RedemptionLoaded = Nothing

        ' The library is shut down only after every object from it has been released above.
        Call subShutdownRedemption()

        Err.Clear()
    End Sub

    ''' <summary>
    ''' Startup order matters: the bitness flag, Redemption and the RDO session have to exist before
    ''' the current user and fields are read. The settings have to be loaded before subGetLicense
    ''' and the blnEval checks that use them. If any step fails, control jumps to the global handler
    ''' and the later steps, including the ribbon refresh, are skipped.
    ''' </summary>
    Public Sub subMain()
        On Error GoTo ErrorHandler

        ' Set before anything else so that the later subMonitorFolders call sees a valid session.
        ' ReadValidSession can override it later from the registry.
        blnValidSession = True

        blnAddinMode = True

        ' Stored before funcStartRedemption runs, so that call and the later ones can read it.
        mRedemption.Bit64App = IsOutlook64Bit()


        ' Kept hidden until a message needs to be shown.
        fPopupMessage = New frmPopupMessage
        fPopupMessage.Visible = False

        If Not fSilentForm Is Nothing Then
            fSilentForm.Hide()
        End If

        Call funcStartRedemption()

        Call StartRdoSession()

        Call GetOutlookCurrentUser()

        Call LoadSupportFields()

        ' False is passed through to ReadSettings. This populates the configured lists and the
        ' monitor settings used by every procedure below.
        Call objTeamSettings.ReadSettings(False)

        Call subGetLicense()

        ' Auto-update, folder monitoring and the catch-up publish of pending items run only when
        ' blnEval is True. Without a license the add-in loads, but none of these start.
        If blnEval = True Then
            ' A non-zero intAutoUpdate switches on the silent form's update timer.
            If objTeamSettings.intAutoUpdate <> 0 Then
                fSilentForm.timerUpdateCheck.Enabled = True
            End If

            If objTeamSettings.objMonitoredFolderSettingsList.dicList.Count > 0 Then
                Call subMonitorFolders()
            End If
            Call frmAuto.subPublishUnprocessedItemsAtStartup()
        End If


        ' Runs whatever the license state is, so the controls reflect the folder that is current
        ' at startup.
        Call RefreshRibbonControls()

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "Addin.subMain", "")
    End Sub

    ''' <summary>
    ''' Asks the add-in instance to reload its folder-dependent controls. If there is no instance
    ''' yet, or the call fails, it does nothing, because errors are ignored.
    ''' </summary>
    Public Sub RefreshRibbonControls()
        On Error Resume Next

        If Not objAddinInstance Is Nothing Then
            Call objAddinInstance.Reload_Folder_Switch()
        End If
    End Sub

    ''' <summary>
    ''' Picks the shared list set from the folder's default item type. Mail and post folders share
    ''' the mail set. Appointment, task, journal and contact folders each get their own set. Any
    ''' other type, a missing folder or unloaded settings gives Nothing.
    ''' </summary>
    Public Function GetCommonConfiguredListsForThisOutlook(oufFolder As Outlook.MAPIFolder) As cConfiguredLists
        On Error GoTo ErrorHandler

        If oufFolder Is Nothing Then Exit Function
        If objTeamSettings Is Nothing Then Exit Function

        Dim objList As cConfiguredLists = Nothing

        Select Case oufFolder.DefaultItemType
            Case Outlook.OlItemType.olMailItem, Outlook.OlItemType.olPostItem
                objList = objTeamSettings.objConfiguredListsMail
            Case Outlook.OlItemType.olAppointmentItem
                objList = objTeamSettings.objConfiguredListsAppointment
            Case Outlook.OlItemType.olTaskItem
                objList = objTeamSettings.objConfiguredListsTask
            Case Outlook.OlItemType.olJournalItem
                objList = objTeamSettings.objConfiguredListsJournal
            Case Outlook.OlItemType.olContactItem
                objList = objTeamSettings.objConfiguredListsContact
        End Select

        Return objList

        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "Main.GetCommonConfiguredListsForThisOutlook", "")
    End Function

    ''' <summary>
    ''' Rebuilds monitoring after the settings change. It releases the current monitors in the same
    ''' way as shutdown, then creates new ones only if monitored folders are configured. With none
    ''' configured, colFolderMonitors is left as Nothing.
    ''' </summary>
    Public Sub RefreshMonitorMailFolders()
        On Error GoTo ErrorHandler

        Call StopAutomatedMonitoring()

        If Not colFolderMonitors Is Nothing Then
            colFolderMonitors.Clear()
        End If

        colFolderMonitors = Nothing

        If objTeamSettings.objMonitoredFolderSettingsList.dicList.Count > 0 Then
            Call subMonitorFolders()
        End If

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "mMain.RefreshMonitorMailFolders", "")
    End Sub

    ''' <summary>
    ''' Only drops each monitor's ouiMailItems reference. Setting the loop variable to Nothing does
    ''' not remove anything from the collection, so callers clear colFolderMonitors themselves
    ''' afterwards.
    ''' </summary>
    Public Sub StopAutomatedMonitoring()
        On Error GoTo ErrorHandler

        'Kill any current monitoring
        If Not colFolderMonitors Is Nothing Then
            If colFolderMonitors.Count > 0 Then
                Dim objMonitor As cMonitorFolder
                For Each objMonitor In colFolderMonitors
                    objMonitor.ouiMailItems = Nothing
                    objMonitor = Nothing
                Next
            End If
        End If

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "mMain.StopAutomatedMonitoring", "")
    End Sub

    ''' <summary>
    ''' Creates a fresh collection and adds one monitor for each active monitored-folder entry whose
    ''' path still resolves to a folder. Entries with Active = 0 and paths that no longer resolve
    ''' are skipped silently. If an error occurs, the handler resumes at Cleanup, so later entries
    ''' are not processed, but the monitors already added stay in the collection.
    ''' </summary>
    Public Sub subMonitorFolders()
        On Error GoTo ErrorHandler
        Dim ouiTargetFolder As Outlook.MAPIFolder
        Dim objMonitorFolderData As cMonitoredFolderData

        If blnValidSession = True Then
            ' Replaced even when no folders are configured, so later code finds an empty
            ' collection rather than Nothing.
            colFolderMonitors = New Microsoft.VisualBasic.Collection
            If objTeamSettings.objMonitoredFolderSettingsList.dicList.Count > 0 Then
                For Each objMonitorFolderData In objTeamSettings.objMonitoredFolderSettingsList.dicList.Values
                    If objMonitorFolderData.Active = 0 Then GoTo CheckNextFolder
                    ' False is passed through; an unresolved path leaves ouiTargetFolder as
                    ' Nothing and the entry is skipped below.
                    ouiTargetFolder = mOutlookCode.funcFolderFromPath(objMonitorFolderData.FolderPath, False)
                    If Not ouiTargetFolder Is Nothing Then
                        Call SetupFolderMonitoring(ouiTargetFolder, objMonitorFolderData)
                    End If
CheckNextFolder:
                Next
            End If
        End If

Cleanup:
        ouiTargetFolder = Nothing
        objMonitorFolderData = Nothing

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "mMain.subMonitorFolders", "")
        Resume Cleanup
    End Sub

    ''' <summary>
    ''' Returns True when the caption contains the prefix "Common List - " anywhere in it. For
    ''' example, "Common List - Tickets" gives True and "Tickets" gives False.
    ''' </summary>
    Public Function IsCommonList(strListCaption As String) As Boolean
        Dim blnCommonList As Boolean
        If InStr(strListCaption, "Common List - ") > 0 Then blnCommonList = True
        Return blnCommonList
    End Function

    ''' <summary>
    ''' Returns True only when the folder, the settings entry, its configured list and a non-empty
    ''' SharePointList are all present. colFolderMonitors must already exist, as subMonitorFolders
    ''' ensures, and is keyed by folder path. A second entry for a path already in the collection is
    ''' not added, but the function still returns True.
    ''' </summary>
    Public Function SetupFolderMonitoring(oufFolder As Outlook.MAPIFolder, objMonitoredFolderData As cMonitoredFolderData) As Boolean
        On Error GoTo ErrorHandler
        Dim strFolderPath As String
        Dim objMonitor As cMonitorFolder
        Dim objConfiguredList As cConfiguredList


        If Not oufFolder Is Nothing Then
            If Not objMonitoredFolderData Is Nothing Then

                'Common Lists
                objConfiguredList = objMonitoredFolderData.objConfiguredList

                If Not objConfiguredList Is Nothing Then
                    If objMonitoredFolderData.SharePointList <> "" Then
                        strFolderPath = oufFolder.FolderPath
                        objMonitor = New cMonitorFolder
                        With objMonitor
                            ' The list caption decides how the key is built: a common list applies
                            ' to every folder of a type, while the other kind is tied to this
                            ' folder.
                            .blnCommonList = IsCommonList(objMonitoredFolderData.SharePointList)

                            If .blnCommonList = False Then
                                ' The folder-specific key adds the folder's EntryID to site and
                                ' list, so one list mapped from two folders gives two different
                                ' keys.
                                .strKey = GetKeyNameFolder(oufFolder.EntryID, objConfiguredList.ListSiteURL, objConfiguredList.ListName)
                            Else
                                .strKey = GetKeyName(objConfiguredList.ListSiteURL, objConfiguredList.ListName)
                            End If

                            ' The monitor keeps a reference to the folder's Items collection;
                            ' StopAutomatedMonitoring drops it later.
                            .ouiMailItems = oufFolder.Items
                        End With

                        ' The Contains check keeps a second settings entry for the same path from
                        ' raising a duplicate-key error; the first monitor wins.
                        If Not colFolderMonitors.Contains(strFolderPath) Then
                            colFolderMonitors.Add(objMonitor, strFolderPath)
                        End If

                        SetupFolderMonitoring = True
                    End If
                End If
            End If
        End If

Cleanup:
        objMonitor = Nothing
        objConfiguredList = Nothing

        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "mMain.SetupFolderMonitoring", "")
    End Function

    ''' <summary>
    ''' Sends a publish request for one of three kinds of input. A folder object makes the whole
    ''' folder a folder-publish request, with code 3. A Selection sends every item not yet published
    ''' as a single item-publish request, with code 0. A single item is published or updated on its
    ''' own. Items that already carry a SharePointItemID are handed to
    ''' UpdateExistingItemInSharePoint instead. Report and note items are never sent.
    ''' </summary>
    Public Sub subPublishItems(oufFolder As Outlook.MAPIFolder, ConfiguredListKey As String, objSelections As Object, blnCommonListMode As Boolean, Optional blnSkipProcessedItem As Boolean = False)
        On Error GoTo ErrorHandler
        Dim strItemID As String
        Dim strSubmitParameters As String
        Dim strItemsToPublish As String
        Dim blnTakeFirstItemOnly As Boolean
        Dim strFolderPath As String
        Dim objFolderType As Outlook.OlItemType

        If objSelections Is Nothing Then
            GoTo Cleanup
        End If

        strItemID = ""
        strSubmitParameters = ""
        strItemsToPublish = ""
        strFolderPath = ""

        ' Read before the branches. Passing Nothing for oufFolder fails here and goes to the error
        ' handler.
        objFolderType = oufFolder.DefaultItemType

        strFolderPath = oufFolder.FolderPath

        If TypeOf objSelections Is Outlook.MAPIFolder Then 'No need to query to see if items exist in SharePoint
            If Not oufFolder Is Nothing Then
                Dim msgResult As MsgBoxResult = MsgBoxResult.Yes
                ' The confirmation is shown only when intPromptFolderPublish is non-zero;
                ' otherwise msgResult keeps its default of Yes and the folder is published
                ' straight away.
                If objTeamSettings.intPromptFolderPublish <> 0 Then
                    msgResult = MsgBox(Replace(LANG_CONFIRMATION_FOLDER_PUBLISHING, "[X]", oufFolder.Name), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "PeldeNor SharePoint Publisher (Personal) Addin")
                End If

                If msgResult = MsgBoxResult.Yes Then
                    ' Layout of the fields: code|user|email|path|store|folderEntryID|(no item
                    ' IDs)|listKey|common|(empty)|skipProcessed|itemType|. Math.Abs turns VB's
                    ' True (-1) into 1, so a True flag is sent as 1 and False as 0.
                    strSubmitParameters = "3" & "|" & EncodeValue(OutlookCurrentUserName) & "|" & EncodeValue(OutlookCurrentUserEmail)
                    strSubmitParameters = strSubmitParameters & "|" & strFolderPath & "|" & oufFolder.StoreID & "|" & oufFolder.EntryID & "|" & "|" & ConfiguredListKey & "|" & Math.Abs(CInt(blnCommonListMode)) & "||" & Math.Abs(CInt(blnSkipProcessedItem)) & "|" & CInt(objFolderType) & "|"
                    ' Every space becomes "*" so the string contains no spaces when it is passed
                    ' on. For example, a folder path ending in "My Folder" is sent as "My*Folder";
                    ' the user name and email are encoded first.
                    strSubmitParameters = Replace(strSubmitParameters, " ", "*")

                    Call subExecute("SharePointPublisherProcessP", strSubmitParameters)
                End If

            End If
        Else
            If TypeOf objSelections Is Outlook.Selection Then
                If Not objSelections Is Nothing Then
                    'Build array of selected entries

                    blnTakeFirstItemOnly = True

                    Dim objCurrentItem As Object
                    For Each objCurrentItem In objSelections
                        ' Report and note items are left out: they are neither published nor
                        ' updated.
                        If Not TypeOf objCurrentItem Is Outlook.ReportItem And Not TypeOf objCurrentItem Is Outlook.NoteItem Then
                            ' An empty SharePointItemID marks an item that has not been published
                            ' yet.
                            strItemID = CStr(GetFieldValueFromItem(objCurrentItem, "SharePointItemID", VariantType.String, False))
                            If strItemID = "" Then
                                If strItemsToPublish = "" Then
                                    strItemsToPublish = objCurrentItem.EntryID
                                Else
                                    ' Entry IDs are joined with a newline. Three new items give
                                    ' "id1", newline, "id2", newline, "id3", all sent in the
                                    ' item-ID field of a single request.
                                    strItemsToPublish = strItemsToPublish & vbNewLine & objCurrentItem.EntryID
                                End If

                            Else
                                ' In a multi-item selection, already published items are updated
                                ' only when intAllowUpdateToExistingSharePointItem is non-zero;
                                ' otherwise they are skipped.
                                If objTeamSettings.intAllowUpdateToExistingSharePointItem <> 0 Then
                                    Call UpdateExistingItemInSharePoint(objCurrentItem, ConfiguredListKey, blnCommonListMode)

                                End If
                            End If
                        End If
                    Next

                End If
            ElseIf TypeOf objSelections Is Outlook.ReportItem OrElse TypeOf objSelections Is Outlook.NoteItem Then 'Reporter Item or note item
            Else
                ' A lone item follows the same published/unpublished test. Unlike the Selection
                ' branch, an already published item here is always updated, whatever
                ' intAllowUpdateToExistingSharePointItem says.
                strItemID = CStr(GetFieldValueFromItem(objSelections, "SharePointItemID", VariantType.String, False))
                If strItemID = "" Then
                    blnTakeFirstItemOnly = True
                    ' From here on, errors are ignored for the rest of the procedure.
                    On Error Resume Next
                    strItemsToPublish = objSelections.EntryID
                    ' A new item that has never been saved has no EntryID yet. Saving it gives it
                    ' one so that the separate process can find it.
                    If strItemsToPublish = "" Then
                        On Error Resume Next
                        objSelections.save()
                        strItemsToPublish = objSelections.EntryID
                        Err.Clear()
                    End If
                Else
                    Call UpdateExistingItemInSharePoint(objSelections, ConfiguredListKey, blnCommonListMode)

                End If
            End If
            ' Sent only when at least one item ID was collected. A selection of items that are all
            ' already published sends nothing from here.
            If blnTakeFirstItemOnly = True And strItemsToPublish <> "" Then
                strSubmitParameters = "0" & "|" & EncodeValue(OutlookCurrentUserName) & "|" & EncodeValue(OutlookCurrentUserEmail)
                ' Item layout: code 0, the folder fields, the newline-joined entry IDs, list key
                ' and common flag. Two empty fields follow, then the item type. The skip-processed
                ' flag is not sent in this mode.
                strSubmitParameters = strSubmitParameters & "|" & strFolderPath & "|" & oufFolder.StoreID & "|" & oufFolder.EntryID & "|" & strItemsToPublish & "|" & ConfiguredListKey & "|" & Math.Abs(CInt(blnCommonListMode)) & "|||" & CInt(objFolderType) & "|"
                strSubmitParameters = Replace(strSubmitParameters, " ", "*")

                Call subExecute("SharePointPublisherProcessP", strSubmitParameters)
            End If
        End If
        Exit Sub
Cleanup:
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "mMain.subPublishItems", "")
    End Sub

    ''' <summary>
    ''' Sends an update request, with code 1, for an item already in SharePoint. The item's parent
    ''' folder supplies the path, store and folder IDs. Nothing is sent when the parent cannot be
    ''' read or the list key is empty, which is what GetSavedConfiguredKeyFromPublishedItem returns
    ''' when no configured list matches.
    ''' </summary>
    Public Sub UpdateExistingItemInSharePoint(ObjItem As Object, strConfiguredListKey As String, blnCommonListMode As Boolean)
        On Error GoTo ErrorHandler

        Dim strSubmitParameters As String
        Dim oufFolder As Outlook.MAPIFolder

        If ObjItem Is Nothing Then
            GoTo Cleanup
        End If

        ' Errors are ignored from here to the end, so a failure while building or submitting the
        ' request is dropped silently.
        On Error Resume Next
        oufFolder = ObjItem.Parent

        Err.Clear()

        If Not oufFolder Is Nothing Then
            If strConfiguredListKey <> "" Then
                Dim strFolderName As String = ""
                strFolderName = oufFolder.FolderPath

                strSubmitParameters = "1" & "|" & EncodeValue(OutlookCurrentUserName) & "|" & EncodeValue(OutlookCurrentUserEmail)
                ' Layout: 1|user|email|path|store|folderEntryID|itemEntryID|listKey|common|. For
                ' example, blnCommonListMode = True is sent as 1.
                strSubmitParameters = strSubmitParameters & "|" & strFolderName & "|" & oufFolder.StoreID & "|" & oufFolder.EntryID & "|" & ObjItem.EntryID & "|" & strConfiguredListKey & "|" & Math.Abs(CInt(blnCommonListMode)) & "|"
                strSubmitParameters = Replace(strSubmitParameters, " ", "*")


                Call subExecute("SharePointPublisherProcessP", strSubmitParameters)
            End If
        End If

Cleanup:
        oufFolder = Nothing

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "mMain.UpdateExistingItemInSharePoint", "")
    End Sub

    ''' <summary>
    ''' Asks the separate process to open its mapping dialog for the active explorer's current
    ''' folder. With blnFolderMapping True, the folder path is included. Otherwise the path field is
    ''' left empty ("||"), and the receiver gets only the store and entry IDs. Nothing is sent if
    ''' there is no explorer or current folder.
    ''' </summary>
    Public Sub subShowMappingDialog(Optional blnFolderMapping As Boolean = False)
        On Error GoTo ErrorHandler
        Dim strSubmitParameters As String
        Dim oufCurrFolder As Outlook.MAPIFolder = Nothing
        Dim expCurr As Outlook.Explorer = Nothing

        On Error Resume Next
        expCurr = oua.ActiveExplorer()
        If Not expCurr Is Nothing Then
            On Error Resume Next
            oufCurrFolder = expCurr.CurrentFolder
            If Not oufCurrFolder Is Nothing Then
                strSubmitParameters = "MappingMode" & "|" & EncodeValue(OutlookCurrentUserName) & "|" & EncodeValue(OutlookCurrentUserEmail)
                If blnFolderMapping = True Then
                    strSubmitParameters = strSubmitParameters & "|" & oufCurrFolder.FolderPath & "|" & oufCurrFolder.StoreID & "|" & oufCurrFolder.EntryID & "|"
                Else
                    strSubmitParameters = strSubmitParameters & "||" & oufCurrFolder.StoreID & "|" & oufCurrFolder.EntryID & "|"
                End If

                strSubmitParameters = Replace(strSubmitParameters, " ", "*")

                Call subExecute("SharePointPublisherProcessP", strSubmitParameters)
            End If
        End If

        Err.Clear()
        ' The explorer is released explicitly only when intOutlookVersion is above 14; on older
        ' versions the reference is simply dropped.
        If intOutlookVersion > 14 Then
            Call ReleaseCOM(expCurr)
        End If

        expCurr = Nothing
        oufCurrFolder = Nothing

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "mMain.subShowMappingDialog", "")
    End Sub

    ''' <summary>
    ''' Without a license (blnEval False) the license dialog opens instead of the automation dialog.
    ''' </summary>
    Public Sub subShowAutomationDialog()
        On Error GoTo ErrorHandler
        If blnEval = False Then
            Call subLicenseInformation()
            Exit Sub
        End If

        Dim fform As New frmAuto
        fform.ShowDialog()
        fform.Dispose()
        fform = Nothing

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "mMain.subShowAutomationDialog", "")
    End Sub


    ''' <summary>
    ''' Re-publishes the selected item to the list it was published to before. The saved key and
    ''' common flag are looked up first. Because the item already has a SharePointItemID,
    ''' subPublishItems sends it to UpdateExistingItemInSharePoint. If no configured list matches,
    ''' the key is empty and nothing is sent.
    ''' </summary>
    Public Sub UpdatePublishedItemToSharePoint()
        On Error GoTo ErrorHandler
        Dim ouiSelected As Object = Nothing
        Dim strConfigureListKey As String

        ouiSelected = GetSelectedOutlookItem(False)
        Dim oufFolder As Outlook.MAPIFolder
        Dim blnCommonList As Boolean

        If Not ouiSelected Is Nothing Then
            ' The parent is read by late binding; a failure goes to the error handler.
            oufFolder = ouiSelected.Parent
            If Not oufFolder Is Nothing Then
                strConfigureListKey = GetSavedConfiguredKeyFromPublishedItem(ouiSelected, blnCommonList)
                Call subPublishItems(oufFolder, strConfigureListKey, ouiSelected, blnCommonList)
            End If

            oufFolder = Nothing
        End If

        ouiSelected = Nothing

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "Main.UpdatePublishedItemToSharePoint", "")
    End Sub


    ''' <summary>
    ''' Finds which configured list a published item belongs to, checking common lists first and
    ''' folder-specific lists second. Keys are compared with LCase, so case does not matter.
    ''' blnCommonList is written only when a match is found; with no match it keeps the caller's
    ''' value and no key is returned. Callers should reset it themselves.
    ''' </summary>
    Public Function GetSavedConfiguredKeyFromPublishedItem(ObjItem As Object, ByRef blnCommonList As Boolean) As String
        On Error GoTo ErrorHandler

        Dim col As cConfiguredLists
        Dim objList As cConfiguredList
        Dim objConfiguredLists As cConfiguredLists

        If ObjItem Is Nothing Then
            GoTo Cleanup
        End If

        ' This Resume Next stays in force for the rest of the function, so a failed lookup ends in
        ' no match rather than in the error handler.
        On Error Resume Next
        Dim oufFolder As Outlook.MAPIFolder = ObjItem.Parent
        Dim strDefaultKey As String
        Dim strKeyName As String
        Err.Clear()

        If oufFolder Is Nothing Then
            GoTo Cleanup
        Else
            ' The first pass uses the site-and-list key, the form common lists are keyed by.
            strDefaultKey = GetConfiguredKeyFromPublishedItem(ObjItem, False)
            Dim blnKeyFound As Boolean
            col = GetCommonConfiguredListsForThisOutlook(oufFolder)
            ' If the folder type has no common list set, col is Nothing and this line fails; with
            ' errors ignored, execution simply carries on.
            If col.DicList.Count > 0 Then
                For Each objList In col.DicList.Values
                    If Not objList Is Nothing Then
                        strKeyName = GetKeyName(objList.ListSiteURL, objList.ListName)
                        If LCase(strKeyName) = LCase(strDefaultKey) Then
                            blnKeyFound = True
                            blnCommonList = True
                        End If

                        objList = Nothing
                    End If
                Next
                col = Nothing
            End If


            ' The second pass rebuilds the item's key with its folder EntryID and compares it with
            ' each folder-specific list's key built from that list's EntryID.
            If blnKeyFound = False Then
                strDefaultKey = GetConfiguredKeyFromPublishedItem(ObjItem, True)

                objConfiguredLists = objTeamSettings.GetConfiguredListsForFolder(oufFolder)

                ' An empty set stands in for a missing one so the count check below can run.
                If objConfiguredLists Is Nothing Then
                    objConfiguredLists = New cConfiguredLists
                End If

                If objConfiguredLists.DicList.Count > 0 Then
                    For Each objList In objConfiguredLists.DicList.Values
                        If Not objList Is Nothing Then
                            strKeyName = GetKeyNameFolder(objList.EntryID, objList.ListSiteURL, objList.ListName)
                            If LCase(strKeyName) = LCase(strDefaultKey) Then
                                blnKeyFound = True
                                blnCommonList = False
                            End If


                            objList = Nothing
                        End If
                    Next
                End If
                Err.Clear()
            End If


            ' Only a matched key is returned; an item tagged for a list that has since been
            ' removed from the settings gets no key.
            If blnKeyFound = False Then
                strDefaultKey = ""
            Else
                GetSavedConfiguredKeyFromPublishedItem = strDefaultKey
            End If

        End If

Cleanup:
        col = Nothing
        objList = Nothing
        objConfiguredLists = Nothing
        oufFolder = Nothing

        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "Toolbar.GetSavedConfiguredKeyFromPublishedItem", "")
    End Function

    ''' <summary>
    ''' Rebuilds an item's list key from its SharePointSite and SharePointList fields.
    ''' blnFolderSpecific adds the parent folder's EntryID, matching the keys used for
    ''' folder-specific lists. An item without a SharePointItemID, or without a readable parent,
    ''' gives an empty key.
    ''' </summary>
    Public Function GetConfiguredKeyFromPublishedItem(ObjItem As Object, Optional blnFolderSpecific As Boolean = False) As String
        On Error GoTo ErrorHandler

        Dim strItemID As String
        Dim strSite As String
        Dim strList As String
        Dim strKey As String = ""

        On Error Resume Next

        Dim oufFolder As Object
        oufFolder = ObjItem.Parent

        Err.Clear()

        If oufFolder Is Nothing Then
            GoTo Cleanup
        End If

        ' Error handling goes back to the handler once the parent has been found; the field reads
        ' that follow are expected to work.
        On Error GoTo ErrorHandler
        strItemID = CStr(GetFieldValueFromItem(ObjItem, "SharePointItemID", VariantType.String, False))
        strSite = CStr(GetFieldValueFromItem(ObjItem, "SharePointSite", VariantType.String, False))
        strList = CStr(GetFieldValueFromItem(ObjItem, "SharePointList", VariantType.String, False))
        If strItemID <> "" Then
            If blnFolderSpecific = False Then
                strKey = GetKeyName(strSite, strList)
            Else
                strKey = GetKeyNameFolder(oufFolder.EntryID, strSite, strList)
            End If
        End If
        GetConfiguredKeyFromPublishedItem = strKey

Cleanup:
        oufFolder = Nothing
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "mMain.GetConfiguredKeyFromPublishedItem", "")
    End Function


    ''' <summary>
    ''' Works out where the command came from. In an item window, the open item and its parent
    ''' folder are used. Otherwise the explorer's Selection and current folder are used. Both have
    ''' to be found before anything is passed to DeleteItemsFromSharePoint.
    ''' </summary>
    Public Sub DeleteItems_Ribbon()
        On Error GoTo ErrorHandler
        Dim strCallingWindowType As String
        Dim ExplorerOrInspector As Object
        Dim oufCurrFolder As Outlook.MAPIFolder
        Dim objActiveWindow As Object = Nothing
        Dim expCurr As Object = Nothing

        On Error Resume Next
        strCallingWindowType = TypeName(oua.ActiveWindow())
        Err.Clear()

        On Error GoTo ErrorHandler
        ' TypeName of the active window tells the two apart. If reading it failed and the name is
        ' empty, the explorer path is taken.
        If strCallingWindowType = "Inspector" Then
            On Error Resume Next
            objActiveWindow = oua.ActiveInspector()
            ExplorerOrInspector = objActiveWindow.CurrentItem
            Err.Clear()
            ' Read after Err.Clear, while Resume Next is still in force. If there is no current
            ' item, oufCurrFolder stays Nothing and the check below stops the call.
            oufCurrFolder = ExplorerOrInspector.Parent
        Else
            On Error Resume Next
            expCurr = oua.ActiveExplorer()
            ExplorerOrInspector = expCurr.Selection
            Err.Clear()
            oufCurrFolder = expCurr.CurrentFolder
        End If

        If (Not ExplorerOrInspector Is Nothing) And (Not oufCurrFolder Is Nothing) Then
            Call DeleteItemsFromSharePoint(oufFolder:=oufCurrFolder, objSelectedItems:=ExplorerOrInspector)
        End If

        ExplorerOrInspector = Nothing
        oufCurrFolder = Nothing
        If intOutlookVersion > 14 Then
            Call ReleaseCOM(objActiveWindow)
        End If
        objActiveWindow = Nothing
        If intOutlookVersion > 14 Then
            Call ReleaseCOM(expCurr)
        End If
        expCurr = Nothing
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "mMain.DeleteItems_Ribbon", "")
    End Sub


    ''' <summary>
    ''' Confirms with the user and then sends one delete request per published item. A Selection
    ''' shows its item count in the prompt. Items without a SharePointItemID are skipped, but any
    ''' open window for them is still closed. Any other object is treated as a single item, and only
    ''' that path refreshes the ribbon afterwards.
    ''' </summary>
    Public Sub DeleteItemsFromSharePoint(oufFolder As Outlook.MAPIFolder, objSelectedItems As Object)
        On Error GoTo ErrorHandler

        Dim msgResult As MsgBoxResult
        Dim objActiveItem As Object
        Dim strID As String
        Dim strConfigureListKey As String
        Dim blnCommonListMode As Boolean
        If TypeOf objSelectedItems Is Outlook.Selection Then
            If objSelectedItems Is Nothing Then
                GoTo Cleanup
            End If

            ' An empty selection shows no prompt and does nothing.
            If objSelectedItems.Count > 0 Then
                msgResult = MsgBox(LANG_CONFIRMATION_REMOVE_ITEMS_FROM_SHAREPOINT & " (" & objSelectedItems.Count & ")", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "PeldeNor SharePoint Publisher (Personal) Addin")

                If msgResult = MsgBoxResult.Yes Then
                    For Each objActiveItem In objSelectedItems
                        strID = CStr(GetFieldValueFromItem(objActiveItem, "SharePointItemID", VariantType.String, False))
                        If strID <> "" Then
                            ' Reset for each item because GetSavedConfiguredKeyFromPublishedItem
                            ' writes the flag only on a match; without the reset, a common-list
                            ' match on one item would carry over to the next.
                            blnCommonListMode = False
                            strConfigureListKey = GetSavedConfiguredKeyFromPublishedItem(objActiveItem, blnCommonListMode)
                            Call DeleteItemFromSharePoint(oufFolder, strID, objActiveItem.EntryID, strConfigureListKey, blnCommonListMode)
                        End If
                        ' Errors stay ignored for the rest of the loop, so one failed item does
                        ' not stop the others.
                        On Error Resume Next
                        ' Closes any open window for the item so it does not show stale SharePoint
                        ' data.
                        Call CloseInspector(objActiveItem.EntryID)
                    Next objActiveItem
                End If
            End If
        Else

            msgResult = MsgBox(LANG_CONFIRMATION_REMOVE_ITEM_FROM_SHAREPOINT, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "PeldeNor SharePoint Publisher (Personal) Addin")

            If msgResult = MsgBoxResult.Yes Then
                strID = CStr(GetFieldValueFromItem(objSelectedItems, "SharePointItemID", VariantType.String, False))
                If strID <> "" Then
                    strConfigureListKey = GetSavedConfiguredKeyFromPublishedItem(objSelectedItems, blnCommonListMode)
                    Call DeleteItemFromSharePoint(oufFolder, strID, objSelectedItems.EntryID, strConfigureListKey, blnCommonListMode)
                End If
                Call RefreshRibbonControls()
            End If
        End If
        Exit Sub
Cleanup:
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "Main.DeleteItemsFromSharePoint", "")
    End Sub

    ''' <summary>
    ''' Sends one delete request, with code 2. The last field is the SharePoint item ID, so the
    ''' receiver has both the Outlook entry and the SharePoint row. Layout:
    ''' 2|user|email|path|store|folderEntryID|itemEntryID|listKey|common|spID|.
    ''' </summary>
    Public Sub DeleteItemFromSharePoint(objFolder As Outlook.MAPIFolder, strID As String, strEntryID As String, strRegistryKey As String, blnCommonListMode As Boolean)
        On Error GoTo ErrorHandler
        Dim strSubmitParameters As String = ""
        Dim strFolderPath As String = ""

        strFolderPath = objFolder.FolderPath
        strSubmitParameters = "2" & "|" & EncodeValue(OutlookCurrentUserName) & "|" & EncodeValue(OutlookCurrentUserEmail)
        strSubmitParameters = strSubmitParameters & "|" & strFolderPath & "|" & objFolder.StoreID & "|" & objFolder.EntryID & "|" & strEntryID & "|" & strRegistryKey & "|" & Math.Abs(CInt(blnCommonListMode)) & "|" & strID & "|"
        strSubmitParameters = Replace(strSubmitParameters, " ", "*")

        Call subExecute("SharePointPublisherProcessP", strSubmitParameters)

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "mMain.DeleteItemFromSharePoint", "")
    End Sub

    ''' <summary>
    ''' Closes the first open item window whose item has this EntryID and throws away any unsaved
    ''' edits in it (olDiscard). If no window matches, nothing happens.
    ''' </summary>
    Public Sub CloseInspector(strItemEntryID As String)
        On Error GoTo ErrorHandler

        Dim objSubWindow As Outlook.Inspector
        If oua.Inspectors.Count > 0 Then
            For Each objSubWindow In oua.Inspectors
                If objSubWindow.CurrentItem.EntryID = strItemEntryID Then
                    objSubWindow.Close(Outlook.OlInspectorClose.olDiscard)
                    Exit For
                End If
            Next
        End If

Cleanup:
        objSubWindow = Nothing

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "Main.CloseInspector", "")
    End Sub

    ''' <summary>
    ''' Removes the SharePoint tagging from the selected items without touching SharePoint itself.
    ''' Each confirmed item that has a SharePointItemID is cleared by
    ''' subEmptyPublishedTagsFromOutlookItem, and the ribbon is refreshed afterwards. If nothing is
    ''' selected, the procedure returns straight away.
    ''' </summary>
    Public Sub subEmptyPublishedTagsFromOutlookItems()
        On Error GoTo ErrorHandler
        Dim msgResult As MsgBoxResult
        Dim objActiveItem As Object = Nothing
        Dim objSelection As Object = Nothing
        Dim strID As String
        On Error Resume Next
        objSelection = GetSelectedOutlookItem(False)
        ' Exit Sub here skips the ribbon refresh at the end.
        If objSelection Is Nothing Then Exit Sub
        On Error GoTo ErrorHandler

        If TypeOf objSelection Is Outlook.Selection Then
            If objSelection Is Nothing Then
                GoTo Cleanup
            End If

            If objSelection.Count > 0 Then
                msgResult = MsgBox(LANG_CONFIRMATION_UNTAG_RESET_ITEMS & " (" & objSelection.Count & ")", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "PeldeNor SharePoint Publisher (Personal) Addin")

                If msgResult = MsgBoxResult.Yes Then
                    For Each objActiveItem In objSelection
                        strID = CStr(GetFieldValueFromItem(objActiveItem, "SharePointItemID", VariantType.String, False))
                        If strID <> "" Then
                            Call subEmptyPublishedTagsFromOutlookItem(objActiveItem)
                        End If
                        On Error Resume Next
                        Call CloseInspector(objActiveItem.EntryID)
                    Next objActiveItem
                End If
            End If
        Else
            msgResult = MsgBox(LANG_CONFIRMATION_UNTAG_RESET_ITEM, MsgBoxStyle.Information + MsgBoxStyle.YesNo, "PeldeNor SharePoint Publisher (Personal) Addin")

            If msgResult = MsgBoxResult.Yes Then
                strID = CStr(GetFieldValueFromItem(objSelection, "SharePointItemID", VariantType.String, False))
                If strID <> "" Then
                    Call subEmptyPublishedTagsFromOutlookItem(objSelection)
                End If
            End If
        End If

        Call RefreshRibbonControls()

        objSelection = Nothing

        Exit Sub
Cleanup:
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "Main.subEmptyPublishedTagsFromOutlookItems", "")
    End Sub


    ''' <summary>
    ''' Undoes the tagging on one item. The embedded URL has to be removed first, because
    ''' EmptySharePointURLFromOutlookItem rebuilds it from the SharePointSite, SharePointList and
    ''' SharePointItemID fields cleared just after. Reversing the order would leave the link in the
    ''' body.
    ''' </summary>
    Public Sub subEmptyPublishedTagsFromOutlookItem(ouiItem As Object)
        On Error GoTo ErrorHandler
        Dim strMessageClass As String
        Dim oupProps As Outlook.UserProperties = Nothing
        If Not ouiItem Is Nothing Then
            On Error Resume Next
            ' The message class is saved before the body, fields and flags are changed, so it can
            ' be put back before saving.
            strMessageClass = CStr(ouiItem.MessageClass)
            Err.Clear()
            On Error GoTo ErrorHandler
            Call EmptySharePointURLFromOutlookItem(ouiItem)

            oupProps = ouiItem.UserProperties
            Call subSetUserDefinedFieldValue(oupProps, "SharePointSite", "", VariantType.String, True, True)
            Call subSetUserDefinedFieldValue(oupProps, "SharePointList", "", VariantType.String, True, True)
            Call subSetUserDefinedFieldValue(oupProps, "SharePointItemID", "", VariantType.String, True, True)

            ' Also clears any ticket reference written into the subject when the item was
            ' published.
            Call EmptyTicketIDEntryInSubject(ouiItem)

            ' The follow-up flag is cleared only on mail items; a failure to reset FlagStatus is
            ' ignored.
            If TypeOf ouiItem Is Outlook.MailItem Then
                ouiItem.FlagRequest = ""
                On Error Resume Next
                ouiItem.FlagStatus = Outlook.OlFlagStatus.olNoFlag
                Err.Clear()
            End If

            If strMessageClass <> "" Then
                On Error Resume Next
                ouiItem.MessageClass = strMessageClass
            End If

            On Error Resume Next
            ' Saved under Resume Next, so an item that cannot be saved keeps its changes only in
            ' memory.
            ouiItem.save()

        End If
        Call ReleaseCOM(oupProps)
        oupProps = Nothing

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "App.subEmptyPublishedTagsFromOutlookItem", "")
    End Sub


    ''' <summary>
    ''' Removes the published link from the item's body. It rebuilds the exact link text inserted at
    ''' publish time and deletes every copy of it. Mail and post items, with classes starting
    ''' IPM.NOTE or IPM.POST, are treated as HTML. Every other type is edited as plain text. Nothing
    ''' changes unless site, list and ID are all set.
    ''' </summary>
    Public Sub EmptySharePointURLFromOutlookItem(ByRef objOutlookItem As Object)
        On Error GoTo ErrorHandler
        Dim strSharePointSite As String
        Dim strSharePointList As String
        Dim strSharePointItemID As String

        Dim strSharePointURL As String
        Dim strNewBody As String
        Dim strEmbeddedURLFormat As String
        Dim strMessageClass As String

        strSharePointSite = CStr(GetFieldValueFromItem(objOutlookItem, "SharePointSite", VariantType.String, False))
        strSharePointList = CStr(GetFieldValueFromItem(objOutlookItem, "SharePointList", VariantType.String, False))
        strSharePointItemID = CStr(GetFieldValueFromItem(objOutlookItem, "SharePointItemID", VariantType.String, False))

        ' For example, site S, list Tickets and ID 12 give fncClearEndSlash(S) followed by
        ' "/Lists/Tickets/DispForm.aspx?ID=12". The URL is built even when the fields are empty,
        ' but it is only used after the check below.
        strSharePointURL = fncClearEndSlash(strSharePointSite) & "/" & "Lists/" & strSharePointList & "/" & "DispForm.aspx?ID=" & strSharePointItemID

        If strSharePointSite <> "" And strSharePointList <> "" And strSharePointItemID <> "" Then
            On Error Resume Next
            strMessageClass = UCase(objOutlookItem.MessageClass)
            Err.Clear()
            On Error GoTo ErrorHandler
            If InStr(strMessageClass, "IPM.NOTE") > 0 Or InStr(strMessageClass, "IPM.POST") > 0 Then
                strEmbeddedURLFormat = GetEmbeddedURLFormatValue(strSharePointURL, strSharePointItemID, True)
                strNewBody = GetSafeBodyFromOutlookItem(objOutlookItem, False)
                ' The whole formatted block is removed first; the bare URL is then removed
                ' wherever it is left on its own.
                strNewBody = Replace(strNewBody, strEmbeddedURLFormat, "")
                strNewBody = Replace(strNewBody, strSharePointURL, "")
                objOutlookItem.HTMLBody = strNewBody
            Else
                strEmbeddedURLFormat = GetEmbeddedURLFormatValue(strSharePointURL, strSharePointItemID, False)
                strNewBody = GetSafeBodyFromOutlookItem(objOutlookItem, True)
                strNewBody = Replace(strNewBody, strEmbeddedURLFormat, "")
                ' Longest patterns first: the URL followed by two line breaks, then by one, then
                ' on its own, so the blank lines it added go with it.
                strNewBody = Replace(strNewBody, strSharePointURL & vbNewLine & vbNewLine, "")
                strNewBody = Replace(strNewBody, strSharePointURL & vbNewLine, "")
                strNewBody = Replace(strNewBody, strSharePointURL, "")
                objOutlookItem.Body = strNewBody
            End If
        End If
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "EmailManager.EmptySharePointURLFromOutlookItem", "")
    End Sub

    ''' <summary>
    ''' Returns the text block the published link takes in a body. In HTML this is a right-aligned
    ''' one-cell table with a small bold "SharePoint URL #id" link. In plain text it is "SharePoint
    ''' URL: " followed by the URL. Removal in EmptySharePointURLFromOutlookItem works only when
    ''' this text matches the body character for character.
    ''' </summary>
    Public Function GetEmbeddedURLFormatValue(strPublishedURL As String, strID As String, blnHTML As Boolean) As String
        On Error GoTo ErrorHandler

        Dim strURLOnly As String
        Dim strURLHTML As String
        Dim strURL As String

        If blnHTML = True Then
            strURLOnly = "&nbsp;&nbsp;&nbsp;" & "<a href=" & """" & strPublishedURL & """" & ">" & "<b>" & "<font size=""1"" face=""Tahoma"">" & "SharePoint URL #" & strID & "</font>" & "</b>" & "</a>"
            strURLHTML = "<div align=""right"">" & "<table border=""0"" width=""100%"" cellspacing=""1"" cellpadding=""0"">" & "<tr>" & "<td align=""right"">" & strURLOnly & "</td>" & "</tr>" & "</table>" & "</div>"
            strURL = strURLHTML
        Else
            strURL = "SharePoint URL: " & strPublishedURL
        End If

        GetEmbeddedURLFormatValue = strURL

Cleanup:
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "Main.GetEmbeddedURLFormatValue", "")
    End Function

    ''' <summary>
    ''' Decodes the command's key and chooses what to publish. Markers inside the key choose folder
    ''' mode and common-list mode and are then stripped. For example, "*COMMON*abc" gives common
    ''' mode with key "abc". Folder mode sends the current folder as the selection, which gives
    ''' subPublishItems' folder branch.
    ''' </summary>
    Public Sub PublishItems_Ribbon(blnExplorer As Boolean, strRegistryKey As String)
        On Error GoTo ErrorHandler
        Dim objCurrentItem As Object = Nothing
        Dim objCurrFolder As Outlook.MAPIFolder = Nothing
        Dim blnFolder As Boolean
        Dim blnCommonListMode As Boolean
        Dim objActiveWindow As Object = Nothing
        Dim InOrEx As Object = Nothing

        If InStr(strRegistryKey, "*FOLDER*") > 0 Then
            blnFolder = True
        End If

        If InStr(strRegistryKey, "*COMMON*") > 0 Then
            blnCommonListMode = True
        End If

        strRegistryKey = Replace(strRegistryKey, "*FOLDER*", "")
        strRegistryKey = Replace(strRegistryKey, "*COMMON*", "")

        ' From here errors are ignored for the rest of the procedure, so a missing explorer or
        ' window leaves the objects as Nothing and the check below skips publishing.
        On Error Resume Next
        objActiveWindow = oua.ActiveExplorer()

        If blnFolder = False Then
            If blnExplorer = False Then
                On Error Resume Next
                InOrEx = oua.ActiveInspector()
                objCurrentItem = InOrEx.CurrentItem
                Err.Clear()
                objCurrFolder = objCurrentItem.Parent
            Else
                ' A non-zero intDontAllowMultipleItems limits the request to the first selected
                ' item (Selection indexes start at 1); otherwise the whole Selection is passed on.
                If objTeamSettings.intDontAllowMultipleItems = 0 Then
                    On Error Resume Next
                    objCurrentItem = objActiveWindow.Selection
                    Err.Clear()
                Else
                    On Error Resume Next
                    objCurrentItem = objActiveWindow.Selection.Item(1)
                    Err.Clear()
                End If

                objCurrFolder = objActiveWindow.CurrentFolder
            End If
        Else
            objCurrFolder = objActiveWindow.CurrentFolder
            ' The folder is passed as both folder and selection; subPublishItems spots a
            ' MAPIFolder selection and asks for a whole-folder publish.
            objCurrentItem = objActiveWindow.CurrentFolder
        End If

        If Not (objCurrentItem Is Nothing) And Not (objCurrFolder Is Nothing) Then
            Call subPublishItems(objCurrFolder, strRegistryKey, objCurrentItem, blnCommonListMode)
        End If

        objCurrentItem = Nothing
        objCurrFolder = Nothing
        If intOutlookVersion > 14 Then
            Call ReleaseCOM(InOrEx)
        End If
        InOrEx = Nothing
        If intOutlookVersion > 14 Then
            Call ReleaseCOM(objActiveWindow)
        End If
        objActiveWindow = Nothing
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "mMain.PublishItems_Ribbon", "")
    End Sub


    ''' <summary>
    ''' Returns the first selected explorer item. When several are selected and blnAllowSelection is
    ''' True, the whole Selection is returned instead. If nothing is selected or there is no
    ''' explorer, the result is Nothing, because errors are ignored.
    ''' </summary>
    Public Function GetCurrentSelectedItemExplorer(Optional blnAllowSelection As Boolean = False) As Object
        On Error GoTo ErrorHandler
        Dim objselectedItem As Object = Nothing
        Dim objExp As Object = Nothing

        On Error Resume Next
        objExp = oua.ActiveExplorer()
        If objExp.Selection.Count > 0 Then
            If objExp.Selection.Count = 1 Then
                objselectedItem = objExp.Selection(1)
            Else
                If blnAllowSelection = False Then
                    objselectedItem = objExp.Selection(1)
                Else
                    objselectedItem = objExp.Selection
                End If
            End If
        End If

Cleanup:
        If intOutlookVersion > 14 Then
            Call ReleaseCOM(objExp)
        End If
        objExp = Nothing
        Return objselectedItem

        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "Main.GetCurrentSelectedItemExplorer", "")
    End Function


    ''' <summary>
    ''' Opens the selected item's SharePoint entry through ExecuteShell, using the URL that
    ''' GetTicketURLToEmbedToMail builds from the trimmed item ID, site and list fields. Nothing
    ''' opens when no item is selected or the URL comes back empty.
    ''' </summary>
    Public Sub OpenTicketFromSharePointInWebBrowser()
        Dim strItemID As String = ""
        Dim strSharepointList As String = ""
        Dim strSite As String = ""
        Dim strURL As String = ""

        Dim objItem As Object = Nothing

        On Error Resume Next

        objItem = GetSelectedOutlookItem(False)

        Err.Clear()

        If objItem Is Nothing Then
            GoTo Cleanup
        End If

        On Error GoTo ErrorHandler
        strItemID = Trim(CStr(GetFieldValueFromItem(objItem, "SharePointItemID", VariantType.String, False)))
        strSharepointList = Trim(CStr(GetFieldValueFromItem(objItem, "SharePointList", VariantType.String, False)))
        strSite = Trim(CStr(GetFieldValueFromItem(objItem, "SharePointSite", VariantType.String, False)))

        strURL = GetTicketURLToEmbedToMail(strItemID, strSite, strSharepointList)

        If strURL <> "" Then
            Call ExecuteShell(strURL)
        End If

Cleanup:

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "Main.OpenTicketFromSharePointInWebBrowser", "")
    End Sub


    ''' <summary>
    ''' Sends a publish request, with code 0, for a single item that is already saved. Report and
    ''' note items are ignored. An item without an EntryID, such as one never saved, is not sent.
    ''' Folder details come from the item's parent by late binding, and errors are ignored. The
    ''' fields end after the common flag, with no item type.
    ''' </summary>
    Public Sub PublishNewItemToSharePoint(ObjItem As Object, RegistryKey As String, blnCommonList As Boolean)
        On Error GoTo ErrorHandler
        Dim strSubmitParameters As String
        Dim strEntryID As String

        If ObjItem Is Nothing Then
            GoTo Cleanup
        End If

        On Error Resume Next

        If TypeOf ObjItem Is Outlook.ReportItem OrElse TypeOf ObjItem Is Outlook.NoteItem Then Exit Sub
        strEntryID = ObjItem.EntryID
        Err.Clear()
        If strEntryID <> "" Then
            On Error Resume Next
            Dim strFolderPath As String
            Dim strStoreID As String
            Dim strParentEntryID As String
            strFolderPath = ObjItem.Parent.FolderPath
            strStoreID = ObjItem.Parent.StoreID
            strParentEntryID = ObjItem.Parent.EntryID

            strSubmitParameters = "0" & "|" & EncodeValue(OutlookCurrentUserName) & "|" & EncodeValue(OutlookCurrentUserEmail)
            strSubmitParameters = strSubmitParameters & "|" & strFolderPath & "|" & strStoreID & "|" & strParentEntryID & "|" & strEntryID & "|" & RegistryKey & "|" & Math.Abs(CInt(blnCommonList)) & "|"
            strSubmitParameters = Replace(strSubmitParameters, " ", "*")

            Call subExecute("SharePointPublisherProcessP", strSubmitParameters)
            Err.Clear()
        End If

Cleanup:
        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "mMain.PublishNewItemToSharePoint", "")
    End Sub

    ''' <summary>
    ''' Reads intSessionToken from the registry, with "0" as the default. A stored 0 gives False and
    ''' other numbers give True. If the value cannot be converted, the error is ignored and
    ''' blnValidSession keeps its earlier value.
    ''' </summary>
    Public Sub ReadValidSession()
        On Error Resume Next
        blnValidSession = CBool(ReadSettingFromRegistry("", "intSessionToken", "0"))
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Counts the lists a folder can publish to: its folder-specific lists plus the common lists
    ''' for its item type. For example, 2 folder lists in a mail folder with 3 common mail lists
    ''' give 5. A missing folder gives 0.
    ''' </summary>
    Public Function GetAllConfiguredSharePointListsCountForOutlookFolder(oufFolder As Outlook.MAPIFolder) As Integer
        On Error GoTo ErrorHandler2
        If oufFolder Is Nothing Then
            GoTo Cleanup
        End If

        Dim intCount As Integer = 0
        Dim objList As cConfiguredLists
        On Error Resume Next
        objList = objTeamSettings.GetConfiguredListsForFolder(oufFolder)
        If Not objList Is Nothing Then
            intCount = objList.DicList.Count
        End If
        objList = Nothing

        On Error Resume Next

        Dim objCommonListForOutlook As cConfiguredLists
        objCommonListForOutlook = GetCommonConfiguredListsForThisOutlook(oufFolder)
        Err.Clear()
        If Not objCommonListForOutlook Is Nothing Then
            intCount = intCount + objCommonListForOutlook.DicList.Count
        End If
        objCommonListForOutlook = Nothing

        Return intCount

Cleanup:
        Exit Function
ErrorHandler2:
        Call subGlobalErrorHandler(Err, Erl, "Addin.GetAllConfiguredSharePointListsCountForOutlookFolder", "")
    End Function

    ''' <summary>
    ''' Counts the lists an item can publish to: those configured for its parent folder plus the
    ''' common set chosen by its message class. The class is upper-cased and matched as a substring,
    ''' so "IPM.Note.Custom" counts the mail lists. Journal entries match IPM.ACTIVITY. Classes that
    ''' match nothing add no common lists.
    ''' </summary>
    Public Function GetAllConfiguredSharePointListsCountForThisItem(objItem As Object) As Integer
        On Error GoTo ErrorHandler
        Dim oufFolder As Outlook.MAPIFolder = Nothing
        Dim strItemClass As String = ""
        Dim intCount As Integer = 0
        On Error Resume Next
        strItemClass = CStr(UCase(objItem.MessageClass))
        On Error Resume Next
        oufFolder = objItem.Parent
        Err.Clear()
        On Error GoTo ErrorHandler
        If Not oufFolder Is Nothing Then
            If TypeOf oufFolder Is Outlook.MAPIFolder Then
                Dim objList As cConfiguredLists
                objList = objTeamSettings.GetConfiguredListsForFolder(oufFolder)
                If Not objList Is Nothing Then
                    intCount = objList.DicList.Count
                End If
                objList = Nothing

            End If
        End If

        Dim tempobjlist As cConfiguredLists = Nothing

        If InStr(strItemClass, "IPM.NOTE") > 0 Or InStr(strItemClass, "IPM.POST") > 0 Then
            tempobjlist = objTeamSettings.objConfiguredListsMail
        ElseIf InStr(strItemClass, "IPM.APPOINTMENT") > 0 Then
            tempobjlist = objTeamSettings.objConfiguredListsAppointment
        ElseIf InStr(strItemClass, "IPM.TASK") > 0 Then
            tempobjlist = objTeamSettings.objConfiguredListsTask
        ElseIf InStr(strItemClass, "IPM.ACTIVITY") > 0 Then
            tempobjlist = objTeamSettings.objConfiguredListsJournal
        ElseIf InStr(strItemClass, "IPM.CONTACT") > 0 Then
            tempobjlist = objTeamSettings.objConfiguredListsContact
        End If

        If Not tempobjlist Is Nothing Then
            intCount = intCount + tempobjlist.DicList.Count
        End If
        tempobjlist = Nothing

Cleanup:
        oufFolder = Nothing
        Return intCount
        Exit Function
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "Addin.GetAllConfiguredSharePointListsCountForThisItem", "")
    End Function

    ''' <summary>
    ''' Opens the help PDF from the application folder through ExecuteShell; if the file is missing,
    ''' nothing happens.
    ''' </summary>
    Public Sub OpenHelpFile()
        On Error GoTo ErrorHandler
        Dim strFilePath As String
        strFilePath = GetAppFolderPath()
        strFilePath = fncClearEndSlash(strFilePath) & "\SharePointPublisherPersonalHelp.pdf"
        If My.Computer.FileSystem.FileExists(strFilePath) = True Then
            Call ExecuteShell(strFilePath)
        End If

Cleanup:

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "Main.OpenHelpFile", "")
    End Sub


    Public Sub subLicenseInformation()
        On Error GoTo ErrorHandler

        ' Modal; the form is closed and disposed only after the dialog returns.
        Dim frm As New fLicense
        frm.ShowDialog()
        frm.Close()
        frm.Dispose()

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "mMain.subLicenseInformation", "")
    End Sub

    Public Sub subVisitProductPage()
        Call ProductUrl()
    End Sub

    Public Sub showAboutDialog()
        Dim fAbout As New frmAbout
        fAbout.ShowDialog()
        fAbout.Dispose()
    End Sub

    ''' <summary>
    ''' Ends every running SharePointPublisherProcessP process, the same program subExecute starts
    ''' for each request.
    ''' </summary>
    Public Sub subKillAllTITProcesses()
        On Error GoTo ErrorHandler

        KillAllProcesses("SharePointPublisherProcessP")

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "StandardTB.subKillAllTITProcesses", "")
    End Sub

    ''' <summary>
    ''' Unlicensed sessions get the license dialog instead of the settings form.
    ''' </summary>
    Public Sub showSettings()
        On Error GoTo ErrorHandler

        If blnEval = False Then
            Call subLicenseInformation()
            Exit Sub
        End If

        Dim fform As New frmSettings
        Call ShowFormModal(fform)
        fform = Nothing

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "Main.showPersonalSettings", "")
    End Sub

    ''' <summary>
    ''' Deletes cached logins for every configured site. Each site URL in the mail, appointment,
    ''' task, contact and journal list sets is turned into its root site URL. The current user's
    ''' registry key for that URL is deleted, along with the key under the same URL plus a trailing
    ''' slash. Errors for missing keys are ignored. The success popup is shown even if no key
    ''' existed.
    ''' </summary>
    Public Sub subClearUserCredentials()
        On Error GoTo ErrorHandler

        On Error GoTo ErrorHandler

        Dim objList As cConfiguredList
        Dim strUrl As String

        'Mail Items
        If objTeamSettings.objConfiguredListsMail.DicList.Count > 0 Then
            For Each objList In objTeamSettings.objConfiguredListsMail.DicList.Values
                If Not objList Is Nothing Then
                    If objList.ListSiteURL <> "" Then
                        strUrl = GetRootSiteURL(objList.ListSiteURL)

                        On Error Resume Next
                        ' Key path is the fixed prefix plus the root URL. For a root URL R with no
                        ' trailing slash, both "prefix R" and "prefix R/" are deleted, so
                        ' whichever form was stored is removed.
                        DeleteKey(RegistryHive.CurrentUser, String.Concat("Software\PeldeNor\DPOS\", strUrl))

                        If Right(strUrl, 1) <> "/" Then
                            DeleteKey(RegistryHive.CurrentUser, String.Concat("Software\PeldeNor\DPOS\", strUrl, "/"))
                        End If

                        Err.Clear()
                    End If
                End If
            Next
        End If

        'Appointment Items
        If objTeamSettings.objConfiguredListsAppointment.DicList.Count > 0 Then
            For Each objList In objTeamSettings.objConfiguredListsAppointment.DicList.Values
                If Not objList Is Nothing Then
                    If objList.ListSiteURL <> "" Then
                        strUrl = GetRootSiteURL(objList.ListSiteURL)
                        On Error Resume Next
                        DeleteKey(RegistryHive.CurrentUser, String.Concat("Software\PeldeNor\DPOS\", strUrl))

                        If Right(strUrl, 1) <> "/" Then
                            DeleteKey(RegistryHive.CurrentUser, String.Concat("Software\PeldeNor\DPOS\", strUrl, "/"))
                        End If
                        Err.Clear()
                    End If
                End If
            Next
        End If

        'Task Items
        If objTeamSettings.objConfiguredListsTask.DicList.Count > 0 Then
            For Each objList In objTeamSettings.objConfiguredListsTask.DicList.Values
                If Not objList Is Nothing Then
                    If objList.ListSiteURL <> "" Then
                        strUrl = GetRootSiteURL(objList.ListSiteURL)

                        On Error Resume Next
                        DeleteKey(RegistryHive.CurrentUser, String.Concat("Software\PeldeNor\DPOS\", strUrl))

                        If Right(strUrl, 1) <> "/" Then
                            DeleteKey(RegistryHive.CurrentUser, String.Concat("Software\PeldeNor\DPOS\", strUrl, "/"))
                        End If
                        Err.Clear()
                    End If
                End If
            Next
        End If

        'Contact Items
        If objTeamSettings.objConfiguredListsContact.DicList.Count > 0 Then
            For Each objList In objTeamSettings.objConfiguredListsContact.DicList.Values
                If Not objList Is Nothing Then
                    If objList.ListSiteURL <> "" Then
                        strUrl = GetRootSiteURL(objList.ListSiteURL)

                        On Error Resume Next
                        DeleteKey(RegistryHive.CurrentUser, String.Concat("Software\PeldeNor\DPOS\", strUrl))

                        If Right(strUrl, 1) <> "/" Then
                            DeleteKey(RegistryHive.CurrentUser, String.Concat("Software\PeldeNor\DPOS\", strUrl, "/"))
                        End If
                        Err.Clear()
                    End If
                End If
            Next
        End If

        'Journal Items
        If objTeamSettings.objConfiguredListsJournal.DicList.Count > 0 Then
            For Each objList In objTeamSettings.objConfiguredListsJournal.DicList.Values
                If Not objList Is Nothing Then
                    If objList.ListSiteURL <> "" Then
                        strUrl = GetRootSiteURL(objList.ListSiteURL)

                        On Error Resume Next
                        DeleteKey(RegistryHive.CurrentUser, String.Concat("Software\PeldeNor\DPOS\", strUrl))

                        If Right(strUrl, 1) <> "/" Then
                            DeleteKey(RegistryHive.CurrentUser, String.Concat("Software\PeldeNor\DPOS\", strUrl, "/"))
                        End If
                        Err.Clear()
                    End If
                End If
            Next
        End If

        Call PopupMessage("Cached Credentials on the configured SharePoint sites cleared successfully", "PeldeNor SharePoint Publisher (Personal) Addin")

        Exit Sub
ErrorHandler:
        Call subGlobalErrorHandler(Err, Erl, "Main.subClearUserCredentials", "")
    End Sub

End Module
