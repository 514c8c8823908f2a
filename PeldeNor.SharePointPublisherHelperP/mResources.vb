' Returns embedded resource text for a case-insensitively matched ID, or an empty string for
' unknown IDs.
Option Strict Off
Option Explicit On

Public Module mResources
    Public Function ExtractResourceTextContent(strRescID As String) As String
10:     Dim strOut As String = ""

20:     On Error GoTo ErrorHandle

30:     Select Case UCase(strRescID)
            Case "LANG"
40:             strOut = My.Resources.LANG.TPS.ToString
50:     End Select

60:     Return strOut

' Errors are logged, then the function exits without a set value, returning Nothing.
ErrorHandle:
80:     subGlobalErrorHandler(Err, Erl, "mResources.ExtractResourceTextContent", "")
        Exit Function
    End Function
End Module
