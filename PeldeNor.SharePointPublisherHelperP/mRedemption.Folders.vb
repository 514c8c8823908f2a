' Module part that wraps Redemption (RDO) and Outlook interop for folder work. It lists the Inbox
' or Sent Items path of each mailbox store and turns typed paths or picker choices into folder
' objects. It maps a folder's default item type to a mode or a label, reads named item properties
' and releases COM references. It shares module-level state: objRdoSession, the Outlook
' application oua, ounCurrNameSpace and DefaultFolderMode. PickOutlookFolder starts objRdoSession
' itself when it is missing, but funcFolderFromPathRDO and GetDefaultOutlookFolderRDO use it as
' they find it, so StartRdoSession must already have run. Most errors go to subGlobalErrorHandler
' with Erl, which is why statements carry numeric labels.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Outlook = Microsoft.Office.Interop.Outlook
Partial Module mRedemption

    Public Enum enOutlookCurrentUserInfo
        UserName = 0
        Email = 1
    End Enum

    ''' <summary>
    ''' Builds a private RDO session over Outlook's own MAPI session and walks the stores of each
    ''' account whose AccountType is 3. For each store whose name is neither empty nor the public
    ''' folders store's name, it takes the default Inbox (or Sent Items when blnSentFolder is True)
    ''' and collects its FolderPath. The paths are joined with vbNewLine, e.g. "\\Mailbox A\Inbox"
    ''' &amp; vbNewLine &amp; "\\Archive\Inbox". With no matching store the result is "".
    ''' </summary>
    Public Function GetAllMailboxesPaths(ByVal blnSentFolder As Boolean) As String
        '
10:     On Error GoTo Err_Description
        '
        'first section gets mailbox folders paths
        '
        Dim oufFolder
        ' Attached to oua.Session.MAPIOBJECT so it sees the profile Outlook already has open; it
        ' is released both on success and in the error path.
        Dim objSession
        Dim objAccount
        Dim objStore
        Dim objAccounts

        Dim strName As String
        Dim strFolderPath As String

        Dim tempReturn As String
        ' Set from an account's PublicFoldersStore and not reset between accounts, so the name
        ' last seen is the one stores are compared against.
        Dim strPublicFolderStoreName As String


110:    tempReturn = ""

        '
120:    objSession = RedemptionLoaded.new_RDOSession
130:    objSession.AuthKey = REDEMPTIONKEY
140:    objSession.MAPIOBJECT = oua.Session.MAPIOBJECT
        '- Copy personal folders pointer
150:    objAccounts = objSession.Accounts
        '
160:    For Each objAccount In objAccounts
170:        If objAccount.AccountType = 3 Then
180:            If objAccount.PublicFoldersStore IsNot Nothing Then
190:                strPublicFolderStoreName = objAccount.PublicFoldersStore.Name
                End If
210:            For Each objStore In objAccount.AllStores
220:                On Error Resume Next
                    ' Reset before the read because Resume Next is active; a failed Name lookup
                    ' then leaves "" and the store is skipped instead of reusing the previous
                    ' store's name.
                    strName = ""
230:                strName = objStore.Name
                    'assume that the users default folder is needed... not the public or archive that exist as second stores
240:                If Not (strName = strPublicFolderStoreName) And Not (strName = "") Then
                        '
260:                    On Error Resume Next
270:                    If Not blnSentFolder Then
280:                        oufFolder = objStore.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
                        Else
300:                        oufFolder = objStore.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail)
                        End If
320:                    Err.Clear()
330:                    On Error GoTo Err_Description
                        '
340:                    If Not oufFolder Is Nothing Then
                            '
350:                        On Error Resume Next
360:                        strFolderPath = Trim(oufFolder.FolderPath)
                            '
370:                        If tempReturn = "" Then
380:                            tempReturn = strFolderPath
                            Else
400:                            tempReturn = tempReturn & vbNewLine & strFolderPath
                            End If
                            '
                        End If
                        '
430:                    oufFolder = Nothing
                        '
                    End If
                    '
                Next
                '
            End If
            '
        Next
        '
480:    ReleaseCOMObject(objAccounts)
490:    objAccounts = Nothing
        '
500:    ReleaseCOMObject(objSession)
510:    objSession = Nothing
        '
520:    GetAllMailboxesPaths = tempReturn
        '
530:    Exit Function
' Reached only by errors raised while GoTo Err_Description is active; the function then returns
' Nothing, not the partial list.
Err_Description:
        '
540:    Call subGlobalErrorHandler(Err, Erl, "GetAllMailboxesPaths", "")
        ' Both releases are repeated here so the session and accounts collection are freed even
        ' when the loop fails part way.
        Call ReleaseCOMObject(objAccounts)
        Call ReleaseCOMObject(objSession)
        '
    End Function

    ''' <summary>
    ''' Returns the reference count that Marshal.ReleaseComObject reports, or 0 when objCOM is
    ''' Nothing or the release fails. Because objCOM is ByRef, the caller's variable is always left
    ''' as Nothing.
    ''' </summary>
    Public Function ReleaseCOMObject(ByRef objCOM As Object) As Integer
        'extra line not in mod function to avoid version changed line numbers... :)

        '
        On Error Resume Next
