' Stands in for Outlook's item classes (one per item kind, for TypeOf), their user properties,
' attachments, recipients and address entries, over the mailbox store on disk.
Imports Microsoft.Office.Interop.Outlook.StandIn

''' <summary>An Outlook item; properties it does not declare are read and set late-bound.</summary>
Public MustInherit Class OutlookItem
    Inherits ItemObject

    ''' <summary>The object of the item's kind, chosen by its message class.</summary>
    Public Shared Function Wrap(ByVal objData As StoreItem) As OutlookItem
        Dim strClass As String = UCase(objData.Raw("MessageClass")) & "."
        Dim ouiItem As OutlookItem
        If strClass.StartsWith("IPM.POST.") Then
            ouiItem = New PostItem
        ElseIf strClass.StartsWith("IPM.APPOINTMENT.") Or strClass.StartsWith("IPM.OLE.CLASS.{00061055-0000-0000-C000-000000000046}.") Then
            ouiItem = New AppointmentItem
        ElseIf strClass.StartsWith("IPM.TASK.") Then
            ouiItem = New TaskItem
        ElseIf strClass.StartsWith("IPM.ACTIVITY.") Then
            ouiItem = New JournalItem
        ElseIf strClass.StartsWith("IPM.CONTACT.") Or strClass.StartsWith("IPM.DISTLIST.") Then
            ouiItem = New ContactItem
        ElseIf strClass.StartsWith("REPORT.") Then
            ouiItem = New ReportItem
        ElseIf strClass.StartsWith("IPM.STICKYNOTE.") Then
            ouiItem = New NoteItem
        Else
            ' Every class not matched above, meeting requests among them, becomes MailItem here,
            ' whereas Outlook gives meeting messages MeetingItem.
            ouiItem = New MailItem
        End If
        ouiItem.Data = objData
        Return ouiItem
    End Function

    Public ReadOnly Property Parent As Object
        Get
            Return New MAPIFolder(Data.Folder)
        End Get
    End Property

    Public ReadOnly Property UserProperties As UserProperties
        Get
            Return New UserProperties(Data)
        End Get
    End Property

    Public ReadOnly Property Attachments As Attachments
        Get
            Return New Attachments(Data)
        End Get
    End Property

    Public Sub Save()
        Data.Save()
    End Sub

    ''' <summary>Moves the item to Deleted Items; deleted there (or never saved), it is gone.</summary>
    Public Sub Delete()
        Dim objDeleted As StoreFolder = Data.Folder.Store.DefaultFolder(OlDefaultFolders.olFolderDeletedItems)
        If Data.FilePath Is Nothing OrElse Data.Folder.Dir = objDeleted.Dir Then Data.Delete() Else Data.MoveTo(objDeleted)
    End Sub

    Public Function Move(ByVal DestFldr As MAPIFolder) As Object
        Data.MoveTo(DestFldr.Folder)
        Return Wrap(Data)
    End Function

    ''' <summary>A saved copy in the same folder.</summary>
    Public Function Copy() As Object
        Return Wrap(Data.CopyTo(Data.Folder))
    End Function

    ''' <summary>Opens the item in an inspector, which becomes the active window.</summary>
    Public Sub Display(Optional ByVal Modal As Object = Nothing)
        Dim objInspector As Inspector = Data.Folder.Store.Inspectors.FirstOrDefault(Function(i) i.CurrentItem Is Me)
        If objInspector Is Nothing Then objInspector = New Inspector(Data.Folder.Store, Me)
        objInspector.Display()
    End Sub

    Public Sub Close(ByVal SaveMode As OlInspectorClose)
        For Each objInspector In Data.Folder.Store.Inspectors.Where(Function(i) i.CurrentItem Is Me).ToList()
            objInspector.Close(SaveMode)
        Next
    End Sub
End Class

Public Class MailItem
    Inherits OutlookItem
End Class

Public Class PostItem
    Inherits OutlookItem
End Class

Public Class TaskItem
    Inherits OutlookItem

    Public Sub MarkComplete()
        Data.SetValue("Complete", True)
        Data.SetValue("PercentComplete", 100)
        Data.SetValue("DateCompleted", Now)
    End Sub
End Class

Public Class JournalItem
    Inherits OutlookItem
End Class

Public Class ContactItem
    Inherits OutlookItem
End Class

Public Class ReportItem
    Inherits OutlookItem
End Class

Public Class NoteItem
    Inherits OutlookItem
End Class

Public Class AppointmentItem
    Inherits OutlookItem

    Public ReadOnly Property IsRecurring As Boolean
        Get
            Return Data.GetValue("IsRecurring")
        End Get
    End Property

    Public ReadOnly Property RecurrenceState As OlRecurrenceState
        Get
            Return Data.GetValue("RecurrenceState")
        End Get
    End Property

    Public Property Start As Date
        Get
            Return Data.GetValue("Start")
        End Get
        Set(ByVal value As Date)
            Data.SetValue("Start", value)
        End Set
    End Property

    Public Function GetRecurrencePattern() As RecurrencePattern
        Return New RecurrencePattern(Me)
    End Function
End Class

''' <summary>The store keeps no recurrence rule: the one occurrence known is the appointment itself.</summary>
Public Class RecurrencePattern
    Private ReadOnly ouiAppointment As AppointmentItem

    Friend Sub New(ByVal ouiAppointmentIn As AppointmentItem)
        ouiAppointment = ouiAppointmentIn
    End Sub

    Public Function GetOccurrence(ByVal StartDate As Date) As AppointmentItem
        If ouiAppointment.Start = StartDate Then Return ouiAppointment
        Throw New System.Runtime.InteropServices.COMException("You changed one of the recurrences of this item, and this instance no longer exists.")
    End Function
