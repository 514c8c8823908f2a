' Stands in for Outlook's folders, their items (with the ItemAdd event) and their views, over the
' mailbox store on disk.
Imports System.IO
Imports Microsoft.Office.Interop.Outlook.StandIn

Public Class MAPIFolder
    Friend ReadOnly Folder As StoreFolder

    Friend Sub New(ByVal objFolder As StoreFolder)
        Folder = objFolder
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return Folder.Name
        End Get
    End Property

    Public ReadOnly Property FolderPath As String
        Get
            Return Folder.FolderPath
        End Get
    End Property

    Public ReadOnly Property EntryID As String
        Get
            Return Folder.EntryID
        End Get
    End Property

    Public ReadOnly Property StoreID As String
        Get
            Return Folder.Store.StoreID
        End Get
    End Property

    Public ReadOnly Property DefaultItemType As OlItemType
        Get
            Return Folder.DefaultItemType
        End Get
    End Property

    Public ReadOnly Property Items As Items
        Get
            Return New Items(Folder)
        End Get
    End Property

    Public ReadOnly Property Folders As Folders
        Get
            Return New Folders(Folder.Store, Folder)
        End Get
    End Property

    ''' <summary>The parent folder; the store's top folder has the NameSpace as parent.</summary>
    Public ReadOnly Property Parent As Object
        Get
            Return If(Folder.Parent Is Nothing, New [NameSpace](Folder.Store), New MAPIFolder(Folder.Parent))
        End Get
    End Property

    Public ReadOnly Property Views As Views
        Get
            Return New Views(Folder)
        End Get
    End Property

    ''' <summary>The view last applied to the folder, else its standard view.</summary>
    Public ReadOnly Property CurrentView As View
        Get
            Return Views(If(Folder.Settings.Raw("CurrentView"), Views.StandardView(Folder)))
        End Get
    End Property

    ''' <summary>The folder chosen in the chooser, of the item type given (-1 for any); Nothing when cancelled.</summary>
    Public Shared Function Pick(ByVal objStore As MailStore, ByVal intItemType As Integer) As StoreFolder
        Dim lstFolders As List(Of StoreFolder) = objStore.AllFolders().Where(Function(f) intItemType = -1 OrElse f.DefaultItemType = intItemType).ToList()
        Dim lstChosen As List(Of Integer) = Chooser.Choose("Select Folder", lstFolders.Select(Function(f) f.FolderPath), False)
        Return If(lstChosen Is Nothing OrElse lstChosen.Count = 0, Nothing, lstFolders(lstChosen(0)))
    End Function
End Class

Public Class Folders
    Inherits ObjectList

    Friend ReadOnly objStore As MailStore
    Friend ReadOnly objParent As StoreFolder

    ''' <summary>The sub-folders of objParentIn; with Nothing, the store's top folder.</summary>
    Friend Sub New(ByVal objStoreIn As MailStore, ByVal objParentIn As StoreFolder)
        objStore = objStoreIn
        objParent = objParentIn
    End Sub

    Protected Overrides Function List() As IList
        If objParent Is Nothing Then Return {New MAPIFolder(objStore.RootFolder)}
        Return objParent.SubFolders().Select(Function(f) New MAPIFolder(f)).ToList()
    End Function

    Public Function Add(ByVal Name As String, Optional ByVal Type As Object = Nothing) As MAPIFolder
        Return New MAPIFolder(objParent.AddFolder(Name, Type))
    End Function
End Class

