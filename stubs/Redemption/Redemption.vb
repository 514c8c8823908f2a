' Stands in for Redemption: the RDO session, folders, items, address book and recipients,
' MAPIUtils and the Safe*Item wrappers, over the mailbox store that the Outlook stand-in keeps.
' The classes cAMTLibLoader makes carry the CLSIDs it asks for.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Interop.Outlook.StandIn

''' <summary>The COM interface cAMTLibLoader asks each object it makes for; the classes it makes implement it.</summary>
<Guid("00000000-0000-0000-C000-000000000046")>
Public Interface IUnknown
End Interface

<Guid("AC7C3FB3-7C4C-456B-A09F-3F5969B4ECDC")>
Public Class RDOSession
    Implements IUnknown

    Private objStore As MailStore

    Public Property AuthKey As String

    ''' <summary>Set with Outlook's NameSpace.MAPIOBJECT, the session works on Outlook's store.</summary>
    Public Property MAPIOBJECT As Object
        Get
            Return objStore
        End Get
        Set(ByVal value As Object)
            objStore = CType(value, MailStore)
        End Set
    End Property

    ''' <summary>Opens the store that OUTLOOK_STANDIN_STORE names.</summary>
    Public Sub Logon(Optional ByVal ProfileName As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal ShowDialog As Object = Nothing, Optional ByVal NewSession As Object = Nothing, Optional ByVal ParentWindowHandle As Object = Nothing, Optional ByVal NoMail As Object = Nothing)
        ' ProfileName, Password, ShowDialog, NewSession, ParentWindowHandle and NoMail are all
        ' ignored here; Redemption's Logon opens the MAPI profile that ProfileName names.
        objStore = MailStore.Open()
    End Sub

    Public ReadOnly Property LoggedOn As Boolean
        Get
            Return objStore IsNot Nothing
        End Get
    End Property

    Private ReadOnly Property Store(Optional ByVal strStoreID As Object = Nothing) As MailStore
        Get
            If objStore Is Nothing Then Throw New COMException("The session is not logged on.", &H80040111)
            Return If(strStoreID Is Nothing OrElse CStr(strStoreID) = "", objStore, MailStore.FromStoreID(strStoreID))
        End Get
    End Property

    Public Function GetMessageFromID(ByVal EntryIDMessage As String, Optional ByVal EntryIDStore As Object = Nothing, Optional ByVal Flags As Object = Nothing) As RDOMail
        Return New RDOMail(CType(Store(EntryIDStore).FromEntryID(EntryIDMessage), StoreItem))
    End Function

    Public Function GetFolderFromID(ByVal EntryIDFolder As String, Optional ByVal EntryIDStore As Object = Nothing, Optional ByVal Flags As Object = Nothing) As RDOFolder
        Return New RDOFolder(CType(Store(EntryIDStore).FromEntryID(EntryIDFolder), StoreFolder))
    End Function

    Public Function GetDefaultFolder(ByVal FolderType As Integer) As RDOFolder
        Return New RDOFolder(Store.DefaultFolder(FolderType))
    End Function

    Public ReadOnly Property Folders As RDOFolders
        Get
            Return New RDOFolders(Store, Nothing)
        End Get
    End Property

    Public Function CreateRecipient(ByVal Name As String) As RDORecipient
        Return New RDORecipient(Store, Name)
    End Function

    Public Function GetSharedDefaultFolder(ByVal NameOrAddressOrObject As Object, ByVal FolderType As Integer) As RDOFolder
        Dim objRecipient As Recipient = If(TypeOf NameOrAddressOrObject Is Recipient, NameOrAddressOrObject, CreateRecipient(CStr(NameOrAddressOrObject)))
        Return New RDOFolder(New [NameSpace](Store).GetSharedDefaultFolder(objRecipient, FolderType).Folder)
    End Function

    ''' <summary>The folder chosen in the chooser, of FolderType's item type when given; Nothing when cancelled.</summary>
    Public Function PickFolder(Optional ByVal ParentWnd As Object = Nothing, Optional ByVal Caption As Object = Nothing, Optional ByVal AllowedTypes As Object = Nothing, Optional ByVal Flags As Object = Nothing, Optional ByVal FolderType As Object = Nothing) As RDOFolder
        Dim objFolder As StoreFolder = MAPIFolder.Pick(Store, If(FolderType Is Nothing, -1, CInt(FolderType)))
        Return If(objFolder Is Nothing, Nothing, New RDOFolder(objFolder))
    End Function

    Public ReadOnly Property AddressBook As RDOAddressBook
        Get
            Return New RDOAddressBook(Store)
        End Get
    End Property

    Public ReadOnly Property CurrentUser As RDOAddressEntry
        Get
            Return New RDOAddressEntry(Store, New AddressRecord(Store.Setting("CurrentUserName"), Store.Setting("CurrentUserAddress")))
        End Get
    End Property
