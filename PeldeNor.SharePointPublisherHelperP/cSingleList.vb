''' <summary>
''' Keeps a set of unique strings in dicList, each stored as both key and value, and converts it to
''' and from colon-, tab- or custom-separated text, a one-column array, a grid's first column and
''' list-box items. Loaders skip blanks and duplicates, and only FromString sorts afterward. Every
''' method passes errors, with the Erl line number, to subGlobalErrorHandler.
''' </summary>
Public Class cSingleList
    ''' <summary>
    ''' SortDictionary, FromArray and ToObject swap in a new dictionary, so an outside reference to
    ''' the old one goes stale.
    ''' </summary>
    Public dicList As Dictionary(Of String, String) = New Dictionary(Of String, String)
    Public ListName As String
    ''' <summary>
    ''' Rebuilds dicList by adding entries in ascending key order, and the export methods' Values
    ''' enumeration relies on that order. The old dictionary is cleared before it is replaced.
    ''' </summary>
    Private Sub SortDictionary()
10:     On Error GoTo ErrorExit
20:     Dim k As List(Of String) = dicList.Keys.ToList()
30:     Dim dt As Dictionary(Of String, String) = New Dictionary(Of String, String)
40:     Dim strCode As String = ""

        ' The default string comparer makes the order culture-sensitive, so 'a' sorts before 'B'.
        k.Sort()
        Dim key As String = ""
50:     For Each key In k
60:         If dicList.ContainsKey(key) Then
70:             strCode = dicList(key)
80:             dt.Add(key, strCode)
90:         End If
100:    Next

110:    dicList.Clear()
120:    dicList = dt
130:    Exit Sub
ErrorExit:
140:    subGlobalErrorHandler(Err, Erl, "SortDictionary", "")
    End Sub
    ''' <summary>
    ''' Merges into the existing entries instead of replacing them. Each piece is decoded and
    ''' trimmed before the duplicate check, so 'x: x' gives one entry if decoding leaves it
    ''' unchanged.
    ''' </summary>
    Public Sub FromString(strLists As String)
10:     Dim arrList, varItem
20:     Dim strItem = ""
30:     On Error GoTo ErrorExit
40:     If Not strLists = "" Then
50:         arrList = Split(strLists, ":")
60:         For Each varItem In arrList
70:             If varItem <> "" Then
80:                 strItem = Trim(DecodeValue(CStr(varItem)))
90:                 If Not dicList.ContainsKey(strItem) Then
100:                    dicList.Add(strItem, strItem)
110:                End If
120:            End If
130:        Next varItem
140:    End If
150:    SortDictionary()
160:    Exit Sub
ErrorExit:
170:    subGlobalErrorHandler(Err, Erl, "SingleList.SetString", "")
    End Sub
    ''' <summary>
    ''' An empty list leaves one unset slot, so Join returns an empty string. Entries a and b give
    ''' 'a:b'.
    ''' </summary>
    Public Function ToStringText() As String
10:     Dim varList As Object, ic As Integer
20:     Dim strText As String
50:     On Error GoTo ErrorExit
60:     If dicList.Count > 0 Then
70:         ReDim varList(0 To dicList.Count - 1)
80:     Else
90:         ReDim varList(0 To 0)
100:    End If
110:    For Each it As String In dicList.Values
120:        varList(ic) = Trim(it)
130:        ic = ic + 1
140:    Next it
150:    strText = Join(varList, ":")


160:    ToStringText = Trim(strText)
170:    Exit Function
ErrorExit:
180:    subGlobalErrorHandler(Err, Erl, "SingleList.GetString", "")
    End Function
    ''' <summary>
    ''' Blank values are skipped without shrinking the Count-by-1 array, so trailing rows may stay
    ''' Nothing.
    ''' </summary>
    Public Function ToArray() As Object
10:     Dim iCount As Integer
20:     Dim varList As Object
40:     On Error GoTo ErrorExit
50:     ReDim varList(0 To dicList.Count - 1, 0 To 0)

60:     For Each it As String In dicList.Values
70:         If Not it = "" Then
80:             varList(iCount, 0) = Trim(it)
90:             iCount = iCount + 1
100:        End If
110:    Next it
120:    ToArray = varList
130:    Exit Function
ErrorExit:
140:    subGlobalErrorHandler(Err, Erl, "SingleList.GetArray", "")
    End Function
    ''' <summary>
    ''' Replaces the list with the trimmed non-blank items of any enumerable, and walks a
    ''' two-dimensional array element by element. No sorting follows.
    ''' </summary>
    Public Sub FromArray(ArrayToSplit As Object)
10:     On Error GoTo ErrorExit
20:     dicList = New Dictionary(Of String, String)
30:     For Each it As Object In ArrayToSplit
40:         If Not Trim(it) = "" Then
50:             If Not dicList.ContainsKey(Trim(it)) Then
60:                 dicList.Add(Trim(it), Trim(it))
70:             End If
80:         End If
90:     Next
100:    Exit Sub
ErrorExit:
110:    subGlobalErrorHandler(Err, Erl, "SingleList.SetArray", "")
    End Sub
    ''' <summary>
    ''' Loads rather than exports: it reads column 0 of the late-bound fps.ActiveSheet from row 0 to
    ''' NonEmptyRowCount + 1 inclusive, without trimming. With NonEmptyRowCount 3, rows 0 to 4 are
    ''' read.
    ''' </summary>
    Public Sub ToObject(fps As Object)
