Imports Microsoft.Office.Interop
Imports PeldeNor.SharePointPublisherHelperP

''' <summary>
''' Acts on the answers the processor sends back through PipeServer, and on the licence codes that
''' fLicense passes in. Bulky answers name a result file that the processor wrote in the temp
''' folder; it is deleted once read.
''' </summary>
Public Module mInterProcessMessages

    ''' <summary>
    ''' The code before the first "|" says what happened: an item published or updated, items
    ''' removed from SharePoint, a folder batch finished, the settings changed (0) or a licence
    ''' applied (3 for a viewer-only key, 4 for a full one). Any other text is shown to the user.
    ''' </summary>
    Public Sub InterProcessMessages(ByVal strMessage As String)
10:     On Error GoTo ErrorHandler
20:     strMessage = strMessage.TrimEnd("|"c)
30:     Dim arrParts() As String = Split(strMessage, "|")
40:     Select Case arrParts(0)
            Case CStr(enActionMode.BATCH_UPDATE_SUCCESS), CStr(enActionMode.UPDATE_SUCCESS)
50:             Call subItemPublished(arrParts(1), arrParts(0) = CStr(enActionMode.BATCH_UPDATE_SUCCESS))
            Case CStr(enActionMode.SEND_DELETE_ACTION)
60:             Call subItemsRemoved(arrParts(1))
            Case CStr(enActionMode.BATCH_FINISH_NO_NOTICE)
70:             Call RefreshRibbonControls()
            Case "0", CStr(confMessage.MappingChanged)
80:             Call objTeamSettings.ReadSettings(False)
90:             Call RefreshMonitorMailFolders()
100:            Call RefreshRibbonControls()
            Case "3", "4"
110:            Call subApplySessionToken()
120:            fSilentForm.timerUpdateCheck.Enabled = blnEval And objTeamSettings.intAutoUpdate <> 0
130:            Call RefreshMonitorMailFolders()
140:            Call RefreshRibbonControls()
            Case Else
150:            Call PopupMessage(strMessage, ADDIN_TITLE)
        End Select
160:    Exit Sub
ErrorHandler:
170:    Call subGlobalErrorHandler(Err, Erl, "mInterProcessMessages.InterProcessMessages", strMessage)
    End Sub

    ''' <summary>
    ''' The result file holds EntryID|StoreID|SharePoint ID|list key|common flag|item type|, then for
    ''' a new item the open-in-browser flag, then the batch flag, each followed by "|". The item is
    ''' tagged with its SharePoint ID, list and site and gets the post-processing the settings ask
    ''' for; the one-off steps (notice mails, copy or move, browser) only when it is new.
    ''' </summary>
    Private Sub subItemPublished(ByVal strResultFile As String, ByVal blnNew As Boolean)
10:     On Error GoTo ErrorHandler
20:     Dim arrFields() As String = Split(My.Computer.FileSystem.ReadAllText(strResultFile), "|")
30:     Dim ouiItem As Object = GetItemFromID(arrFields(0), arrFields(1))
40:     If ouiItem Is Nothing Then GoTo Cleanup
50:     Dim strID As String = arrFields(2)
60:     Dim strKey As String = arrFields(3)
70:     Dim objList As cConfiguredList = Nothing
80:     On Error Resume Next
90:     If CBool(arrFields(4)) Then
100:        objList = GetConfigureObjectFromDictionary(strKey, GetCommonConfiguredListsForThisOutlook(ouiItem.Parent))
110:    Else
120:        objList = objTeamSettings.GetConfigureListFromKey(strKey)
130:    End If
140:    On Error GoTo ErrorHandler
150:    Dim strSite As String
160:    Dim strList As String
170:    If objList Is Nothing Then
            ' A folder batch names its list as "site/list" in place of the key.
180:        strSite = Left(strKey, InStrRev(strKey, "/") - 1)
190:        strList = Mid(strKey, InStrRev(strKey, "/") + 1)
200:    Else
203:        strSite = objList.ListSiteURL
206:        strList = objList.ListName
208:    End If