End Class

Public Class RDOFolder
    Inherits MAPIFolder

    Friend Sub New(ByVal objFolder As StoreFolder)
        MyBase.New(objFolder)
    End Sub

    Public Shadows ReadOnly Property Items As RDOItems
        Get
            Return New RDOItems(Folder)
        End Get
    End Property

    Public Shadows ReadOnly Property Folders As RDOFolders
        Get
            Return New RDOFolders(Folder.Store, Folder)
        End Get
    End Property
End Class

Public Class RDOFolders
    Inherits Folders

    Friend Sub New(ByVal objStoreIn As MailStore, ByVal objParentIn As StoreFolder)
        MyBase.New(objStoreIn, objParentIn)
    End Sub

    Protected Overrides Function List() As IList
        Return MyBase.List().Cast(Of MAPIFolder).Select(Function(f) New RDOFolder(f.Folder)).ToList()
    End Function

    Public Shadows Function Add(ByVal Name As String, Optional ByVal Type As Object = Nothing) As RDOFolder
        Return New RDOFolder(objParent.AddFolder(Name, Type))
    End Function
End Class

Public Class RDOItems
    Inherits Items

    Friend Sub New(ByVal objFolderIn As StoreFolder)
        MyBase.New(objFolderIn)
    End Sub

    Protected Overrides Function List() As IList
        Return objFolder.Items().Select(Function(i) New RDOMail(i)).ToList()
    End Function

    ''' <summary>A new, unsaved item of the message class given, or of the folder's type.</summary>
    Public Shadows Function Add(Optional ByVal Type As Object = Nothing) As RDOMail
        Return New RDOMail(CType(MyBase.Add(Type), ItemObject).Data)
    End Function
End Class

''' <summary>What RDO items and the Safe*Item wrappers have in common.</summary>
Public MustInherit Class RDOItem
    Inherits ItemObject

    ''' <summary>A property by MAPI tag (signed, as VB writes &amp;H8…): Nothing when the item lacks it.</summary>
    Public Property Fields(ByVal PropTag As Integer) As Object
        Get
            Return Data.GetField(PropTag)
        End Get
        Set(ByVal value As Object)
            Data.SetField(PropTag, value)
        End Set
    End Property

    ''' <summary>
    ''' GUID is ignored here, so a name gives the same tag whatever property set is passed;
    ''' Redemption maps the name within the set that GUID names.
    ''' </summary>
    Public Function GetIDsFromNames(ByVal GUID As String, ByVal ID As String) As Integer
        Return Data.NamedTag(ID)
    End Function

    Public ReadOnly Property Sender As RDOAddressEntry
        Get
            If Data.Raw("SenderName") = "" And Data.Raw("SenderEmailAddress") = "" Then Return Nothing
            Dim objRecord As AddressRecord = Data.Folder.Store.Resolve(If(Data.Raw("SenderEmailAddress"), ""))
            Return New RDOAddressEntry(Data.Folder.Store, If(objRecord, New AddressRecord(Data.Raw("SenderName"), If(Data.Raw("SenderEmailAddress"), ""))))
        End Get
    End Property

    ''' <summary>The To, CC and BCC recipients, in that order.</summary>
    Public ReadOnly Property Recipients As RDORecipients
        Get
            Dim objStore As MailStore = Data.Folder.Store
            Return New RDORecipients(objStore.ResolveList(Data.Raw("To") & ";" & Data.Raw("CC") & ";" & Data.Raw("BCC")).Select(Function(r) New RDORecipient(objStore, r.Name, r)).ToList())
        End Get
    End Property

    Public ReadOnly Property Attachments As RDOAttachments
        Get
            Return New RDOAttachments(Data)
        End Get
    End Property

    ''' <summary>Writes the item, in the store's item format, to Path (the .msg of the item here).</summary>
    Public Sub SaveAs(ByVal Path As String, Optional ByVal Type As Object = Nothing)
        ' Type is ignored here, so every format constant gives the same file; Redemption writes
        ' the format that Type names.
        Data.Write(Path)
    End Sub

    ''' <summary>Marks the item sent and files it in Sent Items.</summary>
    Public Sub Send()
        Data.SetValue("Sent", True)
        Data.SetValue("SentOn", Now)
        Data.Save()
        Data.MoveTo(Data.Folder.Store.DefaultFolder(OlDefaultFolders.olFolderSentMail))
    End Sub
