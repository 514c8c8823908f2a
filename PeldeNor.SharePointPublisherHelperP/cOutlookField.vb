''' <summary>
''' One Outlook field offered for mapping.
''' </summary>
Public Class cOutlookField
    Public FieldName As String
    ''' <summary>
    ''' Outlook's property type code, or 1000000 for Note and 2000000 for Choice.
    ''' </summary>
    Public FieldType As Integer
    Public UserDefined As Boolean
    Public SharePointField As String

    ''' <summary>
    ''' The type's display name.
    ''' </summary>
    Public ReadOnly Property DataType As String
        Get
            Return GetDataType(FieldType)
        End Get
    End Property
End Class
