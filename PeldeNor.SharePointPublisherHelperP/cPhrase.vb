''' <summary>
''' Pairs a language constant string with the phrase text that goes with it.
''' </summary>
Public Class cPhrase
    Public LangConstant As String
    Public LangPhrase As String
End Class