Public Class Items
    Inherits ObjectList

    Private Shared ReadOnly lstLive As New List(Of WeakReference)
    Friend ReadOnly objFolder As StoreFolder

    ''' <summary>Raised for an item newly saved, moved or copied into the folder.</summary>
    Public Event ItemAdd(ByVal Item As Object)

    Friend Sub New(ByVal objFolderIn As StoreFolder)
        objFolder = objFolderIn
        SyncLock lstLive
            lstLive.RemoveAll(Function(w) Not w.IsAlive)
            lstLive.Add(New WeakReference(Me))
        End SyncLock
    End Sub

    Protected Overrides Function List() As IList
        Return objFolder.Items().Select(AddressOf OutlookItem.Wrap).ToList()
    End Function

    ''' <summary>A new, unsaved item: of the folder's type, an OlItemType, or a message class.</summary>
    Public Function Add(Optional ByVal Type As Object = Nothing) As Object
        Return OutlookItem.Wrap(objFolder.NewItem(If(TypeOf Type Is String, CStr(Type), StoreFolder.MessageClassOf(If(Type Is Nothing, objFolder.DefaultItemType, CInt(Type))))))
    End Function

    ''' <summary>Raises ItemAdd on every live Items of the item's folder in this process.</summary>
    Friend Shared Sub RaiseItemAdd(ByVal objItem As StoreItem)
        Dim lstTargets As List(Of Items)
        SyncLock lstLive
            lstTargets = lstLive.Select(Function(w) TryCast(w.Target, Items)).Where(Function(i) i IsNot Nothing AndAlso i.objFolder.Dir = objItem.Folder.Dir).ToList()
        End SyncLock
        For Each objItems In lstTargets
            objItems.OnItemAdd(OutlookItem.Wrap(StoreItem.Load(objItem.Folder, objItem.FilePath)))
        Next
    End Sub

    Private Sub OnItemAdd(ByVal ouiItem As Object)
        RaiseEvent ItemAdd(ouiItem)
    End Sub
End Class

''' <summary>A folder's view: its XML is kept in the folder's .views directory when saved.</summary>
Public Class View
    Private ReadOnly objFolder As StoreFolder

    Public ReadOnly Property Name As String
    Public Property XML As String

    Friend Sub New(ByVal objFolderIn As StoreFolder, ByVal strName As String, ByVal strXML As String)
        objFolder = objFolderIn
        Name = strName
        XML = strXML
    End Sub

    Private ReadOnly Property FilePath As String
        Get
            Return Path.Combine(objFolder.Dir, ".views", Name & ".xml")
        End Get
    End Property

    Public Sub Save()
        Directory.CreateDirectory(Path.GetDirectoryName(FilePath))
        File.WriteAllText(FilePath, XML)
    End Sub

    Public Sub Apply()
        Dim objSettings As StoreItem = objFolder.Settings
        objSettings.Raw("CurrentView") = Name
        objSettings.Write()
    End Sub

    ''' <summary>A view of one's own can be deleted; the standard view cannot.</summary>
    Public Sub Delete()
        If Not File.Exists(FilePath) Then Throw New System.Runtime.InteropServices.COMException("The standard view cannot be deleted.")
        File.Delete(FilePath)
    End Sub
End Class

Public Class Views
    Inherits ObjectList

    Private ReadOnly objFolder As StoreFolder

    Friend Sub New(ByVal objFolderIn As StoreFolder)
        objFolder = objFolderIn
    End Sub

    ''' <summary>The view a folder of this item type shows before any other is applied.</summary>
    Friend Shared Function StandardView(ByVal objFolder As StoreFolder) As String
        Return {"Messages", "Calendar", "Address Cards", "Simple List", "Timeline", "Icons", "Messages", "Address Cards"}(objFolder.DefaultItemType)
    End Function

    Protected Overrides Function List() As IList
        Dim lstViews As New List(Of View) From {New View(objFolder, StandardView(objFolder), "")}
        Dim strDir As String = Path.Combine(objFolder.Dir, ".views")
        If Directory.Exists(strDir) Then lstViews.AddRange(Directory.GetFiles(strDir, "*.xml").OrderBy(Function(s) s).Select(Function(s) New View(objFolder, Path.GetFileNameWithoutExtension(s), File.ReadAllText(s))))
        Return lstViews
    End Function

    Public Function Add(ByVal Name As String, ByVal ViewType As OlViewType, Optional ByVal SaveOption As OlViewSaveOption = OlViewSaveOption.olViewSaveOptionThisFolderEveryone) As View
        If List().Cast(Of View).Any(Function(v) String.Equals(v.Name, Name, StringComparison.OrdinalIgnoreCase)) Then Throw New System.Runtime.InteropServices.COMException("A view named " & Name & " already exists.")
        Return New View(objFolder, Name, "")
    End Function
End Class