210:    Dim oupProps As Outlook.UserProperties = ouiItem.UserProperties
220:    Call subSetUserDefinedFieldValue(oupProps, "SharePointItemID", strID, VariantType.String, True, True)
230:    Call subSetUserDefinedFieldValue(oupProps, "SharePointList", strList, VariantType.String, True, True)
240:    Call subSetUserDefinedFieldValue(oupProps, "SharePointSite", strSite, VariantType.String, True, True)

250:    If objTeamSettings.intEmbedIDToSubject <> 0 And InStr(ouiItem.Subject, "{" & strID & "}") = 0 Then
260:        ouiItem.Subject = ouiItem.Subject & " {" & strID & "}"
270:    End If
280:    If objTeamSettings.intEmbedSharePointURLToOutlook <> 0 Then
            ' The same address and block that EmptySharePointURLFromOutlookItem removes again.
290:        Dim strURL As String = fncClearEndSlash(strSite) & "/" & "Lists/" & strList & "/" & "DispForm.aspx?ID=" & strID
300:        Dim strMessageClass As String = UCase(ouiItem.MessageClass)
310:        Dim blnHTML As Boolean = InStr(strMessageClass, "IPM.NOTE") > 0 Or InStr(strMessageClass, "IPM.POST") > 0
320:        Dim strBody As String = GetSafeBodyFromOutlookItem(ouiItem, Not blnHTML)
330:        If InStr(strBody, strURL) = 0 Then
340:            If blnHTML Then
                    ' Right after the opening body tag, or at the top when there is none.
350:                ouiItem.HTMLBody = strBody.Insert(InStr(InStr(1, strBody, "<body", CompareMethod.Text) + 1, strBody, ">"), GetEmbeddedURLFormatValue(strURL, strID, True))
360:            Else
370:                ouiItem.Body = strBody & vbNewLine & vbNewLine & GetEmbeddedURLFormatValue(strURL, strID, False)
380:            End If
390:        End If
400:    End If
410:    If objTeamSettings.intMarkComplete <> 0 Then
420:        If TypeOf ouiItem Is Outlook.MailItem Then
430:            ouiItem.FlagStatus = Outlook.OlFlagStatus.olFlagComplete
440:        ElseIf TypeOf ouiItem Is Outlook.TaskItem Then
450:            ouiItem.MarkComplete()
460:        End If
470:    End If
480:    If objTeamSettings.intRemoveAttachmentsFromOutlook <> 0 Then
490:        For intAttachment As Integer = ouiItem.Attachments.Count To 1 Step -1
500:            ouiItem.Attachments.Remove(intAttachment)
510:        Next
520:    End If
530:    ouiItem.Save()

540:    If blnNew Then
550:        Call subNotifyUsers(ouiItem, strSite, strList, strID)
560:        Call CopyMoveProcessedItemToFolder(ouiItem)
570:        If CBool(arrFields(6)) Then Call ExecuteShell(GetTicketURLToEmbedToMail(strID, strSite, strList))
580:    End If
590:    If Not CBool(arrFields(If(blnNew, 7, 6))) Then
600:        Call PopupMessage(Replace(If(blnNew, LANG_NEW_ITEM_PUBLISHED, LANG_EXISTING_ITEM_UPDATED), "[ID]", strID), ADDIN_TITLE)
610:    End If
620:    Call RefreshRibbonControls()

Cleanup:
630:    Call DeleteFileIOWithoutConfirmation(strResultFile)
640:    Exit Sub
ErrorHandler:
650:    Call subGlobalErrorHandler(Err, Erl, "mInterProcessMessages.subItemPublished", strResultFile)
660:    Resume Cleanup
    End Sub

    ''' <summary>
    ''' Sends the notice mail that the settings ask for when an item of this kind is published: to
    ''' the listed users, shown first when intDisplayEmailBeforeSending is set.
    ''' </summary>
    Private Sub subNotifyUsers(ByVal ouiItem As Object, ByVal strSite As String, ByVal strList As String, ByVal strID As String)