End Class

Public Class RDOMail
    Inherits RDOItem

    Public Sub New(ByVal objData As StoreItem)
        Data = objData
    End Sub

    Public ReadOnly Property Parent As RDOFolder
        Get
            Return New RDOFolder(Data.Folder)
        End Get
    End Property

    Public ReadOnly Property UserProperties As UserProperties
        Get
            Return New UserProperties(Data)
        End Get
    End Property

    Public Sub Save()
        Data.Save()
    End Sub

    ''' <summary>Deletes the item for good, as MAPI does.</summary>
    Public Sub Delete()
        Data.Delete()
    End Sub
End Class

''' <summary>A Safe*Item: set Item to an Outlook item or an RDO item and read it through the wrapper.</summary>
Public MustInherit Class SafeItem
    Inherits RDOItem
    Implements IUnknown

    Private objItem As Object

    Public Property AuthKey As String

    Public Property Item As Object
        Get
            Return objItem
        End Get
        Set(ByVal value As Object)
            objItem = value
            Data = CType(value, ItemObject).Data
        End Set
    End Property
End Class

<Guid("16D218CA-A9EE-4C27-91B4-45FFF1F076C8")>
Public Class SafeMailItem
    Inherits SafeItem
End Class

<Guid("E2E36F20-F1D8-490F-AD7C-F0C17021EEA0")>
Public Class SafePostItem
    Inherits SafeItem
End Class

<Guid("C320F513-9A51-424A-9259-69D5A9FD55E4")>
Public Class SafeAppointmentItem
    Inherits SafeItem
End Class

<Guid("9B6B7A61-9BB0-4541-832A-06349909D204")>
Public Class SafeMeetingItem
    Inherits SafeItem
End Class

<Guid("241ECF6D-BA60-4AC2-8BF1-9A3A8A1A6E67")>
Public Class SafeTaskItem
    Inherits SafeItem
End Class

<Guid("4CA7FC90-C150-4018-931B-11CCD2A08DB5")>
Public Class SafeJournalItem
    Inherits SafeItem
End Class

<Guid("76A30CFA-C3C1-43DB-9D75-CDAA5C48ECB8")>
Public Class SafeContactItem
    Inherits SafeItem
End Class

Public Class RDOAttachments
    Inherits Attachments

    Friend Sub New(ByVal objDataIn As StoreItem)
        MyBase.New(objDataIn)
    End Sub

    Protected Overrides Function NewAttachment(ByVal strFile As String) As Attachment
        Return New RDOAttachment(objData, strFile)
    End Function
End Class

