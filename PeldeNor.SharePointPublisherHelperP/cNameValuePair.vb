''' <summary>
''' One value for a SharePoint item: a field and its value, or an attachment, whose FieldValue is
''' the path of its saved file.
''' </summary>
Public Class cNameValuePair
    Public FieldName As String
    Public FieldValue As Object
    ''' <summary>
    ''' Content-ID of an image embedded in the body; empty for an ordinary attachment.
    ''' </summary>
    Public CID As String
    ''' <summary>
    ''' Attachment size in bytes; 0 when not known.
    ''' </summary>
    Public Size As Integer
End Class