End Class

Public Interface ItemProperties
    Function Add(ByVal Name As String, ByVal Type As OlUserPropertyType, Optional ByVal AddToFolderFields As Object = Nothing, Optional ByVal DisplayFormat As Object = Nothing) As ItemProperty
End Interface

Public Interface ItemProperty
    ReadOnly Property Name As String
    ReadOnly Property IsUserProperty As Boolean
End Interface

Public Class UserProperties
    Inherits ObjectList
    Implements ItemProperties

    Private ReadOnly objData As StoreItem

    Public Sub New(ByVal objDataIn As StoreItem)
        objData = objDataIn
    End Sub

    Protected Overrides Function List() As IList
        Return objData.Keys.Where(Function(k) k.StartsWith("User.")).Select(Function(k) New UserProperty(objData, k.Substring(5))).ToList()
    End Function

    Public Function Find(ByVal Name As String, Optional ByVal Custom As Object = Nothing) As UserProperty
        Return If(objData.Raw("User." & Name) Is Nothing, Nothing, New UserProperty(objData, Name))
    End Function

    ''' <summary>Adds the property (empty) to the item, and with AddToFolderFields to its folder's fields.</summary>
    Public Function Add(ByVal Name As String, ByVal Type As OlUserPropertyType, Optional ByVal AddToFolderFields As Object = Nothing, Optional ByVal DisplayFormat As Object = Nothing) As UserProperty
        Dim objTargets As New List(Of StoreItem) From {objData}
        If AddToFolderFields IsNot Nothing AndAlso CBool(AddToFolderFields) Then objTargets.Add(objData.Folder.Settings)
        For Each objTarget In objTargets
            If objTarget.Raw("User." & Name) Is Nothing Then objTarget.Raw("User." & Name) = ""
            objTarget.Raw("UserType." & Name) = If(Type = OlUserPropertyType.olText, Nothing, CStr(CInt(Type)))
        Next
        If objTargets.Count > 1 Then objTargets(1).Write()
        Return New UserProperty(objData, Name)
    End Function

    Private Function AddItemProperty(ByVal Name As String, ByVal Type As OlUserPropertyType, Optional ByVal AddToFolderFields As Object = Nothing, Optional ByVal DisplayFormat As Object = Nothing) As ItemProperty Implements ItemProperties.Add
        Return Add(Name, Type, AddToFolderFields, DisplayFormat)
    End Function
End Class

Public Class UserProperty
    Implements ItemProperty

    Private ReadOnly objData As StoreItem

    Friend Sub New(ByVal objDataIn As StoreItem, ByVal strName As String)
        objData = objDataIn
        Name = strName
    End Sub

    Public ReadOnly Property Name As String Implements ItemProperty.Name

    Public ReadOnly Property IsUserProperty As Boolean Implements ItemProperty.IsUserProperty
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property Type As OlUserPropertyType
        Get
            Return objData.TypeOfProperty("User." & Name)
        End Get
    End Property

    ''' <summary>The value as typed; it is kept when the item is saved.</summary>
    Public Property Value As Object
        Get
            Return objData.GetValue("User." & Name)
        End Get
        Set(ByVal value As Object)
            objData.SetValue("User." & Name, value)
        End Set
    End Property

    Public Sub Delete()
        objData.Raw("User." & Name) = Nothing
        objData.Raw("UserType." & Name) = Nothing
    End Sub
End Class

