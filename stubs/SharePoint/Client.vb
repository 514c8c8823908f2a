' Stands in for the SharePoint client object model (Microsoft.SharePoint.Client): the classes and
' members the helper calls. As in the real library, a context queues the work asked of it and
' ExecuteQuery does it in order against the server (Server.vb); the first server error stops the
' rest and comes out of ExecuteQuery as a ServerException. Credentials are taken as given.

Public MustInherit Class ClientObject
    Friend Ctx As ClientRuntimeContext

    ''' <summary>
    ''' Fills the object from the server; Load queues it.
    ''' </summary>
    Friend Overridable Sub Refresh()
    End Sub

    Friend Overridable Sub Adopt(objFrom As ClientObject)
        Ctx = objFrom.Ctx
    End Sub

    Friend Sub Queue(subWork As Action)
        Ctx.colQueue.Add(subWork)
    End Sub
End Class

Public MustInherit Class ClientObjectCollection(Of T As ClientObject)
    Inherits ClientObject
    Implements IQueryable(Of T)

    Friend colItems As New List(Of T)

    Public ReadOnly Property Count As Integer
        Get
            Return colItems.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Return colItems.GetEnumerator()
    End Function

    Private Function GetItemsEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return colItems.GetEnumerator()
    End Function

    Private ReadOnly Property ElementType As Type Implements IQueryable.ElementType
        Get
            Return GetType(T)
        End Get
    End Property

    Private ReadOnly Property QueryExpression As Expression Implements IQueryable.Expression
        Get
            Return Expression.Constant(Me)
        End Get
    End Property

    Private ReadOnly Property Provider As IQueryProvider Implements IQueryable.Provider
        Get
            Return colItems.AsQueryable().Provider
        End Get
    End Property
End Class

Public Module ClientObjectQueryableExtension
    <System.Runtime.CompilerServices.Extension>
    Public Function Include(Of T As ClientObject)(clientObjects As IQueryable(Of T), ParamArray retrievals As Expression(Of Func(Of T, Object))()) As IQueryable(Of T)
        ' Include returns the query unchanged and ignores every retrieval in this stub; in the
        ' real library it adds the listed properties to what is fetched for each object. This
        ' makes no difference here because each object is read in full when it is refreshed.
        Return clientObjects
    End Function
End Module

Public Class ClientRuntimeContext
    Friend colQueue As New List(Of Action)

    Public Property Url As String
    Public Property Credentials As ICredentials
    Public Property AuthenticationMode As ClientAuthenticationMode
    Public Property FormsAuthenticationLoginInfo As FormsAuthenticationLoginInfo
    Public Property ServerVersion As Version
    Public Event ExecutingWebRequest As EventHandler(Of WebRequestEventArgs)

    ''' <summary>
    ''' Loads the whole object; the retrievals only narrow what the real server sends back.
    ''' </summary>
    Public Sub Load(Of T As ClientObject)(clientObject As T, ParamArray retrievals As Expression(Of Func(Of T, Object))())
        colQueue.Add(AddressOf clientObject.Refresh)
    End Sub

    Public Function LoadQuery(Of T As ClientObject)(clientObjects As IQueryable(Of T)) As IEnumerable(Of T)
        Dim objCollection As ClientObject = CType(clientObjects, ClientObject)
        colQueue.Add(AddressOf objCollection.Refresh)
        Return clientObjects
    End Function

    Public Function CastTo(Of T As ClientObject)(obj As ClientObject) As T
        Dim objCast As T = CType(Activator.CreateInstance(GetType(T), True), T)
        objCast.Adopt(obj)
        Return objCast
    End Function

    Public Sub ExecuteQuery()
        ' Handlers of this event get a fresh WebRequestExecutor whose RequestHeaders are never
        ' read afterwards, so headers they add have no effect in this stub; the real library sends
        ' them with the request to the server.
        RaiseEvent ExecutingWebRequest(Me, New WebRequestEventArgs())
        Dim colWork As List(Of Action) = colQueue
        colQueue = New List(Of Action)
        ' ServerVersion here is built from the major number SERVER_VERSION alone, with a minor
        ' number of 0 and no build or revision parts, while the real client takes the full version
        ' reported by the server.
        ServerVersion = New Version(SERVER_VERSION, 0)
        For Each subWork As Action In colWork
            subWork()
        Next
    End Sub

    ''' <summary>
    ''' The account the server sees: the one in the credentials, else the one this program runs as.
    ''' </summary>
    Friend Function LoginName() As String
        If FormsAuthenticationLoginInfo IsNot Nothing Then Return FormsAuthenticationLoginInfo.UserName
        Dim objCredential As NetworkCredential = TryCast(Credentials, NetworkCredential)
        If objCredential IsNot Nothing AndAlso objCredential.UserName <> "" Then Return If(objCredential.Domain = "", "", objCredential.Domain & "\") & objCredential.UserName
        Return Environment.UserDomainName & "\" & Environment.UserName
    End Function
End Class

Public Class ClientContext
    Inherits ClientRuntimeContext

    Public ReadOnly Property Web As Web
    Public ReadOnly Property Site As Site

    Public Sub New(webFullUrl As String)
        Url = webFullUrl
        Web = New Web(Me, webFullUrl)
        Site = New Site With {.Ctx = Me, .strUrl = webFullUrl}
    End Sub

    Public Sub New(webFullUrl As Uri)
        Me.New(webFullUrl.AbsoluteUri)
    End Sub
End Class

Public Class FormsAuthenticationLoginInfo
    Public Property UserName As String

    Public Sub New(userName As String, password As String)
        ' The password is dropped in this stub and only the user name is kept; the real
        ' FormsAuthenticationLoginInfo keeps both and uses them to sign in. Here LoginName reads
        ' UserName without any check.
        Me.UserName = userName
    End Sub
End Class

Public Class WebRequestEventArgs
    Inherits EventArgs
    Public ReadOnly Property WebRequestExecutor As New WebRequestExecutor
End Class

Public Class WebRequestExecutor
    Public ReadOnly Property RequestHeaders As New WebHeaderCollection
End Class

Public Class ClientResult(Of T)
    Public Property Value As T
End Class

Public Class ServerException
    Inherits Exception

    Public ReadOnly Property ServerErrorTypeName As String
    Public ReadOnly Property ServerErrorCode As Integer

    Friend Sub New(strMessage As String, strTypeName As String, intCode As Integer)
        MyBase.New(strMessage)
        ServerErrorTypeName = strTypeName
        ServerErrorCode = intCode
        Source = "Microsoft.SharePoint.Client.Runtime"
    End Sub
End Class

Public Class PropertyOrFieldNotInitializedException
    Inherits InvalidOperationException

    Friend Sub New()
        MyBase.New("The property or field has not been initialized. It has not been requested or the request has not been executed. It may need to be explicitly requested.")
    End Sub
End Class

''' <summary>
''' Work queued between StartTry and its end runs as one step; a server error there runs the work
''' queued in StartCatch instead, and ExecuteQuery goes on.
''' </summary>
Public Class ExceptionHandlingScope
    Private ReadOnly objContext As ClientRuntimeContext
    Private colOuter, colTry, colCatch As List(Of Action)

    Public Property HasException As Boolean
    Public Property ErrorMessage As String
    Public Property ServerErrorTypeName As String
    Public Property ServerErrorCode As Integer
    Public Property ServerErrorValue As String
    Public Property ServerErrorDetails As Object
    Public Property ServerStackTrace As String

    Public Sub New(context As ClientRuntimeContext)
        objContext = context
    End Sub

    Public Function StartScope() As IDisposable
        colOuter = objContext.colQueue
        colTry = New List(Of Action)
        colCatch = New List(Of Action)
        Return New Ending(Sub()
                              objContext.colQueue = colOuter
                              colOuter.Add(AddressOf Run)
                          End Sub)
    End Function

    Public Function StartTry() As IDisposable
        objContext.colQueue = colTry
        Return New Ending(Sub() objContext.colQueue = colOuter)
    End Function

    Public Function StartCatch() As IDisposable
        objContext.colQueue = colCatch
        Return New Ending(Sub() objContext.colQueue = colOuter)
    End Function

    Private Sub Run()
        Try
            colTry.ForEach(Sub(subWork) subWork())
        Catch ex As ServerException
            HasException = True
            ErrorMessage = ex.Message
            ServerErrorTypeName = ex.ServerErrorTypeName
            ServerErrorCode = ex.ServerErrorCode
            ' ServerErrorValue and ServerErrorDetails are never set in this stub and keep their
            ' default values; the real scope also fills them from the server's error.
            ServerStackTrace = ex.StackTrace
            colCatch.ForEach(Sub(subWork) subWork())
        End Try
    End Sub

    Private Class Ending
        Implements IDisposable
        Private ReadOnly subEnd As Action

        Public Sub New(subEnd As Action)
            Me.subEnd = subEnd
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            subEnd()
        End Sub
    End Class
End Class

Public Class Site
    Inherits ClientObject
    Friend strUrl As String

    Public Property Url As String

    ''' <summary>
    ''' The site collection: /sites/name or /teams/name below the host, else the host's root.
    ''' </summary>
    Friend Overrides Sub Refresh()
        Dim objUri As New Uri(strUrl)
        Dim strParts As String() = objUri.AbsolutePath.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
        Url = objUri.GetLeftPart(UriPartial.Authority) & If(strParts.Length > 1 AndAlso (strParts(0) = "sites" OrElse strParts(0) = "teams"), "/" & strParts(0) & "/" & strParts(1), "")
    End Sub