10:     On Error GoTo ErrorHandler
20:     Dim intNotify As Integer = 0
30:     Dim strUsers As String = ""
40:     Dim strSubject As String = ""
50:     With objTeamSettings
60:         If TypeOf ouiItem Is Outlook.MailItem Or TypeOf ouiItem Is Outlook.PostItem Then
70:             intNotify = .intNotifyTheseUsersOnNewMailPublished : strUsers = .strNotifyTheseUsersOnNewMailPublished : strSubject = LANG_NEW_MAIL_PUBLISHED
80:         ElseIf TypeOf ouiItem Is Outlook.AppointmentItem Then
90:             intNotify = .intNotifyTheseUsersOnNewAppointmentPublished : strUsers = .strNotifyTheseUsersOnNewAppointmentPublished : strSubject = LANG_NEW_APPOINTMENT_PUBLISHED
100:        ElseIf TypeOf ouiItem Is Outlook.TaskItem Then
110:            intNotify = .intNotifyTheseUsersOnNewTaskPublished : strUsers = .strNotifyTheseUsersOnNewTaskPublished : strSubject = LANG_NEW_TASK_PUBLISHED
120:        ElseIf TypeOf ouiItem Is Outlook.JournalItem Then
130:            intNotify = .intNotifyTheseUsersOnNewJournalPublished : strUsers = .strNotifyTheseUsersOnNewJournalPublished : strSubject = LANG_NEW_JOURNAL_PUBLISHED
140:        ElseIf TypeOf ouiItem Is Outlook.ContactItem Then
150:            intNotify = .intNotifyTheseUsersOnNewContactPublished : strUsers = .strNotifyTheseUsersOnNewContactPublished : strSubject = LANG_NEW_CONTACT_PUBLISHED
160:        End If
170:    End With
180:    If intNotify = 0 Or Trim(strUsers) = "" Then Exit Sub

190:    Dim ouiMail As Object = oua.CreateItem(Outlook.OlItemType.olMailItem)
200:    ouiMail.To = strUsers
210:    ouiMail.Subject = Replace(strSubject, "[ID]", strID)
220:    ouiMail.Body = Replace(Replace(Replace(LANG_MAIL_TEMPLATE, "[ID]", strID), "[X]", strList), "[Y]", OutlookCurrentUserName) & vbNewLine & GetTicketURLToEmbedToMail(strID, strSite, strList) & vbNewLine & vbNewLine & LANG_PUBLISHED_TIME & " " & Now
230:    If objTeamSettings.intDisplayEmailBeforeSending <> 0 Then
240:        ouiMail.Display()
250:    Else
260:        Call SendAutoEmail(ouiMail)
270:    End If
280:    Exit Sub
ErrorHandler:
290:    Call subGlobalErrorHandler(Err, Erl, "mInterProcessMessages.subNotifyUsers", "")
    End Sub

    ''' <summary>
    ''' The result file holds the entry IDs (one a line)|StoreID|SharePoint ID|. Each item is untagged
    ''' as Reset does, and deleted when intDeleteOutlookItem is set.
    ''' </summary>
    Private Sub subItemsRemoved(ByVal strResultFile As String)
10:     On Error GoTo ErrorHandler
20:     Dim arrFields() As String = Split(My.Computer.FileSystem.ReadAllText(strResultFile), "|")
30:     For Each strEntryID As String In Split(arrFields(0), vbNewLine)
40:         Dim ouiItem As Object = Nothing
50:         If strEntryID <> "" Then ouiItem = GetItemFromID(strEntryID, arrFields(1))
60:         If Not ouiItem Is Nothing Then
70:             Call subEmptyPublishedTagsFromOutlookItem(ouiItem)
80:             If objTeamSettings.intDeleteOutlookItem <> 0 Then Call DeleteItemFromOutlookPermanently(ouiItem)
90:         End If
100:    Next
110:    Call PopupMessage(Replace(LANG_ITEM_REMOVED_FROM_SHAREPOINT, "[ID]", arrFields(2)), ADDIN_TITLE)
120:    Call RefreshRibbonControls()

Cleanup:
130:    Call DeleteFileIOWithoutConfirmation(strResultFile)
140:    Exit Sub
ErrorHandler:
150:    Call subGlobalErrorHandler(Err, Erl, "mInterProcessMessages.subItemsRemoved", strResultFile)
160:    Resume Cleanup
    End Sub

End Module
