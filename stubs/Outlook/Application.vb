' Stands in for Outlook's Application, NameSpace and windows (explorers, inspectors and the
' selection) over the mailbox store on disk.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Outlook.StandIn

Public Interface _Application
    ReadOnly Property Session As [NameSpace]
    ReadOnly Property Version As String
    ReadOnly Property Explorers As Explorers
    ReadOnly Property Inspectors As Inspectors
    Function ActiveExplorer() As Explorer
    Function ActiveInspector() As Inspector
    Function ActiveWindow() As Object
    Function GetNamespace(ByVal Type As String) As [NameSpace]
    Function CreateItem(ByVal ItemType As OlItemType) As Object
    Function CreateObject(ByVal ObjectName As String) As Object
    Sub Quit()
End Interface

<CoClass(GetType(ApplicationClass))>
Public Interface Application
    Inherits _Application
End Interface

''' <summary>Outlook as started on the store that OUTLOOK_STANDIN_STORE names when it is made.</summary>
<ProgId("Outlook.Application")>
Public Class ApplicationClass
    Implements Application

    Private ReadOnly ounSession As New [NameSpace](MailStore.Open())

    Public ReadOnly Property Session As [NameSpace] Implements _Application.Session
        Get
            Return ounSession
        End Get
    End Property

    Public ReadOnly Property Version As String Implements _Application.Version
        Get
            ' The version is fixed in this stub, whereas Outlook reports the version actually
            ' installed, build number included.
            Return "16.0.0.0"
        End Get
    End Property

    Public ReadOnly Property Explorers As Explorers Implements _Application.Explorers
        Get
            Return New Explorers(ounSession.Store)
        End Get
    End Property

    Public ReadOnly Property Inspectors As Inspectors Implements _Application.Inspectors
        Get
            Return New Inspectors(ounSession.Store)
        End Get
    End Property

    ''' <summary>The explorer in front; Outlook's main window opens on the Inbox when there is none.</summary>
    Public Function ActiveExplorer() As Explorer Implements _Application.ActiveExplorer
        Dim objStore As MailStore = ounSession.Store
        If TypeOf objStore.ActiveWindow Is Explorer Then Return objStore.ActiveWindow
        ' Outlook gives Nothing when no explorer is open. This stub instead adds one on the Inbox,
        ' displays it and makes it the active window, so the line below finds at least one
        ' explorer.
        If objStore.Explorers.Count = 0 Then Explorers.Add(ounSession.GetDefaultFolder(OlDefaultFolders.olFolderInbox)).Display()
        Return objStore.Explorers(objStore.Explorers.Count - 1)
    End Function

    Public Function ActiveInspector() As Inspector Implements _Application.ActiveInspector
        Dim objStore As MailStore = ounSession.Store
        If TypeOf objStore.ActiveWindow Is Inspector Then Return objStore.ActiveWindow
        Return objStore.Inspectors.LastOrDefault()
    End Function

    Public Function ActiveWindow() As Object Implements _Application.ActiveWindow
        ' With no window open, this falls through to ActiveExplorer and so opens an explorer,
        ' where Outlook gives Nothing.
        Return If(ounSession.Store.ActiveWindow, ActiveExplorer())
    End Function

    Public Function GetNamespace(ByVal Type As String) As [NameSpace] Implements _Application.GetNamespace
        ' Type is ignored and the one NameSpace comes back for any string, whereas Outlook
        ' supports only "MAPI".
        Return ounSession
    End Function

    ''' <summary>A new, unsaved item; saved, it goes to the default folder of its type (mail to Drafts).</summary>
    Public Function CreateItem(ByVal ItemType As OlItemType) As Object Implements _Application.CreateItem
        ' The table is indexed by OlItemType and holds OlDefaultFolders numbers. A note (5) maps
        ' to 16, Drafts, whereas Outlook saves a new note to the Notes folder.
        Dim intFolder As Integer = {16, 9, 10, 13, 11, 16, 6, 10}(ItemType)
        Return OutlookItem.Wrap(ounSession.Store.DefaultFolder(intFolder).NewItem(StoreFolder.MessageClassOf(ItemType)))
    End Function

    Public Function CreateObject(ByVal ObjectName As String) As Object Implements _Application.CreateObject
        Return Interaction.CreateObject(ObjectName)
    End Function

    ''' <summary>
    ''' Quit here only closes the windows, discarding unsaved inspector edits, and leaves this
    ''' object and its store usable, whereas Outlook's Quit shuts the application down.
    ''' </summary>
    Public Sub Quit() Implements _Application.Quit
        For Each objWindow As Object In ounSession.Store.Inspectors.ToArray()
            objWindow.Close(OlInspectorClose.olDiscard)
        Next
        For Each objWindow As Object In ounSession.Store.Explorers.ToArray()
            objWindow.Close()
        Next
    End Sub
End Class

Public Class [NameSpace]
    Friend ReadOnly Store As MailStore

    Friend Sub New(ByVal objStore As MailStore)
        Store = objStore
    End Sub

    ''' <summary>The store itself, which an RDO session attaches to.</summary>
    Public ReadOnly Property MAPIOBJECT As Object
        Get
            Return Store
        End Get
    End Property

    ''' <summary>The store's top folder, named as the store.</summary>
    Public ReadOnly Property Folders As Folders
        Get
            Return New Folders(Store, Nothing)
        End Get
    End Property

    Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
        Return New MAPIFolder(Store.DefaultFolder(FolderType))
    End Function

    Public Function GetFolderFromID(ByVal EntryIDFolder As String, Optional ByVal EntryIDStore As Object = Nothing) As MAPIFolder
        Return New MAPIFolder(CType(If(EntryIDStore Is Nothing, Store, MailStore.FromStoreID(EntryIDStore)).FromEntryID(EntryIDFolder), StoreFolder))
    End Function

    Public Function GetItemFromID(ByVal EntryIDItem As String, Optional ByVal EntryIDStore As Object = Nothing) As Object
        Return OutlookItem.Wrap(CType(If(EntryIDStore Is Nothing, Store, MailStore.FromStoreID(EntryIDStore)).FromEntryID(EntryIDItem), StoreItem))
    End Function

    Public Function CreateRecipient(ByVal RecipientName As String) As Recipient
        Return New Recipient(Store, RecipientName)
    End Function

    Public Function GetAddressEntryFromID(ByVal ID As String) As AddressEntry
        Dim objRecipient As Recipient = CreateRecipient(MailStore.FromHex(ID))
        Return If(objRecipient.Resolve(), objRecipient.AddressEntry, Nothing)
    End Function

    ''' <summary>Only the store's own mailbox is at hand here; any other mailbox cannot be opened.</summary>
    Public Function GetSharedDefaultFolder(ByVal Recipient As Recipient, ByVal FolderType As OlDefaultFolders) As MAPIFolder
        If Recipient.Resolve() AndAlso (String.Equals(Recipient.Address, Store.Setting("CurrentUserAddress"), StringComparison.OrdinalIgnoreCase) Or String.Equals(Recipient.AddressEntry.Name, Store.Setting("CurrentUserName"), StringComparison.OrdinalIgnoreCase)) Then Return GetDefaultFolder(FolderType)
        Throw New COMException("Cannot open the mailbox of " & Recipient.Name & ".")
    End Function

    Public Function PickFolder() As MAPIFolder
        Dim objFolder As StoreFolder = MAPIFolder.Pick(Store, -1)
        Return If(objFolder Is Nothing, Nothing, New MAPIFolder(objFolder))
    End Function
End Class

Public Class Explorer
    Private ReadOnly objStore As MailStore
    Private oufCurrent As MAPIFolder
    Private ReadOnly lstSelected As New List(Of Object)

    Friend Sub New(ByVal objStoreIn As MailStore, ByVal oufFolder As MAPIFolder)
        objStore = objStoreIn
        oufCurrent = oufFolder
    End Sub

    ''' <summary>Switching folder clears the selection.</summary>
    Public Property CurrentFolder As MAPIFolder
        Get
            Return oufCurrent
        End Get
        Set(ByVal value As MAPIFolder)
            oufCurrent = value
            lstSelected.Clear()
        End Set
    End Property

    Public ReadOnly Property Selection As Selection
        Get
            Return New Selection(lstSelected.ToList())
        End Get
    End Property

    Public Sub ClearSelection()
        lstSelected.Clear()
    End Sub

    Public Sub AddToSelection(ByVal Item As Object)
        lstSelected.Add(Item)
    End Sub

    ''' <summary>The current folder's view; set with a view's name to apply it.</summary>
    Public Property CurrentView As Object
        Get
            Return oufCurrent.CurrentView
        End Get
        Set(ByVal value As Object)
            oufCurrent.Views(If(TypeOf value Is View, value.Name, CStr(value))).Apply()
        End Set
    End Property

    Public ReadOnly Property Caption As String
        Get
            Return oufCurrent.Name & " - Outlook"
        End Get
    End Property

    ''' <summary>There are no command bars here.</summary>
    Public ReadOnly Property CommandBars As Object
        Get
            Return Nothing
        End Get
    End Property

    Public Sub Activate()
        objStore.ActiveWindow = Me
    End Sub

    Public Sub Display()
        If Not objStore.Explorers.Contains(Me) Then objStore.Explorers.Add(Me)
        Activate()
    End Sub

    Public Sub Close()
        objStore.Explorers.Remove(Me)
        If objStore.ActiveWindow Is Me Then objStore.ActiveWindow = Nothing
    End Sub
End Class

Public Class Inspector
    Private ReadOnly objStore As MailStore

    Public ReadOnly Property CurrentItem As Object

    Friend Sub New(ByVal objStoreIn As MailStore, ByVal ouiItem As Object)
        objStore = objStoreIn
        CurrentItem = ouiItem
    End Sub

    Public ReadOnly Property Caption As String
        Get
            Return CurrentItem.Subject & " - " & TypeName(CurrentItem).Replace("Item", "")
        End Get
    End Property

    ''' <summary>There are no command bars here.</summary>
    Public ReadOnly Property CommandBars As Object
        Get
            Return Nothing
        End Get
    End Property

    Public Sub Activate()
        objStore.ActiveWindow = Me
    End Sub

    ''' <summary>
    ''' Modal is ignored, so Display returns at once even where Outlook's modal display would wait
    ''' until the window is closed.
    ''' </summary>
    Public Sub Display(Optional ByVal Modal As Object = Nothing)
        If Not objStore.Inspectors.Contains(Me) Then objStore.Inspectors.Add(Me)
        Activate()
    End Sub

    ''' <summary>olSave saves the item first; olDiscard and olPromptForSave leave it as last saved.</summary>
    Public Sub Close(ByVal SaveMode As OlInspectorClose)
        If SaveMode = OlInspectorClose.olSave Then CurrentItem.Save()
        objStore.Inspectors.Remove(Me)
        If objStore.ActiveWindow Is Me Then objStore.ActiveWindow = Nothing
    End Sub
End Class

Public Class Explorers
    Inherits ObjectList

    Private ReadOnly objStore As MailStore

    Friend Sub New(ByVal objStoreIn As MailStore)
        objStore = objStoreIn
    End Sub

    Protected Overrides Function List() As IList
        Return objStore.Explorers.ToList()
    End Function

    Public Function Add(ByVal Folder As Object, Optional ByVal DisplayMode As OlFolderDisplayMode = OlFolderDisplayMode.olFolderDisplayNormal) As Explorer
        Dim objExplorer As New Explorer(objStore, Folder)
        objStore.Explorers.Add(objExplorer)
        Return objExplorer
    End Function
End Class

Public Class Inspectors
    Inherits ObjectList

    Private ReadOnly objStore As MailStore

    Friend Sub New(ByVal objStoreIn As MailStore)
        objStore = objStoreIn
    End Sub

    Protected Overrides Function List() As IList
        Return objStore.Inspectors.ToList()
    End Function
End Class

Public Class Selection
    Inherits ObjectList

    Private ReadOnly lstItems As IList

    Friend Sub New(ByVal lstItemsIn As IList)
        lstItems = lstItemsIn
    End Sub

    Protected Overrides Function List() As IList
        Return lstItems
    End Function
End Class