Public Class RDOAttachment
    Inherits Attachment

    Friend Sub New(ByVal objDataIn As StoreItem, ByVal strFileIn As String)
        MyBase.New(objDataIn, strFileIn)
    End Sub

    ''' <summary>PR_ATTACH_CONTENT_ID (the item's "ContentID.filename") and the file name tags.</summary>
    Public ReadOnly Property Fields(ByVal PropTag As Integer) As Object
        Get
            Select Case (PropTag >> 16) And &HFFFF
                Case &H3712 : Return objData.Raw("ContentID." & FileName)
                Case &H3704, &H3707 : Return FileName
            End Select
            ' Any other tag gives Nothing here, even one the attachment carries; Redemption reads
            ' whatever property of the attachment the tag names.
            Return Nothing
        End Get
    End Property
End Class

Public Class RDORecipient
    Inherits Recipient

    Friend Sub New(ByVal objStoreIn As MailStore, ByVal strName As String, Optional ByVal objRecordIn As AddressRecord = Nothing)
        MyBase.New(objStoreIn, strName, objRecordIn)
    End Sub

    Public Shadows ReadOnly Property AddressEntry As RDOAddressEntry
        Get
            Return If(objRecord Is Nothing, Nothing, New RDOAddressEntry(objStore, objRecord))
        End Get
    End Property

    Public ReadOnly Property Fields(ByVal PropTag As Integer) As Object
        Get
            Return If(objRecord Is Nothing, Nothing, objRecord.Field(PropTag))
        End Get
    End Property
End Class

Public Class RDORecipients
    Inherits ObjectList

    Private ReadOnly lstRecipients As IList

    Friend Sub New(ByVal lstRecipientsIn As IList)
        lstRecipients = lstRecipientsIn
    End Sub

    Protected Overrides Function List() As IList
        Return lstRecipients
    End Function
End Class

Public Class RDOAddressEntry
    Inherits AddressEntry

    Friend Sub New(ByVal objStoreIn As MailStore, ByVal objRecordIn As AddressRecord)
        MyBase.New(objStoreIn, objRecordIn)
    End Sub

    Public ReadOnly Property SMTPAddress As String
        Get
            Return objRecord.Address
        End Get
    End Property

    Public ReadOnly Property Fields(ByVal PropTag As Integer) As Object
        Get
            Return objRecord.Field(PropTag)
        End Get
    End Property

    ''' <summary>The entries of a distribution list (its Members property), else Nothing.</summary>
    Public ReadOnly Property Members As RDOAddressEntries
        Get
            If Not objRecord.IsList Then Return Nothing
            Return New RDOAddressEntries(objStore.ResolveList(objRecord.Contact.Raw("Members")).Select(Function(r) New RDOAddressEntry(objStore, r)).ToList())
        End Get
    End Property

    Public Sub Cleanup()
    End Sub
End Class

Public Class RDOAddressEntries
    Inherits ObjectList

    Private ReadOnly lstEntries As IList

    Friend Sub New(ByVal lstEntriesIn As IList)
        lstEntries = lstEntriesIn
    End Sub

    Protected Overrides Function List() As IList
        Return lstEntries
    End Function
End Class

