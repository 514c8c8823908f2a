' Publishes each item added to the watched Outlook Items collection through
' PublishNewItemToSharePoint, passing this object's key and common-list flag; errors go to
' subGlobalErrorHandler.
Imports PeldeNor.SharePointPublisherHelperP

Public Class cMonitorFolder
    ''' <summary>
    ''' ItemAdd events arrive only while this field holds an Items collection.
    ''' </summary>
    Public WithEvents ouiMailItems As Microsoft.Office.Interop.Outlook.Items
    Public strKey As String
    Public blnCommonList As Boolean

    Private Sub ouiMailItems_ItemAdd(ByVal Item As Object) Handles ouiMailItems.ItemAdd
10:     On Error GoTo L0

20:     Call PublishNewItemToSharePoint(Item, Me.strKey, Me.blnCommonList)

30:     Exit Sub
L0:
40:     Call subGlobalErrorHandler(Err, Erl, "MonitorFolder.Items.Add", "")
    End Sub

End Class
