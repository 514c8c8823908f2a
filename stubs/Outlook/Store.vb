' Stands in for the mailbox store behind Outlook's object model and Redemption: a folder tree on
' disk under the directory that OUTLOOK_STANDIN_STORE names, one plain text file per item and its
' attachments in a directory beside it (README.md shows the format). Both stand-ins share it.
Imports System.Dynamic
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Redemption")>

Namespace StandIn

    ''' <summary>
    ''' One mailbox store. The same directory gives the same object in this process, so Outlook's
    ''' NameSpace and an RDO session attached to it share windows and ItemAdd listeners.
    ''' </summary>
    Public NotInheritable Class MailStore
        Private Shared ReadOnly dicOpen As New Dictionary(Of String, MailStore)
        ''' <summary>OlDefaultFolders value : directory : OlItemType of its items.</summary>
        Private Shared ReadOnly strDefaultFolders() As String = {"6:Inbox:0", "9:Calendar:1", "10:Contacts:2", "13:Tasks:3", "11:Journal:4", "16:Drafts:0", "5:Sent Items:0", "3:Deleted Items:0"}

        Public ReadOnly Root As String
        Public ReadOnly Explorers As New List(Of Explorer)
        Public ReadOnly Inspectors As New List(Of Inspector)
        Public ActiveWindow As Object

        Private Sub New(ByVal strRoot As String)
            Root = strRoot
        End Sub

        ''' <summary>
        ''' Opens the store in strRoot, or else in OUTLOOK_STANDIN_STORE (read now, not cached), or
        ''' else in OutlookStore under the user's home, making the default folders it lacks.
        ''' </summary>
        Public Shared Function Open(Optional ByVal strRoot As String = "") As MailStore
            If strRoot = "" Then strRoot = Environment.GetEnvironmentVariable("OUTLOOK_STANDIN_STORE")
            If strRoot = "" Then strRoot = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "OutlookStore")
            strRoot = Path.GetFullPath(strRoot).TrimEnd(Path.DirectorySeparatorChar)
            For Each strEntry In strDefaultFolders
                Directory.CreateDirectory(Path.Combine(strRoot, strEntry.Split(":"c)(1)))
            Next
            SyncLock dicOpen
                If Not dicOpen.ContainsKey(strRoot) Then dicOpen.Add(strRoot, New MailStore(strRoot))
                Return dicOpen(strRoot)
            End SyncLock
        End Function

        ''' <summary>The store a StoreID names; an empty one gives the current store.</summary>
        Public Shared Function FromStoreID(ByVal strStoreID As Object) As MailStore
            If strStoreID Is Nothing OrElse CStr(strStoreID) = "" Then Return Open()
            Return Open(FromHex(CStr(strStoreID)))
        End Function

        Public ReadOnly Property RootFolder As StoreFolder
            Get
                Return New StoreFolder(Me, "")
            End Get
        End Property

        ''' <summary>The root's .folder file may give the store's Name and its owner's CurrentUserName and CurrentUserAddress.</summary>
        Public ReadOnly Property Setting(ByVal strName As String) As String
            Get
                Dim strValue As String = RootFolder.Settings.Raw(strName)
                If strValue <> "" Then Return strValue
                Select Case strName
                    Case "Name" : Return "Mailbox"
                    Case "CurrentUserName" : Return Environment.UserName
                    Case Else : Return Environment.UserName.ToLowerInvariant() & "@localhost"
                End Select
            End Get
        End Property

        Public ReadOnly Property StoreID As String
            Get
                Return ToHex(Root)
            End Get
        End Property

        Public Function DefaultFolder(ByVal intFolderType As Integer) As StoreFolder
            For Each strEntry In strDefaultFolders
                If CInt(strEntry.Split(":"c)(0)) = intFolderType Then Return New StoreFolder(Me, strEntry.Split(":"c)(1))
            Next
            Throw New ArgumentException("The default folder " & intFolderType & " is not in this store.")
        End Function

        ''' <summary>The item type of a default folder, or -1 for any other folder name.</summary>
        Friend Shared Function DefaultItemTypeOf(ByVal strName As String, ByVal intFolderType As Integer) As Integer
            For Each strEntry In strDefaultFolders
                Dim strParts() As String = strEntry.Split(":"c)
                If String.Equals(strParts(1), strName, StringComparison.OrdinalIgnoreCase) Or CInt(strParts(0)) = intFolderType Then Return CInt(strParts(2))
            Next
            Return -1
        End Function

        ''' <summary>Opens what an EntryID names: a StoreFolder for a folder, a StoreItem for an item.</summary>
        Public Function FromEntryID(ByVal strEntryID As String) As Object
            Dim strRelative As String = FromHex(strEntryID)
            If strRelative.EndsWith("/") Then
                If Directory.Exists(Path.Combine(Root, strRelative)) Then Return New StoreFolder(Me, strRelative.TrimEnd("/"c))
            ElseIf File.Exists(Path.Combine(Root, strRelative)) Then
                Return StoreItem.Load(New StoreFolder(Me, Path.GetDirectoryName(strRelative).Replace("\", "/")), Path.Combine(Root, strRelative))
            End If
            Throw New System.Runtime.InteropServices.COMException("The operation failed. An object could not be found.", &H8004010F)
        End Function

        Public Function AllFolders() As List(Of StoreFolder)
            Dim lstFolders As New List(Of StoreFolder) From {RootFolder}
            Dim i As Integer = 0
            Do While i < lstFolders.Count
                lstFolders.AddRange(lstFolders(i).SubFolders())
                i += 1
            Loop
            Return lstFolders
        End Function

        ''' <summary>
        ''' Named properties get ids from &amp;H8000 on, in the order the names are first asked for,
        ''' kept in the root's .names file so that every process gets the same id for a name.
        ''' </summary>
        Public Function NamedPropertyID(ByVal strName As String) As Integer
            SyncLock dicOpen
                Dim strFile As String = Path.Combine(Root, ".names")
                Dim lstNames As New List(Of String)(If(File.Exists(strFile), File.ReadAllLines(strFile), {}))
                Dim intIndex As Integer = lstNames.FindIndex(Function(s) String.Equals(s, strName, StringComparison.OrdinalIgnoreCase))
                If intIndex < 0 Then
                    File.AppendAllText(strFile, strName & vbLf)
                    intIndex = lstNames.Count
                End If
                Return &H8000 + intIndex
            End SyncLock
        End Function

        Public Function NamedPropertyName(ByVal intID As Integer) As String
            Dim strFile As String = Path.Combine(Root, ".names")
            Dim strNames() As String = If(File.Exists(strFile), File.ReadAllLines(strFile), {})
            Return If(intID - &H8000 < strNames.Length, strNames(intID - &H8000), "")
        End Function

        ''' <summary>The items of the Contacts folder and its sub-folders.</summary>
        Public Function Contacts() As List(Of StoreItem)
            Dim lstContacts As New List(Of StoreItem)
            Dim strContacts As String = DefaultFolder(10).RelativePath
            For Each objFolder In AllFolders()
                If objFolder.RelativePath = strContacts Or objFolder.RelativePath.StartsWith(strContacts & "/") Then lstContacts.AddRange(objFolder.Items())
            Next
            Return lstContacts
        End Function

        ''' <summary>
        ''' Resolves a name as Outlook does against its contacts: "Name &lt;address&gt;" or an SMTP
        ''' address as it is, otherwise a contact whose name, file-as or address equals the text.
        ''' Nothing when nothing fits.
        ''' </summary>
        Public Function Resolve(ByVal strText As String) As AddressRecord
            strText = Trim(strText)
            Dim objMatch As Match = Regex.Match(strText, "^(.*?)\s*<([^<>]+)>$")
            For Each objContact In Contacts()
                For Each strField In {"FullName", "FileAs", "Email1DisplayName", "Email1Address", "Subject"}
                    If strText <> "" And String.Equals(objContact.Raw(strField), If(objMatch.Success, objMatch.Groups(2).Value, strText), StringComparison.OrdinalIgnoreCase) Then Return New AddressRecord(objContact)
                Next
            Next
            If objMatch.Success Then Return New AddressRecord(objMatch.Groups(1).Value.Trim(""""c), objMatch.Groups(2).Value)
            If strText.Contains("@") Then Return New AddressRecord(strText, strText)
            Return Nothing
        End Function

        ''' <summary>The entries of a list such as "Ann &lt;ann@example.com&gt;; Bob", unresolved ones by name only.</summary>
        Public Function ResolveList(ByVal strList As String) As List(Of AddressRecord)
            Dim lstEntries As New List(Of AddressRecord)
            For Each strPart In Split(strList, ";")
                If Trim(strPart) <> "" Then lstEntries.Add(If(Resolve(strPart), New AddressRecord(Trim(strPart), "")))
            Next
            Return lstEntries
        End Function

        Public Shared Function ToHex(ByVal strText As String) As String
            Return BitConverter.ToString(Encoding.UTF8.GetBytes(strText)).Replace("-", "")
        End Function

        Public Shared Function FromHex(ByVal strHex As String) As String
            Dim bytText(strHex.Length \ 2 - 1) As Byte
            For i As Integer = 0 To bytText.Length - 1
                bytText(i) = Convert.ToByte(strHex.Substring(i * 2, 2), 16)
            Next
            Return Encoding.UTF8.GetString(bytText)
        End Function
    End Class

    ''' <summary>A name and address, with the contact item behind it when there is one.</summary>
    Public NotInheritable Class AddressRecord
        Public ReadOnly Name As String
        Public ReadOnly Address As String
        Public ReadOnly Contact As StoreItem

        Public Sub New(ByVal strName As String, ByVal strAddress As String)
            Name = strName
            Address = strAddress
        End Sub

        Public Sub New(ByVal objContact As StoreItem)
            Me.New(If(objContact.Raw("FullName"), If(objContact.Raw("FileAs"), objContact.Raw("Subject"))), If(objContact.Raw("Email1Address"), ""))
            Contact = objContact
        End Sub

        ''' <summary>A contact of class IPM.DistList is a distribution list; its Members hold its entries.</summary>
        Public ReadOnly Property IsList As Boolean
            Get
                Return Contact IsNot Nothing AndAlso UCase(Contact.Raw("MessageClass")).StartsWith("IPM.DISTLIST")
            End Get
        End Property

        Public Function Field(ByVal intTag As Integer) As Object
            Select Case (intTag >> 16) And &HFFFF
                Case &H39FE, &H3003 : Return Address
                Case &H3001 : Return Name
                Case &H3002 : Return If(IsList, "MAPIPDL", "SMTP")
            End Select
            Return If(Contact Is Nothing, Nothing, Contact.GetField(intTag))
        End Function
    End Class

    ''' <summary>A folder: a directory below the store's root ("" is the root itself).</summary>
    Public NotInheritable Class StoreFolder
        Public ReadOnly Store As MailStore
        Public ReadOnly RelativePath As String

        Public Sub New(ByVal objStore As MailStore, ByVal strRelativePath As String)
            Store = objStore
            RelativePath = strRelativePath
        End Sub

        Public ReadOnly Property Dir As String
            Get
                Return Path.Combine(Store.Root, RelativePath)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return If(RelativePath = "", Store.Setting("Name"), Path.GetFileName(RelativePath))
            End Get
        End Property

        Public ReadOnly Property EntryID As String
            Get
                Return MailStore.ToHex(RelativePath & "/")
            End Get
        End Property

        Public ReadOnly Property FolderPath As String
            Get
                Return "\\" & Store.Setting("Name") & If(RelativePath = "", "", "\" & RelativePath.Replace("/", "\"))
            End Get
        End Property

        Public ReadOnly Property Parent As StoreFolder
            Get
                If RelativePath = "" Then Return Nothing
                Return New StoreFolder(Store, Path.GetDirectoryName(RelativePath).Replace("\", "/"))
            End Get
        End Property

        ''' <summary>The folder's own .folder file: DefaultItemType, CurrentView and its user fields.</summary>
        Public ReadOnly Property Settings As StoreItem
            Get
                Return StoreItem.Load(Me, Path.Combine(Dir, ".folder"))
            End Get
        End Property

        ''' <summary>As its .folder file says, else as its default folder's, else as its parent's.</summary>
        Public ReadOnly Property DefaultItemType As Integer
            Get
                Dim strType As String = Settings.Raw("DefaultItemType")
                If strType <> "" Then Return CInt(strType)
                If RelativePath = "" Then Return 0
                If Not RelativePath.Contains("/") AndAlso MailStore.DefaultItemTypeOf(Name, -1) >= 0 Then Return MailStore.DefaultItemTypeOf(Name, -1)
                Return Parent.DefaultItemType
            End Get
        End Property

        Public Function SubFolders() As List(Of StoreFolder)
            Dim lstFolders As New List(Of StoreFolder)
            Dim strDirs() As String = Directory.GetDirectories(Dir)
            Array.Sort(strDirs, StringComparer.OrdinalIgnoreCase)
            For Each strDir In strDirs
                Dim strName As String = Path.GetFileName(strDir)
                If Not strName.StartsWith(".") And Not strName.EndsWith(".files") Then lstFolders.Add(New StoreFolder(Store, If(RelativePath = "", "", RelativePath & "/") & strName))
            Next
            Return lstFolders
        End Function

        ''' <summary>Adds a sub-folder; a default folder type (OlDefaultFolders) gives it that folder's item type.</summary>
        Public Function AddFolder(ByVal strName As String, Optional ByVal objType As Object = Nothing) As StoreFolder
            Dim objFolder As New StoreFolder(Store, If(RelativePath = "", "", RelativePath & "/") & strName)
            If Directory.Exists(objFolder.Dir) Then Throw New System.Runtime.InteropServices.COMException("Cannot create the folder.")
            Directory.CreateDirectory(objFolder.Dir)
            If objType IsNot Nothing Then
                Dim objSettings As StoreItem = objFolder.Settings
                objSettings.Raw("DefaultItemType") = CStr(MailStore.DefaultItemTypeOf("", CInt(objType)))
                objSettings.Write()
            End If
            Return objFolder
        End Function

        Public Function Items() As List(Of StoreItem)
            Dim strFiles() As String = Directory.GetFiles(Dir, "*.item")
            Array.Sort(strFiles, StringComparer.OrdinalIgnoreCase)
            Return strFiles.Select(Function(s) StoreItem.Load(Me, s)).ToList()
        End Function

        ''' <summary>A new, unsaved item of this folder, carrying the folder's user fields.</summary>
        Public Function NewItem(ByVal strMessageClass As String) As StoreItem
            Dim objItem As New StoreItem(Me)
            objItem.Raw("MessageClass") = strMessageClass
            Dim objSettings As StoreItem = Settings
            For Each strKey In objSettings.Keys
                If strKey.StartsWith("User") Then objItem.Raw(strKey) = objSettings.Raw(strKey)
            Next
            Return objItem
        End Function

        Public Shared Function MessageClassOf(ByVal intItemType As Integer) As String
            Return {"IPM.Note", "IPM.Appointment", "IPM.Contact", "IPM.Task", "IPM.Activity", "IPM.StickyNote", "IPM.Post", "IPM.DistList"}(intItemType)
        End Function
    End Class

    ''' <summary>
    ''' One item: "Key: value" lines (line breaks in a value written \n, a backslash \\), a blank
    ''' line, then the plain text Body. User properties are keys "User.name" (with "UserType.name"
    ''' when not text), properties by MAPI tag keys such as "0x0037001E", an attachment's content id
    ''' "ContentID.filename"; attachments are the files in "name.files" beside "name.item".
    ''' </summary>
    Public NotInheritable Class StoreItem
        Private Const DATE_NAMES As String = "|Start|End|StartDate|DueDate|DateCompleted|Birthday|Anniversary|SentOn|TaskDueDate|TaskStartDate|TaskCompletedDate|"
        Private Const NUMBER_NAMES As String = "|Importance|Sensitivity|BusyStatus|MeetingStatus|ResponseStatus|DelegationState|Status|Ownership|Gender|SelectedMailingAddress|PercentComplete|Duration|ReminderMinutesBeforeStart|TotalWork|ActualWork|Ordinal|FlagStatus|RecurrenceState|BodyFormat|"
        Private Const BOOLEAN_NAMES As String = "|UnRead|Sent|Submitted|AllDayEvent|IsRecurring|Complete|ReminderSet|NoAging|ResponseRequested|TeamTask|ReminderOverrideDefault|ReminderPlaySound|AlternateRecipientAllowed|AutoForwarded|DeleteAfterSubmit|OriginatorDeliveryReportRequested|ReadReceiptRequested|RecipientReassignmentProhibited|HasPicture|Journal|"
        ''' <summary>Standard MAPI property ids and the item properties they are.</summary>
        Private Shared ReadOnly dicTags As New Dictionary(Of Integer, String) From {{&H1A, "MessageClass"}, {&H37, "Subject"}, {&H1000, "Body"}, {&H1013, "HTMLBody"},
            {&HC1A, "SenderName"}, {&HC1F, "SenderEmailAddress"}, {&HE04, "To"}, {&HE03, "CC"}, {&HE02, "BCC"}, {&HE06, "ReceivedTime"}, {&H39, "SentOn"},
            {&H3007, "CreationTime"}, {&H3008, "LastModificationTime"}, {&H3A16, "CompanyName"}, {&H3A17, "JobTitle"}, {&H3A08, "BusinessTelephoneNumber"}}
        Private Shared ReadOnly datNone As New Date(4501, 1, 1)

        Public Folder As StoreFolder
        Public FilePath As String
        Private ReadOnly dicValues As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly lstNewAttachments As New List(Of String)
        Private Shared ReadOnly dicLoaded As New Dictionary(Of String, StoreItem)
        Private datRead As Date

        Public Sub New(ByVal objFolder As StoreFolder)
            Folder = objFolder
        End Sub

        ''' <summary>
        ''' Every object of one item shares its data, as in Outlook: an item is read once in a
        ''' process, and again only when its file was changed since.
        ''' </summary>
        Public Shared Function Load(ByVal objFolder As StoreFolder, ByVal strFile As String) As StoreItem
            Dim objItem As StoreItem = Nothing
            SyncLock dicLoaded
                If dicLoaded.TryGetValue(strFile, objItem) AndAlso objItem.datRead = File.GetLastWriteTimeUtc(strFile) Then Return objItem
            End SyncLock
            objItem = New StoreItem(objFolder) With {.FilePath = strFile}
            If Not File.Exists(strFile) Then Return objItem
            Dim strLines() As String = File.ReadAllText(strFile).Replace(vbCrLf, vbLf).Split(CChar(vbLf))
            Dim i As Integer = 0
            Do While i < strLines.Length AndAlso strLines(i) <> ""
                Dim intColon As Integer = strLines(i).IndexOf(":"c)
                If intColon > 0 Then objItem.dicValues(strLines(i).Substring(0, intColon).Trim()) = Regex.Replace(strLines(i).Substring(intColon + 1).TrimStart(), "\\(.)", Function(m) If(m.Groups(1).Value = "n", vbCrLf, m.Groups(1).Value))
                i += 1
            Loop
            If i < strLines.Length - 1 Then objItem.dicValues("Body") = String.Join(vbCrLf, strLines, i + 1, strLines.Length - i - 1)
            If objItem.Raw("MessageClass") = "" And Path.GetFileName(strFile) <> ".folder" Then objItem.Raw("MessageClass") = StoreFolder.MessageClassOf(objFolder.DefaultItemType)
            objItem.Remember()
            Return objItem
        End Function

        Private Sub Remember()
            datRead = File.GetLastWriteTimeUtc(FilePath)
            SyncLock dicLoaded
                dicLoaded(FilePath) = Me
            End SyncLock
        End Sub

        ''' <summary>
        ''' The stored text of a key, Nothing when absent; setting Nothing removes it. As in Outlook,
        ''' an item with a body and no HTMLBody of its own gives its body as HTML for HTMLBody.
        ''' </summary>
        Public Property Raw(ByVal strKey As String) As String
            Get
                Dim strValue As String = Nothing
                dicValues.TryGetValue(strKey, strValue)
                If strValue Is Nothing AndAlso strKey.Equals("HTMLBody", StringComparison.OrdinalIgnoreCase) AndAlso Raw("Body") <> "" Then
                    strValue = "<html><body>" & Net.WebUtility.HtmlEncode(Raw("Body").Replace(vbCrLf, vbLf)).Replace(vbLf, "<br>" & vbCrLf) & "</body></html>"
                End If
                Return strValue
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then dicValues.Remove(strKey) Else dicValues(strKey) = value
            End Set
        End Property

        Public ReadOnly Property Keys As List(Of String)
            Get
                Return dicValues.Keys.ToList()
            End Get
        End Property

        Public ReadOnly Property EntryID As String
            Get
                If FilePath Is Nothing OrElse Not File.Exists(FilePath) Then Return ""
                Return MailStore.ToHex(FilePath.Substring(Folder.Store.Root.Length + 1).Replace("\", "/"))
            End Get
        End Property

        Private ReadOnly Property FilesDir As String
            Get
                Return Path.ChangeExtension(FilePath, ".files")
            End Get
        End Property

        ''' <summary>OlUserPropertyType of a property: 5 date, 3 number, 6 yes/no, 1 text.</summary>
        Public Function TypeOfProperty(ByVal strName As String) As Integer
            If strName.StartsWith("User.") Then Return CInt(If(Raw("UserType." & strName.Substring(5)), "1"))
            If strName.EndsWith("Time") Or DATE_NAMES.Contains("|" & strName & "|") Then Return 5
            If NUMBER_NAMES.Contains("|" & strName & "|") Then Return 3
            If BOOLEAN_NAMES.Contains("|" & strName & "|") Then Return 6
            Return 1
        End Function

        ''' <summary>A property read through the object model: typed, and Outlook's empty value when absent.</summary>
        Public Function GetValue(ByVal strName As String) As Object
            If strName.Equals("Size", StringComparison.OrdinalIgnoreCase) Then Return CInt(If(File.Exists(FilePath), New FileInfo(FilePath).Length, 0) + AttachmentFiles().Sum(Function(s) New FileInfo(s).Length))
            Dim strValue As String = Raw(strName)
            Select Case TypeOfProperty(strName)
                Case 5 : Return If(strValue = "", datNone, Date.Parse(strValue, CultureInfo.InvariantCulture))
                Case 3, 14
                    If strValue = "" Then Return If(strName = "Importance", 1, 0)
                    Dim dblValue As Double = Double.Parse(strValue, CultureInfo.InvariantCulture)
                    Return If(strName.StartsWith("User."), CObj(dblValue), CInt(dblValue))
                Case 6 : Return strValue <> "" AndAlso Boolean.Parse(strValue)
                Case Else : Return If(strValue, "")
            End Select
        End Function

        Public Sub SetValue(ByVal strName As String, ByVal objValue As Object)
            If TypeOf objValue Is [Enum] Then objValue = Convert.ToInt32(objValue)
            If TypeOf objValue Is Date Then
                Raw(strName) = CDate(objValue).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            Else
                Raw(strName) = If(objValue Is Nothing OrElse IsDBNull(objValue), "", Convert.ToString(objValue, CultureInfo.InvariantCulture))
            End If
        End Sub

        ''' <summary>The item property a MAPI tag stands for: a user property for a named id, a known property, else the tag itself.</summary>
        Public Function FieldName(ByVal intTag As Integer) As String
            Dim intID As Integer = (intTag >> 16) And &HFFFF
            If intID >= &H8000 Then Return "User." & Folder.Store.NamedPropertyName(intID)
            If dicTags.ContainsKey(intID) Then Return dicTags(intID)
            Return "0x" & intTag.ToString("X8")
        End Function

        ''' <summary>A property by MAPI tag, as MAPI gives it: Nothing when absent, times in UTC.</summary>
        Public Function GetField(ByVal intTag As Integer) As Object
            Dim strName As String = FieldName(intTag)
            If Raw(strName) Is Nothing Then Return Nothing
            Dim objValue As Object = GetValue(strName)
            Return If(TypeOf objValue Is Date, CDate(objValue).ToUniversalTime(), objValue)
        End Function

        Public Sub SetField(ByVal intTag As Integer, ByVal objValue As Object)
            Dim strName As String = FieldName(intTag)
            If strName.StartsWith("User.") And TypeOfProperty(strName) = 1 And Not TypeOf objValue Is String Then
                Raw("UserType." & strName.Substring(5)) = If(TypeOf objValue Is Date, "5", If(TypeOf objValue Is Boolean, "6", "3"))
            End If
            SetValue(strName, If(TypeOf objValue Is Date, CDate(objValue).ToLocalTime(), objValue))
        End Sub

        Public Function AttachmentFiles() As List(Of String)
            Dim lstFiles As New List(Of String)
            If FilePath IsNot Nothing AndAlso Directory.Exists(FilesDir) Then lstFiles.AddRange(Directory.GetFiles(FilesDir).OrderBy(Function(s) s, StringComparer.OrdinalIgnoreCase))
            lstFiles.AddRange(lstNewAttachments)
            Return lstFiles
        End Function

        Public Sub RemoveAttachment(ByVal strFile As String)
            If Not lstNewAttachments.Remove(strFile) Then File.Delete(strFile)
        End Sub

        ''' <summary>Attaches a copy of the file; it is kept with the item when the item is saved.</summary>
        Public Sub AddAttachment(ByVal strFile As String)
            If Not File.Exists(strFile) Then Throw New FileNotFoundException("Cannot find this file.", strFile)
            lstNewAttachments.Add(Path.GetFullPath(strFile))
        End Sub

        ''' <summary>The tag of a named property: its id, with no type.</summary>
        Public Function NamedTag(ByVal strName As String) As Integer
            Return Folder.Store.NamedPropertyID(strName) << 16
        End Function

        ''' <summary>Writes the file as it stands, or a copy of it to strFile (also used for a folder's .folder file).</summary>
        Public Sub Write(Optional ByVal strFile As String = Nothing)
            Dim sbText As New StringBuilder
            For Each kvValue In dicValues
                If Not kvValue.Key.Equals("Body", StringComparison.OrdinalIgnoreCase) Then sbText.Append(kvValue.Key).Append(": ").Append(kvValue.Value.Replace("\", "\\").Replace(vbCrLf, "\n").Replace(vbLf, "\n").Replace(vbCr, "\n")).Append(vbLf)
            Next
            File.WriteAllText(If(strFile, FilePath), sbText.Append(vbLf).Append(Raw("Body")).ToString())
            If strFile Is Nothing Then Remember()
        End Sub

        ''' <summary>Saves the item into its folder; a new item raises ItemAdd on that folder's Items.</summary>
        Public Sub Save()
            Dim blnNew As Boolean = FilePath Is Nothing
            If blnNew Then FilePath = Path.Combine(Folder.Dir, Now.ToString("yyyyMMdd-HHmmss-fff-", CultureInfo.InvariantCulture) & Guid.NewGuid().ToString("N").Substring(0, 6) & ".item")
            If Raw("CreationTime") Is Nothing Then SetValue("CreationTime", Now)
            SetValue("LastModificationTime", Now)
            Write()
            For Each strFile In lstNewAttachments
                Directory.CreateDirectory(FilesDir)
                File.Copy(strFile, Path.Combine(FilesDir, Path.GetFileName(strFile)), True)
            Next
            lstNewAttachments.Clear()
            If blnNew Then Items.RaiseItemAdd(Me)
        End Sub

        ''' <summary>Removes the item and its attachments for good.</summary>
        Public Sub Delete()
            If FilePath IsNot Nothing AndAlso Directory.Exists(FilesDir) Then Directory.Delete(FilesDir, True)
            If FilePath IsNot Nothing AndAlso File.Exists(FilePath) Then File.Delete(FilePath)
            FilePath = Nothing
        End Sub

        Public Sub MoveTo(ByVal objFolder As StoreFolder)
            If FilePath Is Nothing Then
                Folder = objFolder
                Save()
                Return
            End If
            Dim strOldFiles As String = FilesDir
            Dim strNewPath As String = Path.Combine(objFolder.Dir, Path.GetFileName(FilePath))
            If File.Exists(strNewPath) Then strNewPath = Path.Combine(objFolder.Dir, Guid.NewGuid().ToString("N") & ".item")
            File.Move(FilePath, strNewPath)
            FilePath = strNewPath
            Remember()
            Folder = objFolder
            If Directory.Exists(strOldFiles) Then Directory.Move(strOldFiles, FilesDir)
            Items.RaiseItemAdd(Me)
        End Sub

        Public Function CopyTo(ByVal objFolder As StoreFolder) As StoreItem
            Dim objCopy As New StoreItem(objFolder)
            For Each kvValue In dicValues
                objCopy.dicValues.Add(kvValue.Key, kvValue.Value)
            Next
            objCopy.lstNewAttachments.AddRange(AttachmentFiles())
            objCopy.Save()
            Return objCopy
        End Function
    End Class

    ''' <summary>
    ''' An item object of either object model: a property it does not declare is read and written
    ''' late-bound through the item's stored properties.
    ''' </summary>
    Public MustInherit Class ItemObject
        Inherits DynamicObject

        Public Data As StoreItem

        Public ReadOnly Property EntryID As String
            Get
                Return Data.EntryID
            End Get
        End Property

        Public Overrides Function TryGetMember(ByVal binder As GetMemberBinder, ByRef result As Object) As Boolean
            result = Data.GetValue(binder.Name)
            Return True
        End Function

        Public Overrides Function TrySetMember(ByVal binder As SetMemberBinder, ByVal value As Object) As Boolean
            Data.SetValue(binder.Name, value)
            Return True
        End Function

        ''' <summary>A property read with empty parentheses, such as SenderName().</summary>
        Public Overrides Function TryInvokeMember(ByVal binder As InvokeMemberBinder, ByVal args() As Object, ByRef result As Object) As Boolean
            If args.Length > 0 Then Return False
            result = Data.GetValue(binder.Name)
            Return True
        End Function
    End Class

    ''' <summary>A collection of the object models: Count, a 1-based or by-name Item, For Each.</summary>
    <System.Reflection.DefaultMember("Item")>
    Public MustInherit Class ObjectList
        Implements IEnumerable

        Protected MustOverride Function List() As IList

        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Dim lstObjects As IList = List()
                If Not TypeOf Index Is String Then Return lstObjects(CInt(Index) - 1)
                For Each objItem As Object In lstObjects
                    If String.Equals(objItem.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return objItem
                Next
                Throw New System.Runtime.InteropServices.COMException("The attempted operation failed. An object could not be found: " & CStr(Index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function
    End Class

    ''' <summary>A small chooser: the folder picker and the address book of the stand-ins.</summary>
    Public Module Chooser
        ''' <summary>The positions chosen, or Nothing when the user cancels.</summary>
        Public Function Choose(ByVal strTitle As String, ByVal lstEntries As IEnumerable(Of String), ByVal blnMany As Boolean) As List(Of Integer)
            Using frmChooser As New System.Windows.Forms.Form With {.Text = strTitle, .Width = 420, .Height = 360, .StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen}
                Dim lstChoices As New System.Windows.Forms.ListBox With {.Dock = System.Windows.Forms.DockStyle.Fill, .SelectionMode = If(blnMany, System.Windows.Forms.SelectionMode.MultiExtended, System.Windows.Forms.SelectionMode.One)}
                Dim cmdOK As New System.Windows.Forms.Button With {.Text = "OK", .Dock = System.Windows.Forms.DockStyle.Bottom, .DialogResult = System.Windows.Forms.DialogResult.OK}
                lstChoices.Items.AddRange(lstEntries.Cast(Of Object).ToArray())
                frmChooser.Controls.AddRange({lstChoices, cmdOK})
                frmChooser.AcceptButton = cmdOK
                If frmChooser.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return Nothing
                Return lstChoices.SelectedIndices.Cast(Of Integer).ToList()
            End Using
        End Function
    End Module

End Namespace
