Imports AddinExpress.MSO
Imports Microsoft.Office.Interop
Imports PeldeNor.SharePointPublisherHelperP

''' <summary>
''' Settings… > Advanced Team Options in the running add-in.
''' </summary>
Public Class AddinSettingsTests

    ''' <summary>
    ''' Finds the control on its tab page, which the user brings to the front first.
    ''' </summary>
    Private Shared Function Show(frmDialog As Form, strName As String) As Control
        ' Controls.Find searches every nested control, and (0) takes the first match, so a
        ' misspelled name throws IndexOutOfRangeException here instead of returning Nothing.
        Dim objControl As Control = frmDialog.Controls.Find(strName, True)(0)
        Dim objPage As Control = objControl.Parent
        ' Walks up the parent chain until it reaches a TabPage or runs out of parents; a control
        ' that isn't on any tab page leaves objPage as Nothing, and no tab is switched.
        Do Until objPage Is Nothing OrElse TypeOf objPage Is TabPage
            objPage = objPage.Parent
        Loop
        ' The TabPage's parent is taken to be a TabControl. Selecting the page makes the control
        ' visible, and Button.PerformClick does nothing for a control that can't be selected.
        If objPage IsNot Nothing Then CType(objPage.Parent, TabControl).SelectedTab = CType(objPage, TabPage)
        Return objControl
    End Function

    Private Shared Sub Check(frmDialog As Form, strName As String)
        ' Checked is set late-bound so the same helper ticks a CheckBox and a RadioButton ("chk…"
        ' and "opt…") without a shared type to cast to.
        CallByName(Show(frmDialog, strName), "Checked", CallType.Let, True)
    End Sub

    Private Shared Sub Click(frmDialog As Form, strName As String)
        CType(Show(frmDialog, strName), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub OptionsChosenInTheDialogAreSavedForBothPrograms()
        ' Reset comes before the session starts, so the session and the read-back below see only
        ' what this test writes.
        TestEnvironment.Reset()
        Using objSession As New AddinSession
            ' The Projects folder and the contact give the two choosers an entry to offer: the
            ' folder path for the mail chooser and a contact address for the user chooser.
            objSession.oufInbox.Folders.Add("Projects")
            With objSession.oua.CreateItem(Outlook.OlItemType.olContactItem)
                .FullName = "Dora Dean"
                .Email1Address = "dora@example.com"
                .Save()
            End With
            ' The user ticks Hide Progress, picks a folder to move published mail to and a user to
            ' notify, and saves; each chooser offers its entries in a list.
            Dim fncUser = Function(frmDialog As Form) As DialogResult
                              ' The steps are posted with BeginInvoke, so they run from the
                              ' settings dialog's own message loop once it is shown. Each option
                              ' is ticked before its chooser button is clicked, and cmdSave comes
                              ' last.
                              If frmDialog.Name = "frmSettings" Then
                                  frmDialog.BeginInvoke(
                                      Sub()
                                          Check(frmDialog, "chkHideProgressDialog")
                                          Check(frmDialog, "optMoveToThisFolder")
                                          Click(frmDialog, "cmdBrowseMail")
                                          Check(frmDialog, "chkNotifyUsersOnNewMailPublished")
                                          Click(frmDialog, "cmdNotifyUsersOnNewMailPublished")
                                          Click(frmDialog, "cmdSave")
                                      End Sub)
                                  Return DialogResult.None
                              End If
                              ' Any other dialog must hold exactly one ListBox; Single throws
                              ' otherwise.
                              Dim lstChoices = frmDialog.Controls.OfType(Of ListBox)().Single()
                              ' FindStringExact gives -1 when the folder path isn't listed, and
                              ' Math.Max turns that into 0. So the folder chooser picks
                              ' "\\Mailbox\Inbox\Projects", and the user chooser, which doesn't
                              ' list that path, picks its first entry.
                              lstChoices.SelectedIndex = Math.Max(lstChoices.FindStringExact("\\Mailbox\Inbox\Projects"), 0)
                              Return DialogResult.OK
                          End Function
            Using objDialogs As New Dialogs(fncUser)
                ' Raises the click of the ribbon button captioned LANG_dnAdvanced, which opens the
                ' settings dialog while this call runs.
                objSession.objAddin.GetContainer().Components.OfType(Of ADXRibbonButton)().First(Function(b) b.Caption = LANG_dnAdvanced).RaiseOnClick()
                ' Only the part of each Seen entry before the first colon is compared: the
                ' settings dialog first, then the two choosers in the order their buttons were
                ' clicked.
                Assert.Equal({"frmSettings", "Form", "Form"}, objDialogs.Seen.Select(Function(s) s.Split(":"c)(0)))
            End Using
        End Using

        ' A new cGlobalSettings read after both Using blocks have ended shows what was stored, not
        ' what the session still held in memory.
        Dim objSaved As New cGlobalSettings
        objSaved.ReadSettings(False)
        ' -1 is how a ticked option is stored (Visual Basic's True as an integer).
        Assert.Equal({-1, 4, -1}, {objSaved.intHideProgressBar, objSaved.intMoveCopyProcessedItemsTo, objSaved.intNotifyTheseUsersOnNewMailPublished})
        Assert.Equal({"\\Mailbox\Inbox\Projects", "dora@example.com"}, {objSaved.strMoveProcessedItemsToFolderMail, objSaved.strNotifyTheseUsersOnNewMailPublished})
    End Sub

End Class