20:     If Not objCOM Is Nothing Then
30:         ReleaseCOMObject = System.Runtime.InteropServices.Marshal.ReleaseComObject(objCOM)
        End If
50:     objCOM = Nothing
        ' Cleared so a failed release does not leave an error in Err for the caller's own handler
        ' to find.
        Err.Clear()
        '
    End Function

    ''' <summary>
    ''' Same contract as ReleaseCOMObject, but it also forces a full garbage collection after each
    ''' real release. That makes it costlier, and callers use it selectively, as PickOutlookFolder
    ''' does for Outlook versions above 14.
    ''' </summary>
    Public Function ReleaseCOM(ByRef objCOM As Object) As Integer
        'extra line not in mod function to avoid version changed line numbers... :)


        '
20:     On Error Resume Next
40:     If Not IsNothing(objCOM) Then
50:         ReleaseCOM = System.Runtime.InteropServices.Marshal.ReleaseComObject(objCOM)
60:         System.GC.Collect()
        End If
80:     objCOM = Nothing
        '
90:     Err.Clear()
        '
    End Function

    ''' <summary>
    ''' Shows Redemption's folder picker, limited to AllowedFolderType unless that is -1, then
    ''' brings the Outlook window and the optional form back to the front. The RDO folder is
    ''' converted into an Outlook MAPIFolder by looking up its EntryID and StoreID in
    ''' ounCurrNameSpace. Cancelling, or any failure under Resume Next, returns Nothing.
    ''' </summary>
    Public Function PickOutlookFolder(ByRef frmToReactiveate As Object, Optional ByVal AllowedFolderType As Integer = -1) As Outlook.MAPIFolder
        '
        Dim ofldOLFolderSelected
        ' Holds the active explorer only so it can be activated. It is released through ReleaseCOM
        ' only when intOutlookVersion is above 14; otherwise it is just set to Nothing.
        Dim appOutlook

        ' Stays Nothing if GetFolderFromID fails, because that lookup runs under Resume Next and
        ' the Nothing is returned as is.
        Dim objOLFolderSelected As Outlook.MAPIFolder
20:     objOLFolderSelected = Nothing

        '
30:     On Error Resume Next
40:     If objRdoSession Is Nothing Then
50:         Call StartRdoSession()
        End If
        'v5.5.5.5
70:     If AllowedFolderType <> -1 Then
80:         ofldOLFolderSelected = objRdoSession.PickFolder(, , , , AllowedFolderType)
        Else
100:        ofldOLFolderSelected = objRdoSession.PickFolder
        End If
        'End 5.5.5.5
        'NOTE: this function is only called when the ouitem (frmAdHoc is not null)
        '
120:    appOutlook = Nothing

130:    appOutlook = oua.ActiveExplorer

140:    appOutlook.Activate()
150:    AppActivate(oua.ActiveWindow.caption)
160:    If Not frmToReactiveate Is Nothing Then
170:        AppActivate(frmToReactiveate.Text)
180:        frmToReactiveate.Focus()
        End If
        '
        'v52
200:    If intOutlookVersion > 14 Then Call ReleaseCOM(appOutlook)
210:    appOutlook = Nothing
        '
220:    Err.Clear()
230:    If Not ofldOLFolderSelected Is Nothing Then
240:        On Error Resume Next
250:        objOLFolderSelected = ounCurrNameSpace.GetFolderFromID(ofldOLFolderSelected.EntryID, ofldOLFolderSelected.StoreID)
260:        Err.Clear()
270:        PickOutlookFolder = objOLFolderSelected
280:        Exit Function
        End If
        '
290:    ofldOLFolderSelected = Nothing
        '
    End Function
    'End 536
    Public Function GetFieldValueFromItemRDO(ByVal ouiItem As Object, ByVal strFieldName As String, Optional ByVal intDataType As VariantType = VariantType.String, Optional ByVal blnOutlookAPI As Boolean = False) As Object
        '
10:     On Error GoTo Err_Description
        '
        Dim varReturn As Object
20:     varReturn = Nothing
        '
        Dim lngPropertyID As Long

40:     On Error Resume Next
        '
50:     lngPropertyID = ouiItem.GetIDsFromNames("{00020329-0000-0000-C000-000000000046}", strFieldName)
60:     varReturn = ouiItem.Fields(lngPropertyID)

70:     If intDataType = VariantType.Date Then
80:         varReturn = objRedemption.HrGMTToLocal(varReturn)
        End If
        '
100:    On Error Resume Next
        '
110:    If IsDBNull(varReturn) Then
120:        If intDataType = VariantType.String Then
130:            varReturn = ""
            ElseIf intDataType = VariantType.Date Then
            Else
150:            varReturn = 0
            End If
        Else
            'handle that scenario that the field is there but with a blank string in it
            If Trim(varReturn) = "" Then
180:            If intDataType = VariantType.Long Or intDataType = VariantType.Integer Or intDataType = VariantType.Double Then
190:                varReturn = 0
                ElseIf intDataType = VariantType.Boolean Then
210:                varReturn = 0
                End If
            End If
        End If
        '
240:    Err.Clear()
        '
250:    GetFieldValueFromItemRDO = varReturn
        '
260:    Exit Function
        '
Err_Description:
270:    Call subGlobalErrorHandler(Err, Erl, "AMTLib.GetFieldValueFromItemRDO", "Field Name = " & strFieldName & vbCrLf & "Data Type = " & intDataType)
        '
    End Function
    '
    Public Function GetOutlookFolderTypeRDO(ByVal oufFolder) As enDefaultFolderMode

10:     On Error GoTo Err_Description
        ' Mail and post folders both map to MailFolder. Any other DefaultItemType leaves the
        ' result at the enum's zero value, and a failed property read goes to the global handler.
        Dim CurrentItemType
20:     CurrentItemType = oufFolder.DefaultItemType
        If (CurrentItemType = Outlook.OlItemType.olMailItem OrElse CurrentItemType = Outlook.OlItemType.olPostItem) Then
30:         GetOutlookFolderTypeRDO = enDefaultFolderMode.MailFolder
        ElseIf CurrentItemType = Outlook.OlItemType.olAppointmentItem Then
50:         GetOutlookFolderTypeRDO = enDefaultFolderMode.AppointmentFolder
        ElseIf CurrentItemType = Outlook.OlItemType.olTaskItem Then
70:         GetOutlookFolderTypeRDO = enDefaultFolderMode.TaskFolder
        ElseIf CurrentItemType = Outlook.OlItemType.olJournalItem Then
90:         GetOutlookFolderTypeRDO = enDefaultFolderMode.JournalFolder
        ElseIf CurrentItemType = Outlook.OlItemType.olContactItem Then
110:        GetOutlookFolderTypeRDO = enDefaultFolderMode.ContactFolder
        End If
        '
130:    Exit Function
        '
Err_Description:
140:    Call subGlobalErrorHandler(Err, Erl, "Outlook.GetOutlookFolderTypeRDO", "")
        '
    End Function
    '
    'v472
    Public Function funcFolderFromPathRDO(ByVal strPath As String, Optional ByVal blnReportError As Boolean = False)
        'v484
        '
        Dim varArray
        ' Holds the recipient built from a path with no backslash; its shared Inbox is opened in
        ' place of walking a folder tree.
        Dim varArray2
        ' Walks segments from index 3 upward, because Split of "\\Store\Inbox\Sub" gives "", "",
        ' "Store", "Inbox", "Sub": index 2 is found among the session's top-level folders and 3 to
        ' 4 are walked beneath it. A path with only two segments makes varArray(2) fail and ends
        ' in Clean_Up.
        Dim intT As Integer
20:     intT = 0
        '
        'v471
        Dim oufFolder
        ' Holds the last segment looked up, so the error message names the level where resolution
        ' stopped. Errors jump to Clean_Up, which returns Nothing and shows the message when
        ' blnReportError is set.
        Dim strTemp As String
60:     strTemp = ""
        '
70:     On Error GoTo Err_Description
        '
80:     If Trim(strPath) <> "" Then
            '
90:         varArray = Split(strPath, "\")
            '
100:        If UBound(varArray) > 0 Then
                '
110:            strTemp = DecodeFolderName(varArray(2))
120:            oufFolder = objRdoSession.Folders.Item(strTemp)
                '
130:            For intT = 3 To UBound(varArray)
                    '
140:                strTemp = DecodeFolderName(varArray(intT))
150:                oufFolder = oufFolder.Folders.Item(strTemp)
                    '
                Next
            Else
                '
180:            varArray2 = objRdoSession.CreateRecipient(varArray(0))
190:            oufFolder = objRdoSession.GetSharedDefaultFolder(varArray2, Outlook.OlDefaultFolders.olFolderInbox)
                '
            End If
            '
210:        If oufFolder Is Nothing Then
220:            If blnReportError Then
230:                MsgBox("Cannot access the specified path!" & vbCrLf & "Please make sure it exists and you have the appropriate permission!" & vbCrLf & strTemp, MsgBoxStyle.Critical, "PeldeNor SharePoint Publisher Helper (Personal)")
                End If
            End If
            '
        End If
        '
270:    funcFolderFromPathRDO = oufFolder
        '
        Exit Function
        '
Clean_Up:
280:    varArray2 = Nothing
        ' Any lookup error lands here through Resume Clean_Up, and the function returns Nothing
        ' because its result was never assigned.
        If blnReportError Then
            MsgBox("Cannot access the specified path!" & vbCrLf & "Please make sure it exists and you have the appropriate permission!" & vbCrLf & strTemp, MsgBoxStyle.Critical, "PeldeNor SharePoint Publisher Helper (Personal)")
        End If
290:    Exit Function
        '
Err_Description:
310:    Resume Clean_Up
        'End v471
    End Function
    '
    Public Function GetDefaultFolderTypeNameRDO(ByVal oufFolder) As String
        '
        Dim CurrentItemType
        ' Starts as "" so a folder whose item type matches no branch returns an empty label. There
        ' is no error handler, so a failed DefaultItemType read reaches the caller.
        GetDefaultFolderTypeNameRDO = ""
        '
        CurrentItemType = oufFolder.DefaultItemType
        '
        If (CurrentItemType = Outlook.OlItemType.olMailItem OrElse CurrentItemType = Outlook.OlItemType.olPostItem) Then
            ' The LANG_ values are shown as display text, unlike GetOutlookFolderTypeRDO, which
            ' returns the enum.
            GetDefaultFolderTypeNameRDO = LANG_lblForMailItems
        ElseIf CurrentItemType = Outlook.OlItemType.olAppointmentItem Then
            GetDefaultFolderTypeNameRDO = LANG_lblForAppointmentItems
        ElseIf CurrentItemType = Outlook.OlItemType.olTaskItem Then
            GetDefaultFolderTypeNameRDO = LANG_lblForTaskItems
        ElseIf CurrentItemType = Outlook.OlItemType.olJournalItem Then
            GetDefaultFolderTypeNameRDO = LANG_lblJournalItems
        ElseIf CurrentItemType = Outlook.OlItemType.olContactItem Then
            GetDefaultFolderTypeNameRDO = LANG_lblContactItems
        End If
        '
    End Function

    ''' <summary>
    ''' Returns the default folder from objRdoSession that matches the module-level
    ''' DefaultFolderMode, reversing the mapping in GetOutlookFolderTypeRDO; mail mode yields the
    ''' Inbox. A mode with no case returns Nothing, and errors go to the global handler.
    ''' </summary>
    Public Function GetDefaultOutlookFolderRDO()

10:     On Error GoTo Err_Description
20:     Dim oufFolder = Nothing

30:     Select Case DefaultFolderMode
            Case enDefaultFolderMode.MailFolder
40:             oufFolder = objRdoSession.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
            Case enDefaultFolderMode.AppointmentFolder
60:             oufFolder = objRdoSession.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderCalendar)
            Case enDefaultFolderMode.TaskFolder
80:             oufFolder = objRdoSession.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderTasks)
            Case enDefaultFolderMode.JournalFolder
100:            oufFolder = objRdoSession.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderJournal)
            Case enDefaultFolderMode.ContactFolder
120:            oufFolder = objRdoSession.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
        End Select
        '
140:    GetDefaultOutlookFolderRDO = oufFolder
        '
150:    Exit Function
        '
Err_Description:
160:    Call subGlobalErrorHandler(Err, Erl, "fCommonMappings.GetDefaultOutlookFolderRDO", "")
        '
    End Function
    '
End Module