Public Class Attachments
    Inherits ObjectList

    Protected ReadOnly objData As StoreItem

    Public Sub New(ByVal objDataIn As StoreItem)
        objData = objDataIn
    End Sub

    Protected Overrides Function List() As IList
        Return objData.AttachmentFiles().Select(Function(s) NewAttachment(s)).ToList()
    End Function

    Protected Overridable Function NewAttachment(ByVal strFile As String) As Attachment
        Return New Attachment(objData, strFile)
    End Function

    ''' <summary>Attaches a copy of the file at Source.</summary>
    Public Function Add(ByVal Source As Object, Optional ByVal Type As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal DisplayName As Object = Nothing) As Attachment
        ' Type, Position and DisplayName are ignored. Each attachment is a copied file whose
        ' DisplayName is its file name, whereas Outlook can also attach an Outlook item or a link
        ' and keep a display name of its own.
        objData.AddAttachment(CStr(Source))
        Return NewAttachment(objData.AttachmentFiles().Last())
    End Function

    Public Sub Remove(ByVal Index As Integer)
        objData.RemoveAttachment(objData.AttachmentFiles()(Index - 1))
    End Sub
End Class

Public Class Attachment
    Protected ReadOnly objData As StoreItem
    Protected ReadOnly strFile As String

    Public Sub New(ByVal objDataIn As StoreItem, ByVal strFileIn As String)
        objData = objDataIn
        strFile = strFileIn
    End Sub

    Public ReadOnly Property FileName As String
        Get
            Return IO.Path.GetFileName(strFile)
        End Get
    End Property

    Public ReadOnly Property DisplayName As String
        Get
            Return FileName
        End Get
    End Property

    Public ReadOnly Property Size As Integer
        Get
            Return CInt(New IO.FileInfo(strFile).Length)
        End Get
    End Property

    Public Sub SaveAsFile(ByVal Path As String)
        IO.File.Copy(strFile, Path, True)
    End Sub
End Class

Public Class Recipient
    Protected ReadOnly objStore As MailStore
    Protected objRecord As AddressRecord

    Public ReadOnly Property Name As String

    Public Sub New(ByVal objStoreIn As MailStore, ByVal strName As String, Optional ByVal objRecordIn As AddressRecord = Nothing)
        objStore = objStoreIn
        Name = strName
        objRecord = objRecordIn
    End Sub

    ''' <summary>True when the name is an address or fits one of the store's contacts.</summary>
    Public Function Resolve() As Boolean
        If objRecord Is Nothing Then objRecord = objStore.Resolve(Name)
        Return objRecord IsNot Nothing
    End Function

    Public ReadOnly Property Resolved As Boolean
        Get
            Return objRecord IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property Address As String
        Get
            Return If(objRecord Is Nothing, "", objRecord.Address)
        End Get
    End Property

    Public ReadOnly Property EntryID As String
        Get
            ' The entry ID here is the hex of "Name <Address>", which
            ' NameSpace.GetAddressEntryFromID decodes and resolves again. Outlook's is a MAPI
            ' entry identifier instead.
            Return If(objRecord Is Nothing, "", MailStore.ToHex(objRecord.Name & " <" & objRecord.Address & ">"))
        End Get
    End Property

    Public ReadOnly Property AddressEntry As AddressEntry
        Get
            Return If(objRecord Is Nothing, Nothing, New AddressEntry(objStore, objRecord))
        End Get
    End Property
End Class

Public Class AddressEntry
    Protected ReadOnly objStore As MailStore
    Protected ReadOnly objRecord As AddressRecord

    Public Sub New(ByVal objStoreIn As MailStore, ByVal objRecordIn As AddressRecord)
        objStore = objStoreIn
        objRecord = objRecordIn
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return objRecord.Name
        End Get
    End Property

    Public ReadOnly Property Address As String
        Get
            Return objRecord.Address
        End Get
    End Property

    Public ReadOnly Property Type As String
        Get
            Return objRecord.Field(&H3002001E)
        End Get
    End Property

    Public ReadOnly Property AddressEntryUserType As OlAddressEntryUserType
        Get
            ' Only contact and SMTP entries exist here, whereas Outlook also reports Exchange
            ' users, distribution lists and other kinds.
            Return If(objRecord.Contact Is Nothing, OlAddressEntryUserType.olSmtpAddressEntry, OlAddressEntryUserType.olOutlookContactAddressEntry)
        End Get
    End Property

    Public ReadOnly Property MAPIOBJECT As Object
        Get
            Return Me
        End Get
    End Property

    Public Function GetContact() As ContactItem
        Return If(objRecord.Contact Is Nothing, Nothing, OutlookItem.Wrap(objRecord.Contact))
    End Function

    ''' <summary>Shows the contact behind the entry.</summary>
    Public Sub Details(Optional ByVal HWnd As Object = Nothing)
        ' An entry without a contact shows nothing here, whereas Outlook opens its details dialog
        ' for any entry.
        If objRecord.Contact IsNot Nothing Then GetContact().Display()
    End Sub
End Class
