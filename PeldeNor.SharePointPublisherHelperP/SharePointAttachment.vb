''' <summary>
''' Carries one attachment's size, URL, local path and server-relative URL as public fields.
''' </summary>
Public Class SharePointAttachment

    Public FileSize As Integer
    Public FileUrl As String
    Public FileLocalPath As String
    Public ServerRelativeUrl As String

End Class
