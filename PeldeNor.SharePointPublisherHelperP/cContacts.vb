''' <summary>
''' Holds a set of contacts keyed by full name and converts it to and from text. FromString builds
''' the dictionary from a slash-separated string. Emails and Names join the entries back into one
''' string, and ToListBox writes them into a list box. Runtime errors go to subGlobalErrorHandler,
''' after which Emails and Names return an empty string.
''' </summary>
Public Class cContacts

    ''' <summary>
    ''' FromString keys each entry by the same text it stores as FullName.
    ''' </summary>
    Public dicList As Dictionary(Of String, cContact)

    Public Sub New()
        dicList = New Dictionary(Of String, cContact)()
    End Sub

    ''' <summary>
    ''' An empty email leaves ret empty, so the next email is added without a leading ";"; "a@x" and
    ''' "b@x" give "a@x;b@x".
    ''' </summary>
    Public Function Emails() As String

10:    Emails = ""
20:    Dim con As cContact

30:    Dim ret As String = ""

50:    On Error GoTo LocalError


60:    Dim curItm As String = ""

70:    For Each con In dicList.Values

80:        curItm = con.Email

90:        If ret = "" Then
100:            ret = curItm
110:        Else
120:            ret = ret & ";" & curItm
130:        End If
140:    Next

150:    Emails = ret
160:    con = Nothing

170:    Exit Function

LocalError:

180:    subGlobalErrorHandler(Err, Erl, "Contacts.Emails", "")

    End Function

    ''' <summary>
    ''' Joins FullName with "/", the same format FromString splits, so names round-trip.
    ''' </summary>
    Public Function Names() As String

10:    Names = ""
20:    Dim con As cContact

30:    Dim ret As String = ""

40:    On Error GoTo LocalError

50:    For Each con In dicList.Values

60:        If ret = "" Then
70:            ret = con.FullName
80:        Else
90:            ret = ret & "/" & con.FullName
100:        End If
110:    Next

120:    Names = ret
130:    con = Nothing

140:    Exit Function

LocalError:

150:    subGlobalErrorHandler(Err, Erl, "Contacts.Names", "")

    End Function

    ''' <summary>
    ''' Replaces the whole dictionary. "Ann/Bob/Ann" gives the keys Ann and Bob, because ContainsKey
    ''' skips the second Ann. An empty string gives one entry with an empty name.
    ''' </summary>
    Public Sub FromString(strTechs As String)

10:    On Error GoTo LocalError

30:    Dim curVal As String = ""

40:    dicList = New Dictionary(Of String, cContact)()
50:    Dim LoS As Object

60:    LoS = Split(strTechs, "/")

70:    For Each iLine As String In LoS

80:        curVal = iLine
90:        Dim iC As New cContact
100:        iC.FullName = curVal
110:        If Not dicList.ContainsKey(curVal) Then
120:            dicList.Add(curVal, iC)
130:        End If
140:    Next

150:    Exit Sub

LocalError:
160:    subGlobalErrorHandler(Err, Erl, "Contacts.FromString", "")
    End Sub

    ''' <summary>
    ''' Appends to LB without clearing it and skips Nothing entries and blank names, such as the one
    ''' an empty FromString input creates.
    ''' </summary>
    Public Sub ToListBox(ByRef LB As ListBox)

30:    Dim aCon As cContact = Nothing

40:    On Error GoTo LocalError
50:    If dicList.Count > 0 Then

60:        For Each aCon In dicList.Values
70:            If Not IsNothing(aCon) Then
80:                If Trim(aCon.FullName) <> vbNullString Then
90:                    LB.Items.Add(aCon.FullName)
100:                End If
110:            End If
120:        Next
150:    End If

160:    aCon = Nothing

170:    Exit Sub

LocalError:

180:    subGlobalErrorHandler(Err, Erl, "Contacts.ToListBox", "")

    End Sub


End Class
