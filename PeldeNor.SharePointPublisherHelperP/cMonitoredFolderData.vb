''' <summary>
''' One Outlook folder whose new items are published automatically.
''' </summary>
Public Class cMonitoredFolderData
    ''' <summary>
    ''' 0 while monitoring is switched off.
    ''' </summary>
    Public Active As Integer
    Public FolderPath As String = ""
    ''' <summary>
    ''' The list's caption, "&lt;List&gt; (&lt;Site&gt;)", or for a common list "Common List - " before it.
    ''' </summary>
    Public SharePointList As String = ""
    Public objConfiguredList As cConfiguredList
End Class

Public Class cMonitoredFolderDataList

    ''' <summary>
    ''' Keyed by folder path.
    ''' </summary>
    Public dicList As New Dictionary(Of String, cMonitoredFolderData)

    ''' <summary>
    ''' Reads what ToStringText writes. objConfiguredList is not part of the text: cGlobalSettings
    ''' finds it again from the caption.
    ''' </summary>
    Public Sub FromString(ByVal StringToParse As String)
10:     On Error GoTo L0
        Dim arrItem() As String
        Dim objFolderData As cMonitoredFolderData

20:     If StringToParse = "" Then Exit Sub
30:     For Each strItem As String In Split(StringToParse, ":")
40:         arrItem = Split(strItem, ";")
50:         objFolderData = New cMonitoredFolderData
60:         objFolderData.FolderPath = DecodeValue(arrItem(0))
70:         objFolderData.SharePointList = DecodeValue(arrItem(1))
80:         objFolderData.Active = CInt(arrItem(2))
90:         If Not dicList.ContainsKey(objFolderData.FolderPath) Then dicList.Add(objFolderData.FolderPath, objFolderData)
100:    Next

110:    Exit Sub
L0:
120:    subGlobalErrorHandler(Err, Erl, "cMonitoredFolderDataList.FromString", "")
    End Sub

    ''' <summary>
    ''' Each folder as path;caption;active, joined by ":", with EncodeValue hiding those separators.
    ''' </summary>
    Public Function ToStringText() As String
        Dim strText As String = ""
        For Each objFolderData As cMonitoredFolderData In dicList.Values
            If strText <> "" Then strText &= ":"
            strText &= EncodeValue(objFolderData.FolderPath) & ";" & EncodeValue(objFolderData.SharePointList) & ";" & objFolderData.Active
        Next
        Return strText
    End Function

End Class
