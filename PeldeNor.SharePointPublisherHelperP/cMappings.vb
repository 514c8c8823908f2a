''' <summary>
''' The field mapping of one configured list, kept in the list's record as text.
''' </summary>
Public Class cMappings

    ''' <summary>
    ''' Keyed by Outlook field.
    ''' </summary>
    Public dicList As New Dictionary(Of String, cMapping)

    ''' <summary>
    ''' Callers check dicList for the field first; a field with no mapping raises.
    ''' </summary>
    Public Function GetSharePointField(ByVal strOutlookField As String) As String
        Return dicList(strOutlookField).SharePointField
    End Function

    ''' <summary>
    ''' Reads what ToStringText writes. A part without its ";" is skipped, and the first mapping of
    ''' an Outlook field is kept.
    ''' </summary>
    Public Sub FromString(ByVal StringToParse As String)
10:     On Error GoTo L0
        Dim arrItem() As String
        Dim objMapping As cMapping

20:     For Each strItem As String In Split(StringToParse, ":")
30:         arrItem = Split(strItem, ";")
40:         If UBound(arrItem) = 1 Then
50:             objMapping = New cMapping
60:             objMapping.OutlookField = DecodeMappingValue(arrItem(0))
70:             objMapping.SharePointField = DecodeMappingValue(arrItem(1))
80:             If Not dicList.ContainsKey(objMapping.OutlookField) Then dicList.Add(objMapping.OutlookField, objMapping)
90:         End If
100:    Next

110:    Exit Sub
L0:
120:    subGlobalErrorHandler(Err, Erl, "cMappings.FromString", "")
    End Sub

    ''' <summary>
    ''' Each mapping as Outlook field;SharePoint field, joined by ":". The text goes into a
    ''' configured list's record, whose separators are "|" and "#SEP#", so EncodeValue hides "|"
    ''' and "#" is written as _HASH_.
    ''' </summary>
    Public Function ToStringText() As String
        Dim strText As String = ""
        For Each objMapping As cMapping In dicList.Values
            If strText <> "" Then strText &= ":"
            strText &= EncodeMappingValue(objMapping.OutlookField) & ";" & EncodeMappingValue(objMapping.SharePointField)
        Next
        Return strText
    End Function

    Private Function EncodeMappingValue(ByVal strValue As String) As String
        Return Replace(EncodeValue(strValue), "#", "_HASH_")
    End Function

    Private Function DecodeMappingValue(ByVal strValue As String) As String
        Return DecodeValue(Replace(strValue, "_HASH_", "#"))
    End Function

End Class

Public Class cMapping
    Public OutlookField As String
    ''' <summary>
    ''' The SharePoint field's internal name.
    ''' </summary>
    Public SharePointField As String
End Class
