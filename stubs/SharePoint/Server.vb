' Stands in for the SharePoint server that the client object model (Microsoft.SharePoint.Client)
' talks to. Its data lives in files below the folder that SHAREPOINT_STANDIN_ROOT names (read at each
' use; by default ".sharepoint-server" in the user's home), so every process sees the same server:
'   <host>\<path of the site>\           a site; it exists when its folder does (web.xml: its title)
'   <site>\Lists\<list>\list.xml         a list: title, id, template, the next item id and its fields
'   <site>\Lists\<list>\Items\<id>.xml   an item's field values
'   <site>\Lists\<list>\Attachments\<id>\<file name>   an item's attachments
Friend Module Server

    Friend Const SERVER_VERSION As Integer = 16

    ''' <summary>
    ''' The fields a new list gets: those of template 0 on every list, then those of its own template.
    ''' </summary>
    Private ReadOnly elTemplates As XElement =
        <Templates>
            <Template Id="0">
                <Field Name="ID" Type="Counter" DisplayName="ID" ReadOnly="TRUE"/>
                <Field Name="Title" Type="Text" DisplayName="Title"/>
                <Field Name="Modified" Type="DateTime" DisplayName="Modified" ReadOnly="TRUE"/>
                <Field Name="Created" Type="DateTime" DisplayName="Created" ReadOnly="TRUE"/>
                <Field Name="Author" Type="User" DisplayName="Created By" ReadOnly="TRUE"/>
                <Field Name="Editor" Type="User" DisplayName="Modified By" ReadOnly="TRUE"/>
                <Field Name="Attachments" Type="Attachments" DisplayName="Attachments"/>
                <Field Name="ContentType" Type="Computed" DisplayName="Content Type"/>
                <Field Name="_UIVersionString" Type="Text" DisplayName="Version" ReadOnly="TRUE"/>
            </Template>
            <Template Id="104">
                <Field Name="Body" Type="Note" DisplayName="Body"/>
                <Field Name="Expires" Type="DateTime" DisplayName="Expires"/>
            </Template>
            <Template Id="105">
                <Field Name="FirstName" Type="Text" DisplayName="First Name"/>
                <Field Name="FullName" Type="Text" DisplayName="Full Name"/>
                <Field Name="Email" Type="Text" DisplayName="E-mail Address"/>
                <Field Name="Company" Type="Text" DisplayName="Company"/>
                <Field Name="JobTitle" Type="Text" DisplayName="Job Title"/>
                <Field Name="WorkPhone" Type="Text" DisplayName="Business Phone"/>
                <Field Name="HomePhone" Type="Text" DisplayName="Home Phone"/>
                <Field Name="CellPhone" Type="Text" DisplayName="Mobile Number"/>
                <Field Name="WorkFax" Type="Text" DisplayName="Fax Number"/>
                <Field Name="WorkAddress" Type="Note" DisplayName="Address"/>
                <Field Name="WorkCity" Type="Text" DisplayName="City"/>
                <Field Name="WorkState" Type="Text" DisplayName="State/Province"/>
                <Field Name="WorkZip" Type="Text" DisplayName="ZIP/Postal Code"/>
                <Field Name="WorkCountry" Type="Text" DisplayName="Country/Region"/>
                <Field Name="WebPage" Type="URL" DisplayName="Web Page"/>
                <Field Name="Comments" Type="Note" DisplayName="Notes"/>
            </Template>
            <Template Id="106">
                <Field Name="Location" Type="Text" DisplayName="Location"/>
                <Field Name="EventDate" Type="DateTime" DisplayName="Start Time"/>
                <Field Name="EndDate" Type="DateTime" DisplayName="End Time"/>
                <Field Name="Description" Type="Note" DisplayName="Description"/>
                <Field Name="fAllDayEvent" Type="AllDayEvent" DisplayName="All Day Event"/>
                <Field Name="Category" Type="Choice" DisplayName="Category"/>
            </Template>
            <Template Id="107">
                <Field Name="Priority" Type="Choice" DisplayName="Priority"/>
                <Field Name="Status" Type="Choice" DisplayName="Task Status"/>
                <Field Name="PercentComplete" Type="Number" DisplayName="% Complete"/>
                <Field Name="AssignedTo" Type="User" DisplayName="Assigned To"/>
                <Field Name="Body" Type="Note" DisplayName="Description"/>
                <Field Name="StartDate" Type="DateTime" DisplayName="Start Date"/>
                <Field Name="DueDate" Type="DateTime" DisplayName="Due Date"/>
            </Template>
            <Template Id="112">
                <Field Name="Name" Type="Text" DisplayName="Account"/>
                <Field Name="EMail" Type="Text" DisplayName="Work e-mail"/>
                <Field Name="JobTitle" Type="Text" DisplayName="Job Title"/>
                <Field Name="Department" Type="Text" DisplayName="Department"/>
                <Field Name="MobilePhone" Type="Text" DisplayName="Mobile phone"/>
                <Field Name="IsSiteAdmin" Type="Boolean" DisplayName="Is Site Admin"/>
                <Field Name="IsActive" Type="Boolean" DisplayName="Is Active"/>
            </Template>
            <Template Id="1100">
                <Field Name="AssignedTo" Type="User" DisplayName="Assigned To"/>
                <Field Name="Status" Type="Choice" DisplayName="Issue Status"/>
                <Field Name="Priority" Type="Choice" DisplayName="Priority"/>
                <Field Name="Comment" Type="Note" DisplayName="Description"/>
                <Field Name="Category" Type="Choice" DisplayName="Category"/>
                <Field Name="V3Comments" Type="Note" DisplayName="Comments"/>
                <Field Name="DueDate" Type="DateTime" DisplayName="Due Date"/>
            </Template>
        </Templates>

    Friend Function RootFolder() As String
        Dim strRoot As String = Environment.GetEnvironmentVariable("SHAREPOINT_STANDIN_ROOT")
        If String.IsNullOrEmpty(strRoot) Then strRoot = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".sharepoint-server")
        Return strRoot
    End Function

    ''' <summary>
    ''' The folder of an address on the server: the host, then each part of the path, each matched to
    ''' an existing folder without regard to case (addresses reach here lower-cased).
    ''' </summary>
    Friend Function ServerFolder(strUrl As String) As String
        Dim objUri As New Uri(strUrl)
        Dim strFolder As String = RootFolder()
        For Each strPart As String In (objUri.Host & objUri.AbsolutePath).Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
            strPart = Uri.UnescapeDataString(strPart)
            Dim strName As String = strPart
            Dim strFound As String = If(Directory.Exists(strFolder), Directory.GetDirectories(strFolder).FirstOrDefault(Function(d) String.Equals(Path.GetFileName(d), strName, StringComparison.OrdinalIgnoreCase)), Nothing)
            strFolder = If(strFound, Path.Combine(strFolder, strPart))
        Next
        Return strFolder
    End Function

    ''' <summary>
    ''' An error as the server reports it; the client runtime raises it from ExecuteQuery.
    ''' </summary>
    Friend Function Fault(strMessage As String, Optional strType As String = "System.ArgumentException", Optional intCode As Integer = -2147024809) As ServerException
        Return New ServerException(strMessage, strType, intCode)
    End Function

    Friend Function ReadXml(strFile As String) As XElement
        Using objReader As XmlReader = XmlReader.Create(strFile, New XmlReaderSettings With {.CheckCharacters = False})
            Return XElement.Load(objReader)
        End Using
    End Function

    ''' <summary>
    ''' Writes through a temporary file, so a reader in another process never sees half a file.
    ''' Values may hold characters XML forbids (mail bodies do); they are kept as character references.
    ''' </summary>
    Friend Sub WriteXml(elData As XElement, strFile As String)
        Directory.CreateDirectory(Path.GetDirectoryName(strFile))
        Using objWriter As XmlWriter = XmlWriter.Create(strFile & ".new", New XmlWriterSettings With {.CheckCharacters = False, .Indent = True})
            elData.Save(objWriter)
        End Using
        If IO.File.Exists(strFile) Then IO.File.Delete(strFile)
        IO.File.Move(strFile & ".new", strFile)
    End Sub

    ''' <summary>
    ''' A new list's schema with the fields of its template, each with an id of its own.
    ''' </summary>
    Friend Function NewListSchema(strTitle As String, intTemplate As Integer) As XElement
        Dim elList As XElement = <List Title=<%= strTitle %> Id=<%= Guid.NewGuid().ToString("B") %> BaseTemplate=<%= intTemplate %> Description="" NextId="1"><Fields/></List>
        For Each elField As XElement In elTemplates.<Template>.Where(Function(t) t.@Id = "0" OrElse t.@Id = CStr(intTemplate)).Elements()
            elList.<Fields>(0).Add(New XElement(elField.Name, elField.Attributes(), New XAttribute("ID", Guid.NewGuid().ToString("B")), New XAttribute("StaticName", elField.@Name)))
        Next
        Return elList
    End Function

    ''' <summary>
    ''' The kind of a field from its Type attribute; Invalid for a type the server does not know.
    ''' </summary>
    Friend Function TypeKind(strType As String) As FieldType
        Dim intKind As FieldType = FieldType.Invalid
        If strType = "LookupMulti" OrElse strType = "UserMulti" Then strType = Left(strType, Len(strType) - 5)
        [Enum].TryParse(strType, intKind)
        Return intKind
    End Function

    ''' <summary>
    ''' A stored value as the client runtime hands it out: numbers, dates (UTC) and yes/no as such.
    ''' </summary>
    Friend Function TypedValue(intKind As FieldType, strValue As String) As Object
        If strValue Is Nothing Then Return Nothing
        Select Case intKind
            Case FieldType.Counter
                Return CInt(strValue)
            Case FieldType.Number, FieldType.Currency
                Return Double.Parse(strValue, Globalization.CultureInfo.InvariantCulture)
            Case FieldType.DateTime
                Return Date.Parse(strValue, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal Or Globalization.DateTimeStyles.AssumeUniversal)
            Case FieldType.Boolean, FieldType.AllDayEvent
                Return strValue = "1" OrElse String.Equals(strValue, "True", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(strValue, "Yes", StringComparison.OrdinalIgnoreCase)
            Case Else
                Return strValue
        End Select
    End Function

    Friend Function StoredValue(objValue As Object) As String
        If objValue Is Nothing OrElse IsDBNull(objValue) Then Return Nothing
        If TypeOf objValue Is Date Then Return CDate(objValue).ToString("o", Globalization.CultureInfo.InvariantCulture)
        Return Convert.ToString(objValue, Globalization.CultureInfo.InvariantCulture)
    End Function

End Module