10:     Dim lRows As Long
20:     Dim strItem As String
30:     On Error GoTo ErrorExit
40:     dicList = New Dictionary(Of String, String)

50:     For lRows = 0 To (fps.ActiveSheet.NonEmptyRowCount + 1)
60:         strItem = fps.ActiveSheet.GetText(lRows, 0)
70:         If Not strItem = "" Then
80:             If Not dicList.ContainsKey(strItem) Then
90:                 dicList.Add(strItem, strItem)
100:            End If
110:        End If
120:    Next lRows
130:    Exit Sub
ErrorExit:
140:    subGlobalErrorHandler(Err, Erl, "SingleList.ToObject", "")
    End Sub
    ''' <summary>
    ''' Skips blank values and appends a tab and a space, so entries a and b give a, tab, b, tab,
    ''' space.
    ''' </summary>
    Public Function ToStringTab() As String
10:     Dim varList As Object, ic As Integer
20:     Dim strText, strListItem As String
50:     On Error GoTo ErrorExit
60:     If dicList.Count > 0 Then
70:         ReDim varList(0 To dicList.Count - 1)
80:     Else
90:         ReDim varList(0 To 0)
100:    End If
110:    For Each it As Object In dicList.Values
120:        If Not Trim$(CStr(it)) = "" Then
130:            varList(ic) = Trim(CStr(it))
140:            ic = ic + 1
150:        End If
160:    Next it
170:    strText = Join(varList, vbTab)


180:    ToStringTab = Trim(strText) & vbTab & " "
190:    Exit Function
ErrorExit:
200:    subGlobalErrorHandler(Err, Erl, "SingleList.GetString", "")
    End Function
    ''' <summary>
    ''' Appends to LB without clearing it, then adds one empty item. Errors are logged under the tag
    ''' HourlyRates.ToListbox.
    ''' </summary>
    Public Sub ToListbox(ByRef LB As ListBox)
10:     Dim ic As Integer
30:     On Error GoTo ErrorExit
40:     For Each it As Object In dicList.Values
50:         If Not Trim(CStr(it)) = "" Then
60:             LB.Items.Add(Trim(CStr(it)))
70:             ic = ic + 1
80:         End If
90:     Next it
100:    LB.Items.Add("")
110:    Exit Sub
ErrorExit:
120:    subGlobalErrorHandler(Err, Erl, "HourlyRates.ToListbox", "")
    End Sub

    ''' <summary>
    ''' With the default CRLF separator, entries a and b give two lines.
    ''' </summary>
    Public Function ToString2(Optional strSeparator As String = vbCrLf) As String
10:     Dim varList As Object, ic As Integer
20:     Dim strText As String
50:     On Error GoTo ErrorExit
60:     If dicList.Count > 0 Then
70:         ReDim varList(0 To dicList.Count - 1)
80:     Else
90:         ReDim varList(0 To 0)
100:    End If
110:    For Each it As String In dicList.Values
120:        varList(ic) = Trim(it)
130:        ic = ic + 1
140:    Next it
150:    strText = Join(varList, strSeparator)


160:    ToString2 = Trim(strText)
170:    Exit Function
ErrorExit:
180:    subGlobalErrorHandler(Err, Erl, "SingleList.GetString", "")
    End Function
End Class