''' <summary>The address book: the store's contacts.</summary>
Public Class RDOAddressBook
    Private ReadOnly objStore As MailStore

    Friend Sub New(ByVal objStoreIn As MailStore)
        objStore = objStoreIn
    End Sub

    ''' <summary>The contacts whose name or address holds the text; an address as it is; else an error.</summary>
    Public Function ResolveNameEx(ByVal Name As String) As RDOAddressEntries
        Dim lstFound As List(Of AddressRecord) = objStore.Contacts().Select(Function(c) New AddressRecord(c)).Where(Function(r) InStr(r.Name, Name, CompareMethod.Text) > 0 Or InStr(r.Address, Name, CompareMethod.Text) > 0).ToList()
        If lstFound.Count = 0 AndAlso objStore.Resolve(Name) IsNot Nothing Then lstFound.Add(objStore.Resolve(Name))
        If lstFound.Count = 0 Then Throw New COMException("Could not resolve the name " & Name & ".", &H80040113)
        Return New RDOAddressEntries(lstFound.Select(Function(r) New RDOAddressEntry(objStore, r)).ToList())
    End Function

    ''' <summary>The contacts chosen in the chooser (one only with OneAddress); Nothing when cancelled.</summary>
    Public Function ShowAddressBook(Optional ByVal Recipients As Object = Nothing, Optional ByVal Title As String = "Address Book", Optional ByVal OneAddress As Boolean = False, Optional ByVal ForceResolution As Boolean = True, Optional ByVal RecipLists As Integer = 1, Optional ByVal ToLabel As String = "", Optional ByVal CcLabel As String = "", Optional ByVal BccLabel As String = "") As RDORecipients
        Dim lstContacts As List(Of AddressRecord) = objStore.Contacts().Select(Function(c) New AddressRecord(c)).ToList()
        ' Recipients, ForceResolution, RecipLists and the three labels are ignored here: the
        ' chooser lists every contact, and the result has no To, CC or BCC split, unlike
        ' Redemption's address book dialog.
        Dim lstChosen As List(Of Integer) = Chooser.Choose(Title, lstContacts.Select(Function(r) r.Name & " <" & r.Address & ">"), Not OneAddress)
        If lstChosen Is Nothing Then Return Nothing
        Return New RDORecipients(lstChosen.Select(Function(i) New RDORecipient(objStore, lstContacts(i).Name, lstContacts(i))).ToList())
    End Function
End Class

''' <summary>MAPIUtils: named properties and MAPI properties of Outlook or RDO items, and time zones.</summary>
<Guid("961C8F6B-91AA-42AC-88AE-F460FD3EA4D3")>
Public Class MAPIUtils
    Implements IUnknown

    Public Property AuthKey As String

    Public Function GetIDsFromNames(ByVal Obj As Object, ByVal GUID As String, ByVal ID As String, Optional ByVal bCreate As Boolean = True) As Integer
        ' GUID and bCreate are ignored here, as in RDOItem.GetIDsFromNames; Redemption looks the
        ' name up in that GUID's property set, and there bCreate decides whether a missing name is
        ' created.
        Return CType(Obj, ItemObject).Data.NamedTag(ID)
    End Function

    ''' <summary>The property by tag; for a property the item lacks, an empty value (Null).</summary>
    Public Function HrGetOneProp(ByVal Obj As Object, ByVal PropTag As Integer) As Object
        Return If(CType(Obj, ItemObject).Data.GetField(PropTag), DBNull.Value)
    End Function

    Public Sub HrSetOneProp(ByVal Obj As Object, ByVal PropTag As Integer, ByVal Value As Object, Optional ByVal bSave As Boolean = True)
        Dim objData As StoreItem = CType(Obj, ItemObject).Data
        objData.SetField(PropTag, Value)
        If bSave Then objData.Save()
    End Sub

    Public Function HrGMTToLocal(ByVal Value As Object) As Object
        Return If(TypeOf Value Is Date, Date.SpecifyKind(Value, DateTimeKind.Utc).ToLocalTime(), Value)
    End Function

    Public Function HrLocalToGMT(ByVal Value As Object) As Object
        Return If(TypeOf Value Is Date, CDate(Value).ToUniversalTime(), Value)
    End Function

    Public Function CreateRecipient(ByVal Name As String, Optional ByVal ShowDialog As Boolean = False, Optional ByVal ParentWndHandle As Integer = 0) As RDORecipient
        Return New RDORecipient(MailStore.Open(), Name)
    End Function

    ''' <summary>Send and receive: sent mail is filed in Sent Items already, and there is no mail server to reach.</summary>
    Public Sub DeliverNow()
    End Sub

    ''' <summary>
    ''' Does nothing here; in Redemption, Cleanup releases the MAPI objects that MAPIUtils holds.
    ''' </summary>
    Public Sub Cleanup()
    End Sub
End Class
