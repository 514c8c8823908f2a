''' <summary>
''' Lets the user tick entries from a cOutlookFields list and hands the ticked ones back to the
''' caller. LoadFields must run first: it sets the captions, keeps the passed cOutlookFields and
''' fills lstFields through its ToListBox, which gives Confirm a dictionary to match against. On
''' Confirm, the text of each checked item is used as a key into the original dicList, and each
''' field that is found and is not Nothing is added under that same key to the public
''' objSelectedFields. Both buttons set DialogResult and only hide the form, so the caller can still
''' read objSelectedFields afterwards.
''' </summary>
Public Class frmChooseFieldsToBeCreated

    Dim objOriginalFields As cOutlookFields
    Public objSelectedFields As New cOutlookFields

    Public Sub LoadFields(ByVal OutlookFields As cOutlookFields)
        Const THIS_FILE As String = "frmChooseFieldsToBeCreated"
10:     On Error GoTo HandleError

        setupCaptions()
        'keep a list of original field objects.
        objOriginalFields = OutlookFields
20:     OutlookFields.ToListBox(lstFields)
30:     Exit Sub
HandleError:
40:     subGlobalErrorHandler(Err, Erl, THIS_FILE & ".LoadFields", "")

    End Sub

    Private Sub setupCaptions()
        Me.cmdConfirm.Text = mLanguages.LANG_CONFIRM
        Me.cmdCancel.Text = mLanguages.LANG_CANCEL
        Me.lblSelectFields.Text = mLanguages.LANG_CHOOSE_FIELDS_FOR_AUTO_CREATION_IN_SP
        Me.Text = mLanguages.LANG_CHOOSE_OUTLOOK_FIELDS
    End Sub

    Private Sub frmChooseFieldsToBeCreated_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub


    Private Sub cmdInsert_Click(sender As System.Object, e As System.EventArgs) Handles cmdConfirm.Click
        Const THIS_FILE As String = "frmChooseFieldsToBeCreated"
10:     On Error GoTo HandleError

        'get the selected ones by traversing the listbox one more time.

30:     Dim c As CheckedListBox.CheckedItemCollection
40:     c = Me.lstFields.CheckedItems
        Dim objField As cOutlookField

50:     For Each f As String In Me.lstFields.CheckedItems

60:         If objOriginalFields.dicList.ContainsKey(f) Then

70:             objField = objOriginalFields.dicList.Item(f)

80:             If Not objField Is Nothing Then

90:                 objSelectedFields.dicList.Add(f, objField)

100:            End If
110:        End If
120:    Next

130:

260:    Me.DialogResult = Windows.Forms.DialogResult.OK

270:    Me.Hide()

280:    Exit Sub
HandleError:
290:    subGlobalErrorHandler(Err, Erl, THIS_FILE & ".cmdInsert_Click", "")

    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub
End Class