End Class

Public Class Web
    Inherits ClientObject
    Friend strUrl As String

    Public ReadOnly Property Lists As ListCollection
    Public ReadOnly Property Webs As WebCollection
    Public ReadOnly Property CurrentUser As User
    Public ReadOnly Property SiteUserInfoList As List
    Public Property Title As String
    Public Property Url As String
    Public Property ServerRelativeUrl As String
    Public Property Id As Guid

    Friend Sub New(context As ClientRuntimeContext, strWebUrl As String)
        Ctx = context
        strUrl = strWebUrl.TrimEnd("/"c)
        Lists = New ListCollection With {.Ctx = context, .objWeb = Me}
        Webs = New WebCollection With {.Ctx = context, .objWeb = Me}
        CurrentUser = New User With {.Ctx = context, .objWeb = Me}
        ' The server always has this list; here it is made on first use.
        SiteUserInfoList = New List(Me, Function() If(FindList(Function(e) e.@BaseTemplate = "112"), CreateList("User Information List", 112)))
    End Sub

    ''' <summary>
    ''' The site's folder; for a site that does not exist the answer is a web server's.
    ''' </summary>
    Friend Function Location() As String
        Dim strFolder As String = ServerFolder(strUrl)
        If Not Directory.Exists(strFolder) Then Throw New WebException("The remote server returned an error: (404) Not Found.")
        Return strFolder
    End Function

    Friend Function RelativeUrl() As String
        Return Uri.UnescapeDataString(New Uri(strUrl).AbsolutePath).TrimEnd("/"c)
    End Function

    Friend Overrides Sub Refresh()
        Dim strFolder As String = Location()
        Dim strWebFile As String = Path.Combine(strFolder, "web.xml")
        Title = If(IO.File.Exists(strWebFile), ReadXml(strWebFile).@Title, Path.GetFileName(strFolder))
        Url = strUrl
        ServerRelativeUrl = If(RelativeUrl() = "", "/", RelativeUrl())
        ' A site's id is fixed by its folder.
        Id = New Guid(Security.Cryptography.MD5.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(strFolder)))
    End Sub

    ''' <summary>
    ''' The account may manage the site (its lists and sub-sites) when it may write in its folder.
    ''' </summary>
    Public Function DoesUserHavePermissions(permissionMask As BasePermissions) As ClientResult(Of Boolean)
        Dim objResult As New ClientResult(Of Boolean)
        Queue(Sub() objResult.Value = Not New DirectoryInfo(Location()).Attributes.HasFlag(FileAttributes.ReadOnly))
        Return objResult
    End Function

    Public Function GetFileByServerRelativeUrl(serverRelativeUrl As String) As File
        Return New File With {.Ctx = Ctx, .strUrl = New Uri(New Uri(strUrl), serverRelativeUrl).AbsoluteUri}
    End Function

    ''' <summary>
    ''' The list whose folder has this server-relative address.
    ''' </summary>
    Public Function GetList(strUrl As String) As List
        Return New List(Me, Function()
                                Dim strFound As String = ListFolders().FirstOrDefault(Function(d) String.Equals(New List(Me, Function() d).ServerRelativeFolder(), strUrl.TrimEnd("/"c), StringComparison.OrdinalIgnoreCase))
                                If strFound Is Nothing Then Throw Fault("File Not Found.", "System.IO.FileNotFoundException", -2147024894)
                                Return strFound
                            End Function)
    End Function

    Friend Function ListFolders() As String()
        Dim strLists As String = Path.Combine(Location(), "Lists")
        If Not Directory.Exists(strLists) Then Return {}
        Return Directory.GetDirectories(strLists).Where(Function(d) IO.File.Exists(Path.Combine(d, "list.xml"))).OrderBy(Function(d) d, StringComparer.OrdinalIgnoreCase).ToArray()
    End Function

    ''' <summary>
    ''' The folder of the first list whose schema passes the test; with strMissing, a list that is not
    ''' there is the server error of that text.
    ''' </summary>
    Friend Function FindList(fncTest As Func(Of XElement, Boolean), Optional strMissing As String = Nothing) As String
        Dim strFound As String = ListFolders().FirstOrDefault(Function(d) fncTest(ReadXml(Path.Combine(d, "list.xml"))))
        If strFound Is Nothing AndAlso strMissing IsNot Nothing Then Throw Fault(strMissing)
        Return strFound
    End Function

    ''' <summary>
    ''' Makes a list in a folder named after its title without the characters an address cannot hold.
    ''' </summary>
    Friend Function CreateList(strTitle As String, intTemplate As Integer) As String
        If FindList(Function(e) String.Equals(e.@Title, strTitle, StringComparison.OrdinalIgnoreCase)) IsNot Nothing Then
            Throw Fault("A list, survey, discussion board, or document library with the specified title already exists in this Web site.  Please choose another title.", "Microsoft.SharePoint.SPException", -2130575342)
        End If
        Dim strName As String = New String(strTitle.Where(Function(c) InStr("~""#%&*:<>?/\{|}", c) = 0).ToArray()).Trim(" "c, "."c)
        Dim strFolder As String = Path.Combine(Location(), "Lists", strName)
        Dim intNumber As Integer = 0
        While Directory.Exists(strFolder)
            intNumber += 1
            strFolder = Path.Combine(Location(), "Lists", strName & intNumber)
        End While
        WriteXml(NewListSchema(strTitle, intTemplate), Path.Combine(strFolder, "list.xml"))
        Return strFolder
    End Function
End Class

Public Class WebCollection
    Inherits ClientObjectCollection(Of Web)
    Friend objWeb As Web

    Public Function Add(parameters As WebCreationInformation) As Web
        Dim objNew As New Web(Ctx, objWeb.strUrl & "/" & parameters.Url)
        Queue(Sub()
                  If Directory.Exists(ServerFolder(objNew.strUrl)) Then
                      Throw Fault("The Web site address """ & objNew.RelativeUrl() & """ is already in use.", "Microsoft.SharePoint.SPException", -2130575294)
                  End If
                  ' UseSamePermissionsAsParentSite is never read in this stub, and no permissions
                  ' are set up for the new site. The real call makes the new site inherit or break
                  ' permissions according to that flag.
                  WriteXml(<Web Title=<%= parameters.Title %> Description=<%= parameters.Description %> WebTemplate=<%= parameters.WebTemplate %> Language=<%= parameters.Language %>/>,
                           Path.Combine(objWeb.Location(), parameters.Url, "web.xml"))
              End Sub)
        Return objNew
    End Function

    Friend Overrides Sub Refresh()
        colItems = Directory.GetDirectories(objWeb.Location()).Where(Function(d) Path.GetFileName(d) <> "Lists").OrderBy(Function(d) d, StringComparer.OrdinalIgnoreCase).Select(Function(d) New Web(Ctx, objWeb.strUrl & "/" & Path.GetFileName(d))).ToList()
        colItems.ForEach(Sub(objSubWeb) objSubWeb.Refresh())
    End Sub
End Class

Public Class WebCreationInformation
    Public Property Url As String
    Public Property Title As String
    Public Property Description As String
    Public Property WebTemplate As String
    Public Property Language As Integer
    Public Property UseSamePermissionsAsParentSite As Boolean
End Class

Public Class BasePermissions
    ''' <summary>
    ''' Every permission asked for is the right to manage the site (see DoesUserHavePermissions).
    ''' </summary>
    Public Sub [Set](perm As PermissionKind)
    End Sub
End Class

''' <summary>
''' The signed-in account, entered in the site's user list on its first visit, as the server does.
''' </summary>
Public Class User
    Inherits ClientObject
    Friend objWeb As Web

    Public Property Id As Integer
    Public Property LoginName As String
    Public Property Email As String
    Public Property Title As String

    Friend Overrides Sub Refresh()
        Dim strLogin As String = Ctx.LoginName()
        Dim objUsers As List = objWeb.SiteUserInfoList
        Dim objUser As ListItem = objUsers.ReadItems().FirstOrDefault(Function(i) String.Equals(CStr(i("Name")), strLogin, StringComparison.OrdinalIgnoreCase))
        If objUser Is Nothing Then
            objUser = New ListItem(objUsers, 0)
            objUser("Name") = strLogin
            objUser("Title") = Mid(strLogin, InStr(strLogin, "\") + 1)
            objUser("IsActive") = True
            objUser.Save()
            objUser.Refresh()
        End If
        Id = objUser.Id
        LoginName = strLogin
        Email = CStr(objUser("EMail"))
        Title = CStr(objUser("Title"))
    End Sub
End Class

Public Class ListCollection
    Inherits ClientObjectCollection(Of List)
    Friend objWeb As Web

    Public Function GetByTitle(title As String) As List
        Return New List(objWeb, Function() objWeb.FindList(Function(e) String.Equals(e.@Title, title, StringComparison.OrdinalIgnoreCase), "List '" & title & "' does not exist at site with URL '" & objWeb.strUrl & "'."))
    End Function

    Public Function GetById(id As Guid) As List
        Return New List(objWeb, Function() objWeb.FindList(Function(e) New Guid(e.@Id) = id, "List does not exist." & vbCrLf & vbCrLf & "The page you selected contains a list that does not exist.  It may have been deleted by another user."))
    End Function

    Public Function Add(parameters As ListCreationInformation) As List
        Dim objList As New List(objWeb, Nothing)
        Queue(Sub() objList.strFolder = objWeb.CreateList(parameters.Title, parameters.TemplateType))
        Return objList
    End Function

    Friend Overrides Sub Refresh()
        colItems = objWeb.ListFolders().Select(Function(d) New List(objWeb, Function() d)).ToList()
        colItems.ForEach(Sub(objList) objList.Refresh())
    End Sub
End Class

Public Class ListCreationInformation
    Public Property Title As String
    Public Property TemplateType As Integer
End Class

Public Class List
    Inherits ClientObject
    Friend objWeb As Web
    Friend strFolder As String
    Private ReadOnly fncFind As Func(Of String)

    Public ReadOnly Property Fields As FieldCollection
    Public ReadOnly Property RootFolder As Folder
    Public Property Title As String
    Public Property Description As String
    Public Property Id As Guid
    Public Property BaseTemplate As Integer
    Public Property BaseType As BaseType
    Public Property DefaultViewUrl As String

    Friend Sub New(web As Web, fncFind As Func(Of String))
        Ctx = web.Ctx
        objWeb = web
        Me.fncFind = fncFind
        Fields = New FieldCollection With {.Ctx = Ctx, .objList = Me}
        RootFolder = New Folder With {.Ctx = Ctx, .objList = Me}
    End Sub

    ''' <summary>
    ''' The list's folder, found (as the server finds a list) when first needed.
    ''' </summary>
    Friend Function Location() As String
        If strFolder Is Nothing Then strFolder = fncFind()
        Return strFolder
    End Function

    Friend Function ServerRelativeFolder() As String
        Return objWeb.RelativeUrl() & "/Lists/" & Path.GetFileName(Location())
    End Function

    Friend Function Schema() As XElement
        Return ReadXml(Path.Combine(Location(), "list.xml"))
    End Function

    Friend Sub SaveSchema(elSchema As XElement)
        WriteXml(elSchema, Path.Combine(Location(), "list.xml"))
    End Sub

    Friend Overrides Sub Refresh()
        Dim elSchema As XElement = Schema()
        Title = elSchema.@Title
        Description = elSchema.@Description
        Id = New Guid(elSchema.@Id)
        BaseTemplate = CInt(elSchema.@BaseTemplate)
        BaseType = If(BaseTemplate = 101, BaseType.DocumentLibrary, If(BaseTemplate = 1100, BaseType.Issue, BaseType.GenericList))
        DefaultViewUrl = ServerRelativeFolder() & "/AllItems.aspx"
    End Sub

    Public Sub Update()
        Queue(Sub()
                  Dim elSchema As XElement = Schema()
                  If Title IsNot Nothing Then elSchema.@Title = Title
                  If Description IsNot Nothing Then elSchema.@Description = Description
                  SaveSchema(elSchema)
              End Sub)
    End Sub

    Public Function AddItem(parameters As ListItemCreationInformation) As ListItem
        ' The creation parameters are ignored, so a new item always goes at the list's root. In
        ' the real library, ListItemCreationInformation can also name a folder, a leaf name and an
        ' underlying object type.
        Return New ListItem(Me, 0)
    End Function

    Public Function GetItemById(id As Integer) As ListItem
        Return New ListItem(Me, id)
    End Function

    Public Function GetItems(query As CamlQuery) As ListItemCollection
        Return New ListItemCollection With {.Ctx = Ctx, .objList = Me, .objQuery = query}
    End Function

    Friend Function ReadItems() As List(Of ListItem)
        Dim strItems As String = Path.Combine(Location(), "Items")
        Dim colRead As New List(Of ListItem)
        If Directory.Exists(strItems) Then colRead.AddRange(Directory.GetFiles(strItems, "*.xml").Select(Function(f) New ListItem(Me, CInt(Path.GetFileNameWithoutExtension(f)))))
        colRead.ForEach(Sub(objItem) objItem.Refresh())
        Return colRead
    End Function

    ''' <summary>
    ''' Adds a field from its XML. Its internal name is its Name (with AddFieldInternalNameHint) or else
    ''' its display name, encoded as the server encodes names, cut to 32 characters and made unique.
    ''' </summary>
    Friend Function AddField(strXml As String, options As AddFieldOptions) As XElement
        Dim elSchema As XElement = Schema()
        Dim elField As XElement = XElement.Parse(strXml)
        If TypeKind(elField.@Type) = FieldType.Invalid Then
            Throw Fault("Field type " & elField.@Type & " is not installed properly. Go to the list settings page to delete this field.", "Microsoft.SharePoint.SPException", -2130575340)
        End If
        Dim strBase As String = Left(XmlConvert.EncodeLocalName(If(options.HasFlag(AddFieldOptions.AddFieldInternalNameHint) AndAlso elField.@Name <> "", elField.@Name, elField.@DisplayName)), 32)
        Dim strName As String = strBase
        Dim intNumber As Integer = 0
        While elSchema.<Fields>.<Field>.Any(Function(f) String.Equals(f.@Name, strName, StringComparison.OrdinalIgnoreCase))
            strName = strBase & intNumber
            intNumber += 1
        End While
        elField.@Name = strName
        elField.@StaticName = strName
        elField.@ID = Guid.NewGuid().ToString("B")
        elSchema.<Fields>(0).Add(elField)
        SaveSchema(elSchema)
        Return elField
    End Function

    Friend Sub SaveField(elField As XElement)
        Dim elSchema As XElement = Schema()
        Dim elOld As XElement = elSchema.<Fields>.<Field>.FirstOrDefault(Function(f) f.@Name = elField.@Name)
        If elOld Is Nothing Then Throw Fault("Column '" & elField.@Name & "' does not exist. It may have been deleted by another user.")
        elOld.ReplaceWith(elField)
        SaveSchema(elSchema)
    End Sub
End Class

Public Class Folder
    Inherits ClientObject
    Friend objList As List

    Public Property ServerRelativeUrl As String

    Friend Overrides Sub Refresh()
        ServerRelativeUrl = objList.ServerRelativeFolder()
    End Sub
End Class

Public Class FieldCollection
    Inherits ClientObjectCollection(Of Field)
    Friend objList As List

    Public Function AddFieldAsXml(schemaXml As String, addToDefaultView As Boolean, options As AddFieldOptions) As Field
        Dim objField As New Field With {.Ctx = Ctx, .objList = objList}
        ' addToDefaultView is ignored in this stub and no view is changed; the real AddFieldAsXml
        ' adds the field to the list's default view when that flag is True.
        Queue(Sub() objField.elSchema = objList.AddField(schemaXml, options))
        Return objField
    End Function

    ''' <summary>
    ''' A field not among those loaded is the server's error when it is updated.
    ''' </summary>
    Public Function GetByInternalNameOrTitle(strName As String) As Field
        Return If(colItems.FirstOrDefault(Function(f) f.InternalName = strName OrElse f.Title = strName), New Field With {.Ctx = Ctx, .objList = objList, .elSchema = <Field Name=<%= strName %>/>})
    End Function

    Friend Overrides Sub Refresh()
        colItems = objList.Schema().<Fields>.<Field>.Select(Function(e) Field.Make(objList, e)).ToList()
    End Sub
End Class

''' <summary>
''' A field is its schema XML, as the server keeps it; Update writes it back.
''' </summary>
Public Class Field
    Inherits ClientObject
    Friend objList As List
    Friend elSchema As XElement

    Friend Sub New()
    End Sub

    Friend Shared Function Make(objList As List, elSchema As XElement) As Field
        Dim objField As Field
        Select Case TypeKind(elSchema.@Type)
            Case FieldType.Choice : objField = New FieldChoice
            Case FieldType.MultiChoice : objField = New FieldMultiChoice
            Case FieldType.Lookup : objField = New FieldLookup
            Case FieldType.User : objField = New FieldUser
            Case Else : objField = New Field
        End Select
        objField.Ctx = objList.Ctx
        objField.objList = objList
        objField.elSchema = elSchema
        Return objField
    End Function

    Friend Overrides Sub Adopt(objFrom As ClientObject)
        MyBase.Adopt(objFrom)
        objList = CType(objFrom, Field).objList
        elSchema = CType(objFrom, Field).elSchema
    End Sub

    Friend Function Flag(strName As String) As Boolean
        Return String.Equals(elSchema.Attribute(strName)?.Value, "TRUE", StringComparison.OrdinalIgnoreCase)
    End Function

    Public ReadOnly Property Id As Guid
        Get
            Return New Guid(elSchema.@ID)
        End Get
    End Property

    Public ReadOnly Property InternalName As String
        Get
            Return elSchema.@Name
        End Get
    End Property

    Public ReadOnly Property Title As String
        Get
            Return elSchema.@DisplayName
        End Get
    End Property

    Public ReadOnly Property Hidden As Boolean
        Get
            Return Flag("Hidden")
        End Get
    End Property

    Public ReadOnly Property ReadOnlyField As Boolean
        Get
            Return Flag("ReadOnly")
        End Get
    End Property

    Public ReadOnly Property Sealed As Boolean
        Get
            Return Flag("Sealed")
        End Get
    End Property

    Public Property Required As Boolean
        Get
            Return Flag("Required")
        End Get
        Set(value As Boolean)
            elSchema.@Required = UCase(CStr(value))
        End Set
    End Property

    Public Property FieldTypeKind As FieldType
        Get
            Return TypeKind(elSchema.@Type)
        End Get
        Set(value As FieldType)
            elSchema.@Type = value.ToString()
        End Set
    End Property

    ''' <summary>
    ''' A new schema keeps the field's id and internal name.
    ''' </summary>
    Public Property SchemaXml As String
        Get
            Return elSchema.ToString()
        End Get
        Set(value As String)
            Dim elNew As XElement = XElement.Parse(value)
            elNew.@ID = elSchema.@ID
            elNew.@Name = elSchema.@Name
            elSchema = elNew
        End Set
    End Property

    Public Sub Update()
        Queue(Sub() objList.SaveField(elSchema))
    End Sub
End Class

Public Class FieldMultiChoice
    Inherits Field

    Public Property FillInChoice As Boolean
        Get
            Return Flag("FillInChoice")
        End Get
        Set(value As Boolean)
            elSchema.@FillInChoice = UCase(CStr(value))
        End Set
    End Property

    Public Property Choices As String()
        Get
            Return elSchema.<CHOICES>.<CHOICE>.Select(Function(c) c.Value).ToArray()
        End Get
        Set(value As String())
            elSchema.<CHOICES>.Remove()
            elSchema.Add(<CHOICES><%= From strChoice In value Select <CHOICE><%= strChoice %></CHOICE> %></CHOICES>)
        End Set
    End Property
End Class

Public Class FieldChoice
    Inherits FieldMultiChoice

    Public Property EditFormat As ChoiceFormatType
        Get
            Return If(elSchema.@Format = "RadioButtons", ChoiceFormatType.RadioButtons, ChoiceFormatType.Dropdown)
        End Get
        Set(value As ChoiceFormatType)
            elSchema.@Format = value.ToString()
        End Set
    End Property
End Class

Public Class FieldLookup
    Inherits Field

    Public Property AllowMultipleValues As Boolean
        Get
            Return Flag("Mult")
        End Get
        Set(value As Boolean)
            elSchema.@Mult = UCase(CStr(value))
            elSchema.@Type = FieldTypeKind.ToString() & If(value, "Multi", "")
        End Set
    End Property
End Class

Public Class FieldUser
    Inherits FieldLookup
End Class

Public Class ListItemCreationInformation
End Class

''' <summary>
''' An item's values come from the server when it is loaded; values set are sent by Update.
''' </summary>
Public Class ListItem
    Inherits ClientObject
    Friend ReadOnly objList As List
    Friend intId As Integer
    Private blnLoaded As Boolean
    Private ReadOnly dicValues As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly dicChanges As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Public ReadOnly Property AttachmentFiles As AttachmentCollection

    Friend Sub New(list As List, id As Integer)
        Ctx = list.Ctx
        objList = list
        intId = id
        AttachmentFiles = New AttachmentCollection With {.Ctx = Ctx, .objItem = Me}
    End Sub

    Public ReadOnly Property Id As Integer
        Get
            If Not blnLoaded Then Throw New PropertyOrFieldNotInitializedException()
            Return intId
        End Get
    End Property

    Default Public Property Item(fieldName As String) As Object
        Get
            If dicChanges.ContainsKey(fieldName) Then Return dicChanges(fieldName)
            If Not blnLoaded Then Throw New PropertyOrFieldNotInitializedException()
            Dim objValue As Object = Nothing
            dicValues.TryGetValue(fieldName, objValue)
            Return objValue
        End Get
        Set(value As Object)
            dicChanges(fieldName) = value
        End Set
    End Property

    Friend Function ItemFile(Optional blnMustExist As Boolean = True) As String
        Dim strFile As String = Path.Combine(objList.Location(), "Items", intId & ".xml")
        If blnMustExist AndAlso Not IO.File.Exists(strFile) Then Throw Fault("Item does not exist. It may have been deleted by another user.")
        Return strFile
    End Function

    Friend Function AttachmentFolder() As String
        Return Path.Combine(objList.Location(), "Attachments", CStr(intId))
    End Function

    Public Sub Update()
        Queue(AddressOf Save)
    End Sub

    Public Sub DeleteObject()
        Queue(Sub()
                  IO.File.Delete(ItemFile())
                  If Directory.Exists(AttachmentFolder()) Then Directory.Delete(AttachmentFolder(), True)
              End Sub)
    End Sub

    ''' <summary>
    ''' Writes the values set; a new item takes the list's next id.
    ''' </summary>
    Friend Sub Save()
        Dim elSchema As XElement = objList.Schema()
        Dim elItem As XElement = If(intId = 0, <Item/>, ReadXml(ItemFile()))
        For Each kvpChange As KeyValuePair(Of String, Object) In dicChanges
            Dim strChanged As String = kvpChange.Key
            Dim elField As XElement = elSchema.<Fields>.<Field>.FirstOrDefault(Function(f) String.Equals(f.@Name, strChanged, StringComparison.OrdinalIgnoreCase))
            If elField Is Nothing Then Throw Fault("Column '" & strChanged & "' does not exist. It may have been deleted by another user.")
            SetValue(elItem, elField.@Name, kvpChange.Value)
        Next
        If intId = 0 Then
            intId = CInt(elSchema.@NextId)
            elSchema.@NextId = CStr(intId + 1)
            objList.SaveSchema(elSchema)
            SetValue(elItem, "Created", Date.UtcNow)
        End If
        SetValue(elItem, "Modified", Date.UtcNow)
        WriteXml(elItem, ItemFile(False))
        dicChanges.Clear()
    End Sub

    Private Shared Sub SetValue(elItem As XElement, strName As String, objValue As Object)
        elItem.<Field>.Where(Function(e) e.@Name = strName).Remove()
        If StoredValue(objValue) IsNot Nothing Then elItem.Add(<Field Name=<%= strName %>><%= StoredValue(objValue) %></Field>)
    End Sub

    Friend Overrides Sub Refresh()
        Dim elItem As XElement = ReadXml(ItemFile())
        dicValues.Clear()
        For Each elField As XElement In objList.Schema().<Fields>.<Field>
            Dim strName As String = elField.@Name
            dicValues(strName) = TypedValue(TypeKind(elField.@Type), elItem.<Field>.FirstOrDefault(Function(e) e.@Name = strName)?.Value)
        Next
        dicValues("ID") = intId
        dicValues("Attachments") = Directory.Exists(AttachmentFolder()) AndAlso Directory.GetFiles(AttachmentFolder()).Length > 0
        blnLoaded = True
    End Sub
End Class

Public Class CamlQuery
    Public Property ViewXml As String
End Class

Public Class ListItemCollection
    Inherits ClientObjectCollection(Of ListItem)
    Friend objList As List
    Friend objQuery As CamlQuery

    Friend Overrides Sub Refresh()
        ' Only the Where element of ViewXml is read here. RowLimit, OrderBy and ViewFields have no
        ' effect, and items come back in the order of their files. The real server honours all of
        ' these.
        Dim elWhere As XElement = XElement.Parse(objQuery.ViewXml).Descendants("Where").FirstOrDefault()
        colItems = objList.ReadItems().Where(Function(objItem) elWhere Is Nothing OrElse Admits(elWhere.Elements().First(), objItem)).ToList()
    End Sub

    ''' <summary>
    ''' The comparisons the helper's queries make: Eq and IsNotNull on one field.
    ''' </summary>
    Private Shared Function Admits(elTest As XElement, objItem As ListItem) As Boolean
        Dim strValue As String = StoredValue(objItem(elTest.<FieldRef>.@Name))
        Select Case elTest.Name.LocalName
            Case "Eq"
                Return String.Equals(strValue, elTest.<Value>.Value, StringComparison.OrdinalIgnoreCase)
            Case "IsNotNull"
                Return strValue <> ""
            Case Else
                Throw Fault("Cannot complete this action." & vbCrLf & vbCrLf & "Please try again.", "Microsoft.SharePoint.SPException", -2147467259)
        End Select
    End Function
End Class

Public Class AttachmentCreationInformation
    Public Property FileName As String
    Public Property ContentStream As Stream
End Class

Public Class AttachmentCollection
    Inherits ClientObjectCollection(Of Attachment)
    Friend objItem As ListItem

    Public Function Add(attachmentCreationInfo As AttachmentCreationInformation) As Attachment
        Dim objAttachment As Attachment = GetByFileName(attachmentCreationInfo.FileName)
        Queue(Sub()
                  objItem.ItemFile()
                  If IO.File.Exists(objAttachment.Location()) Then Throw Fault("The specified name is already in use.", "Microsoft.SharePoint.SPException", -2130575257)
                  Directory.CreateDirectory(objItem.AttachmentFolder())
                  Using objFile As FileStream = IO.File.Create(objAttachment.Location())
                      attachmentCreationInfo.ContentStream.CopyTo(objFile)
                  End Using
              End Sub)
        Return objAttachment
    End Function

    Public Function GetByFileName(fileName As String) As Attachment
        Return New Attachment With {.Ctx = Ctx, .objItem = objItem, .FileName = fileName}
    End Function

    Friend Overrides Sub Refresh()
        objItem.ItemFile()
        Dim strFolder As String = objItem.AttachmentFolder()
        colItems = If(Directory.Exists(strFolder), Directory.GetFiles(strFolder), {}).Select(Function(f) GetByFileName(Path.GetFileName(f))).ToList()
        colItems.ForEach(Sub(objAttachment) objAttachment.Refresh())
    End Sub
End Class

Public Class Attachment
    Inherits ClientObject
    Friend objItem As ListItem

    Public Property FileName As String
    Public Property ServerRelativeUrl As String

    Friend Function Location() As String
        Return Path.Combine(objItem.AttachmentFolder(), FileName)
    End Function

    Public Sub DeleteObject()
        Queue(Sub()
                  If Not IO.File.Exists(Location()) Then Throw Fault("File Not Found.", "System.IO.FileNotFoundException", -2147024894)
                  IO.File.Delete(Location())
              End Sub)
    End Sub

    Friend Overrides Sub Refresh()
        ServerRelativeUrl = objItem.objList.ServerRelativeFolder() & "/Attachments/" & objItem.intId & "/" & FileName
    End Sub
End Class

Public Class File
    Inherits ClientObject
    Friend strUrl As String

    Public Property Length As Long

    Private Function Location() As String
        Dim strFile As String = ServerFolder(strUrl)
        If Not IO.File.Exists(strFile) Then Throw Fault("File Not Found.", "System.IO.FileNotFoundException", -2147024894)
        Return strFile
    End Function

    Friend Overrides Sub Refresh()
        Length = New FileInfo(Location()).Length
    End Sub

    Public Function OpenBinaryStream() As ClientResult(Of Stream)
        Dim objResult As New ClientResult(Of Stream)
        Queue(Sub() objResult.Value = New MemoryStream(IO.File.ReadAllBytes(Location())))
        Return objResult
    End Function
End Class

Namespace Utilities
    Public Class PrincipalInfo
        Public Property PrincipalId As Integer
    End Class

    Public Class Utility
        ''' <summary>
        ''' Looks the input up in the site's user list by e-mail address (and by account unless
        ''' inputIsEmailOnly); Value stays Nothing when no one matches.
        ''' </summary>
        Public Shared Function ResolvePrincipal(context As ClientRuntimeContext, web As Web, input As String, scopes As PrincipalType, sources As PrincipalSource, usersContainer As Object, inputIsEmailOnly As Boolean) As ClientResult(Of PrincipalInfo)
            Dim objResult As New ClientResult(Of PrincipalInfo)
            ' The scopes, sources and usersContainer arguments are ignored in this stub, which
            ' only searches the site's user list. The real ResolvePrincipal limits the search by
            ' scopes and sources and can look beyond that list.
            context.colQueue.Add(Sub()
                                     Dim objUser As ListItem = web.SiteUserInfoList.ReadItems().FirstOrDefault(Function(i) String.Equals(CStr(i("EMail")), input, StringComparison.OrdinalIgnoreCase) OrElse (Not inputIsEmailOnly AndAlso String.Equals(CStr(i("Name")), input, StringComparison.OrdinalIgnoreCase)))
                                     If objUser IsNot Nothing Then objResult.Value = New PrincipalInfo With {.PrincipalId = objUser.Id}
                                 End Sub)
            Return objResult
        End Function
    End Class

    Public Enum PrincipalType
        User = 1
    End Enum

    Public Enum PrincipalSource
        All = 15
    End Enum
End Namespace

Public Enum FieldType
    Invalid = 0
    Text = 2
    Note = 3
    DateTime = 4
    Counter = 5
    Choice = 6
    Lookup = 7
    [Boolean] = 8
    Number = 9
    Currency = 10
    URL = 11
    Computed = 12
    MultiChoice = 15
    Calculated = 17
    Attachments = 19
    User = 20
    AllDayEvent = 29
End Enum

Public Enum ListTemplateType
    GenericList = 100
    Announcements = 104
    Contacts = 105
    Events = 106
    Tasks = 107
    IssueTracking = 1100
End Enum

Public Enum BaseType
    GenericList = 0
    DocumentLibrary = 1
    Issue = 5
End Enum

Public Enum ChoiceFormatType
    Dropdown = 0
    RadioButtons = 1
End Enum

<Flags>
Public Enum AddFieldOptions
    DefaultValue = 0
    AddFieldInternalNameHint = 8
End Enum

Public Enum PermissionKind
    ManageLists = 12
    ManageSubwebs = 24
End Enum

Public Enum ClientAuthenticationMode
    [Default] = 0
    FormsAuthentication = 1
End Enum
