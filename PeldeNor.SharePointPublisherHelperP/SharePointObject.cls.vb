' Wraps a cCSOM helper behind a connection object that remembers a site address and a target list,
' and maps SharePoint field definitions into a lighter field record. Each constructor normalises
' the address through GetValidServerURL, authenticates once and stores the outcome in
' blnAuthenticated. Most list, item, attachment, user and site members check that flag before
' delegating to cCSOM, and return their type's default when it is False. List-scoped members send
' ListGUID when it is non-empty and otherwise ListName. Every method routes errors to
' subGlobalErrorHandler and then returns its default, so False, Nothing, 0 or an empty string can
' mean either "not authenticated" or "failed".
Imports Microsoft.SharePoint.Client
Imports Microsoft.SharePoint.Client.Utilities

''' <summary>
''' Holds one cCSOM session and the target list. The list identifier is chosen again on each call,
''' so assigning the public ListGUID or ListName after construction redirects later list-scoped
''' calls.
''' </summary>
Public Class cSharePointConnection
    Public ServerPath As String
    Public ListName As String
    ''' <summary>
    ''' When non-empty, this takes precedence over ListName in every member that reads the stored
    ''' list.
    ''' </summary>
    Public ListGUID As String
    Private objCSOM As cCSOM
    ''' <summary>
    ''' Assigned only by the constructors, from the result of Authenticate. It is never re-evaluated
    ''' afterwards.
    ''' </summary>
    Public blnAuthenticated As Boolean = False

    ''' <summary>
    ''' Leaves ListName and ListGUID unset, which suits site, user and creation calls. List-scoped
    ''' members then send whatever the caller later assigns to those public fields.
    ''' </summary>
    Public Sub New(pServerPath As String)
10:     On Error GoTo L0
20:     objCSOM = New cCSOM()
30:     ServerPath = GetValidServerURL(pServerPath)
40:     blnAuthenticated = objCSOM.Authenticate(ServerPath)
50:     Exit Sub
' On any error, blnAuthenticated keeps False unless Authenticate had already returned, so a failed
' construction yields an object whose guarded members skip the server.
L0:
60:     subGlobalErrorHandler(Err, Erl, "SharePointObject.New1", "")
    End Sub

    ''' <summary>
    ''' The empty default for pListGUID makes list-scoped calls fall back to pListName. Example:
    ''' passing a site URL and "Tasks" targets the list named Tasks, while adding a GUID as the
    ''' third argument targets the list with that id instead.
    ''' </summary>
    Public Sub New(pServerPath As String, pListName As String, Optional pListGUID As String = "")
10:     On Error GoTo L0
20:     ServerPath = GetValidServerURL(pServerPath)
30:     ListName = pListName
40:     ListGUID = pListGUID
50:     objCSOM = New cCSOM()
60:     blnAuthenticated = objCSOM.Authenticate(ServerPath)
120:    Exit Sub
L0:
130:    subGlobalErrorHandler(Err, Erl, "SharePointObject.New2", "")
    End Sub

    ''' <summary>
    ''' When not authenticated, this returns False without calling cCSOM, so the ByRef dictionaries
    ''' and webGUID keep what the caller passed. Otherwise cCSOM fills them, and blnAddParentSite
    ''' and intListType are forwarded unchanged.
    ''' </summary>
    Public Function GetWebSite(Optional ByRef dicSubSites As Dictionary(Of String, cField) = Nothing, Optional ByRef dicLists As Dictionary(Of String, cField) = Nothing, Optional ByVal blnAddParentSite As Boolean = True, Optional ByRef webGUID As String = "", Optional ByVal intListType As Integer = 0) As Boolean
10:     On Error GoTo L0

30:     If blnAuthenticated Then
40:         Return objCSOM.GetWebSite(dicSubSites, dicLists, blnAddParentSite, webGUID, intListType)
        End If

70:     Exit Function
L0:
80:     subGlobalErrorHandler(Err, Erl, "SharePointObject.GetWebSite", "")
    End Function

    ''' <summary>
    ''' Builds a map keyed by InternalName that keeps only fields a user could fill in. Hidden,
    ''' read-only, untitled, computed and calculated fields are dropped, as are the ContentType
    ''' field and any field titled Version. When two fields share an InternalName, the first one
    ''' wins. blnProceed goes to cCSOM by reference, so its outcome reaches the caller. The result
    ''' is an empty collection when not authenticated or no fields came back, and Nothing after an
    ''' error.
    ''' </summary>
    Public Function GetListFields(ByRef blnProceed As Boolean) As cSharePointFields
10:     On Error GoTo L0
20:     Dim sharepointFields As cSharePointFields = New cSharePointFields()
30:     Dim fields As FieldCollection = Nothing
40:     Dim field As Field
50:     Dim SPFieldObject As cSharePointField

        ' GetListFields 
60:     If blnAuthenticated Then
70:         Dim strListID As String = ""
80:         If ListGUID <> "" Then
90:             strListID = ListGUID
100:        Else
110:            strListID = ListName
120:        End If
130:        fields = objCSOM.GetListFields(strListID, blnProceed)
            ' DO not add hidden and readonly fields
140:        If fields IsNot Nothing Then
150:            If fields.Count > 0 Then
160:                For Each field In fields
170:                    SPFieldObject = New cSharePointField()
180:                    SPFieldObject.FromSPField(field)
190:                    If Not field.Hidden And Not field.ReadOnlyField Then
200:                        If field.Title <> "" Then
210:                            If field.InternalName <> "ContentType" And field.Title <> "Version" And field.FieldTypeKind <> FieldType.Computed And field.FieldTypeKind <> FieldType.Calculated Then
220:                                If Not sharepointFields.dicList.ContainsKey(field.InternalName) Then
230:                                    sharepointFields.dicList.Add(field.InternalName, SPFieldObject)
240:                                End If
250:                            End If
260:                        End If
270:                    End If
280:                Next
290:            End If
300:        End If
320:    End If

        ' Disposing "heavy" objects
330:    fields = Nothing
340:    field = Nothing
350:    SPFieldObject = Nothing

310:    Return sharepointFields
L0:
370:    subGlobalErrorHandler(Err, Erl, "SharePointObject.GrabListFields", "")
    End Function

    ''' <summary>
    ''' The ListGUID and ListName parameters shadow the fields of the same names, so this looks up
    ''' the list given by the arguments, not the stored one; the GUID wins when non-empty. The
    ''' blnProceed set by cCSOM is local and discarded, so only the returned value shows the
    ''' outcome.
    ''' </summary>
    Public Function GetListInfo(ListGUID As String, Optional ListName As String = "") As List
10:     On Error GoTo L0

30:     Dim blnProceed As Boolean = False
40:     Dim strListID As String
50:     If ListGUID <> "" Then
60:         strListID = ListGUID
70:     Else
80:         strListID = ListName
90:     End If

100:    If blnAuthenticated Then
110:        Return objCSOM.GetList(strListID, blnProceed)
        End If

130:    Exit Function
L0:
140:    subGlobalErrorHandler(Err, Erl, "SharePointObject.GrabListInfo", "")
    End Function

    ''' <summary>
    ''' Forwards the caller's field definitions to cCSOM.UpdateList for the stored list. Returns
    ''' False when not authenticated.
    ''' </summary>
    Public Function AddNewFields(objFieldsCollection As Microsoft.VisualBasic.Collection) As Boolean
10:     On Error GoTo L0

20:     Dim strListID As String
30:     If ListGUID <> "" Then
40:         strListID = ListGUID
50:     Else
60:         strListID = ListName
70:     End If

80:     If blnAuthenticated Then
90:         Return objCSOM.UpdateList(strListID, objFieldsCollection)
        End If

110:    Exit Function
L0:
120:    subGlobalErrorHandler(Err, Erl, "SharePointObject.AddNewFields", "")
    End Function

    ''' <summary>
    ''' Passes the whole dictionary of field changes for the stored list to cCSOM in a single call.
    ''' Returns False when not authenticated.
    ''' </summary>
    Public Function UpdateFieldSchemaOfListBatch(dicFieldsToUpdate As Dictionary(Of String, SPFieldUpdate)) As Boolean
10:     On Error GoTo L0
20:     If blnAuthenticated Then
30:         Dim strListID As String
40:         If ListGUID <> "" Then
50:             strListID = ListGUID
60:         Else
70:             strListID = ListName
80:         End If

90:         Return objCSOM.UpdateFieldSchemaOfListBatch(strListID, dicFieldsToUpdate)
        End If

110:    Exit Function
L0:
120:    subGlobalErrorHandler(Err, Erl, "SharePointObject.UpdateFieldSchemaOfListBatch(dicFieldsToUpdate)", "")
    End Function

    ' Add a list
    Public Function AddList(strListDescription As String) As Boolean
10:     On Error GoTo L0

30:     If blnAuthenticated Then
40:         Return objCSOM.AddList(ListName, strListDescription, ListTemplateType.GenericList)
        End If
60:     Exit Function
L0:
70:     subGlobalErrorHandler(Err, Erl, "SharePointObject.AddList", "")
    End Function

    ''' <summary>
    ''' ItemID selects the item in the stored list. blnHasAttachments, ItemNewID and
    ''' ListRelativeServerPath are passed by reference to cCSOM, and when not authenticated they
    ''' keep the caller's values and the result is Nothing.
    ''' </summary>
    Public Function UpdateListItems(ItemID As Integer, dicItems As Dictionary(Of String, cNameValuePair), ByRef blnHasAttachments As Boolean, ByRef ItemNewID As Integer, Optional ByRef ListRelativeServerPath As String = "") As ListItem
10:     On Error GoTo L0

20:     If blnAuthenticated Then
30:         Dim strListID As String
40:         If ListGUID <> "" Then
50:             strListID = ListGUID
60:         Else
70:             strListID = ListName
80:         End If

90:         Return objCSOM.UpdateListItems(strListID, ItemID, dicItems, blnHasAttachments, ItemNewID, ListRelativeServerPath)
        End If
110:    Exit Function
L0:
120:    subGlobalErrorHandler(Err, Erl, "SharePointObject.UpdateListItems", "")
    End Function

    ''' <summary>
    ''' Passes one set of values in dicItems together with a collection of item ids for the stored
    ''' list. Returns False when not authenticated.
    ''' </summary>
    Public Function UpdateMultipleItemsInList(colItemsID As Microsoft.VisualBasic.Collection, dicItems As Dictionary(Of String, cNameValuePair)) As Boolean
10:     On Error GoTo L0

20:     If blnAuthenticated Then
30:         Dim strListID As String
40:         If ListGUID <> "" Then
50:             strListID = ListGUID
60:         Else
70:             strListID = ListName
80:         End If

90:         Return objCSOM.UpdateMultipleItemsInList(strListID, colItemsID, dicItems)
        End If
110:    Exit Function
L0:
120:    subGlobalErrorHandler(Err, Erl, "SharePointObject.UpdateMultipleItemsInList", "")
    End Function

    ''' <summary>
    ''' Creates an item in the stored list and returns it. The ByRef blnProceed and
    ''' ListRelativeServerPath are handed to cCSOM so their values reach the caller.
    ''' </summary>
    Public Function AddNewListItem(dicItems As Dictionary(Of String, cNameValuePair), ByRef blnProceed As Boolean, Optional ByRef ListRelativeServerPath As String = "") As ListItem
10:     On Error GoTo L0

20:     If blnAuthenticated Then
30:         Dim strListID As String
40:         If ListGUID <> "" Then
50:             strListID = ListGUID
60:         Else
70:             strListID = ListName
80:         End If

90:         Return objCSOM.AddNewListItem(strListID, dicItems, blnProceed, ListRelativeServerPath)
        End If
110:    Exit Function
L0:
120:    subGlobalErrorHandler(Err, Erl, "SharePointObject.AddNewListItem", "")
    End Function

    ''' <summary>
    ''' Returns False without contacting the server when not authenticated.
    ''' </summary>
    Public Function DeleteListItem(ItemID As Integer) As Boolean
10:     On Error GoTo L0

20:     If blnAuthenticated Then
30:         Dim strListID As String
40:         If ListGUID <> "" Then
50:             strListID = ListGUID
60:         Else
70:             strListID = ListName
80:         End If

90:         Return objCSOM.DeleteListItem(strListID, ItemID)
        End If
110:    Exit Function
L0:
120:    subGlobalErrorHandler(Err, Erl, "SharePointObject.DeleteListItem", "")
    End Function

    ''' <summary>
    ''' Unlike most members, this takes the list from the ListID argument and ignores the stored
    ''' ListGUID and ListName. This overload accepts attachments described as cNameValuePair
    ''' entries.
    ''' </summary>
    Public Sub DeleteAttachmentsFromListItem(itemID As Integer, dictAttachmentsToRemove As Dictionary(Of String, cNameValuePair), ListID As String)
10:     On Error GoTo L0

20:     If blnAuthenticated Then
90:         Call objCSOM.DeleteAttachmentsFromListItem(ListID, itemID, dictAttachmentsToRemove)
100:    End If
110:    Exit Sub
L0:
120:    subGlobalErrorHandler(Err, Erl, "SharePointObject.DeleteAttachmentsFromListItem", "")
    End Sub

    ''' <summary>
    ''' Same as the overload above, but for SharePointAttachment entries, the type that
    ''' GetAttachmentsFromListItem returns.
    ''' </summary>
    Public Sub DeleteAttachmentsFromListItem(itemID As Integer, dictAttachmentsToRemove As Dictionary(Of String, SharePointAttachment), ListID As String)
10:     On Error GoTo L0
20:     If blnAuthenticated Then
90:         Call objCSOM.DeleteAttachmentsFromListItem(ListID, itemID, dictAttachmentsToRemove)
100:    End If
110:    Exit Sub
L0:
120:    subGlobalErrorHandler(Err, Erl, "SharePointObject.DeleteAttachmentsFromListItem", "")
    End Sub

    ''' <summary>
    ''' Uses the stored list, GUID first. blnDownloadFiles and the ByRef folder argument go to cCSOM
    ''' unchanged, so any folder it reports reaches the caller.
    ''' </summary>
    Public Function GetAttachmentsFromListItem(itemID As Integer, Optional blnDownloadFiles As Boolean = False, Optional ByRef strDownloadedAttachmentFolder As String = "") As Dictionary(Of String, SharePointAttachment)
10:     On Error GoTo L0

20:     If blnAuthenticated Then
30:         Dim strListName As String
40:         If ListGUID <> "" Then
50:             strListName = ListGUID
60:         Else
70:             strListName = ListName
80:         End If
90:         Return objCSOM.GetAttachmentsFromListItem(strListName, itemID, blnDownloadFiles, strDownloadedAttachmentFolder)
        End If

110:    Exit Function
L0:
120:    subGlobalErrorHandler(Err, Erl, "SharePointObject.GetAttachmentsFromListItem", "")
    End Function

    ''' <summary>
    ''' The list named by its site and server-relative address, through a connection of its own.
    ''' </summary>
    Public Function GetAttachmentsFromListItem(ServerRelativeUrl As String, SiteUrl As String, itemID As Integer, Optional blnDownloadFiles As Boolean = False, Optional ByRef strDownloadedAttachmentFolder As String = "") As Dictionary(Of String, SharePointAttachment)
10:     On Error GoTo L0
90:     Return New cSharePointConnection(SiteUrl, ServerRelativeUrl).GetAttachmentsFromListItem(itemID, blnDownloadFiles, strDownloadedAttachmentFolder)
110:    Exit Function
L0:
120:    subGlobalErrorHandler(Err, Erl, "SharePointObject.GetAttachmentsFromListItem", "")
    End Function

    ''' <summary>
    ''' Passes the local body text and both ByRef dictionaries to cCSOM for the stored list and
    ''' returns its string. The result is Nothing when not authenticated. blnDownloadImages defaults
    ''' to False.
    ''' </summary>
    Public Function DownloadImagesFromListItem(itemID As Integer, strLocalBody As String, ByRef dicAttachments As Dictionary(Of String, cNameValuePair), ByRef dicImagesTempPaths As Dictionary(Of String, String), Optional blnDownloadImages As Boolean = False) As String
10:     On Error GoTo L0
20:     If blnAuthenticated Then
30:         Dim strListName As String
40:         If ListGUID <> "" Then
50:             strListName = ListGUID
60:         Else
70:             strListName = ListName
80:         End If
90:         Return objCSOM.DownloadImagesFromListItem(strListName, itemID, strLocalBody, dicAttachments, dicImagesTempPaths, blnDownloadImages)
        End If
110:    Exit Function
L0:
120:    subGlobalErrorHandler(Err, Erl, "SharePointObject.DownloadImagesFromListItem", "")
    End Function

    ''' <summary>
    ''' Does not check blnAuthenticated and does not use the stored list. The ListName parameter
    ''' shadows the field, so the target comes from newItem, ListName and ListRelativeServerPath as
    ''' given.
    ''' </summary>
    Public Function AddAttachmentThroughCSOM(newItem As ListItem, ListName As String, ListRelativeServerPath As String, itemID As Integer, FilesCollection As Dictionary(Of String, cNameValuePair)) As Boolean
10:     On Error GoTo L0
90:     Return objCSOM.AddAttachmentThroughCSOM(newItem, ListName, ListRelativeServerPath, itemID, FilesCollection)
        Exit Function
L0:
120:    subGlobalErrorHandler(Err, Erl, "SharePointObject.AddAttachmentThroughCSOM", "")
    End Function

    ''' <summary>
    ''' Returns Nothing when not authenticated; otherwise it returns the user items that cCSOM gives
    ''' back.
    ''' </summary>
    Public Function GetAllSharePointUsers() As IEnumerable(Of ListItem)
10:     On Error GoTo L0
        If blnAuthenticated Then
90:         Return objCSOM.GetAllSharePointUsers()
        End If
110:    Exit Function
L0:
120:    subGlobalErrorHandler(Err, Erl, "SharePointObject.GetAllSharePointUsers", "")
    End Function

    ''' <summary>
    ''' Assigns the result to the function name rather than using Return, so the value is still
    ''' returned at Exit Function. It is Nothing when not authenticated.
    ''' </summary>
    Public Function ImportUsersFromSharePoint() As IEnumerable(Of ListItem)
10:     On Error GoTo L0
20:     If blnAuthenticated Then
30:         ImportUsersFromSharePoint = objCSOM.ImportUsersFromSharePoint()
        End If
50:     Exit Function
L0:
60:     subGlobalErrorHandler(Err, Erl, "SharePointObject.ImportUsersFromSharePoint", "")
    End Function

    ''' <summary>
    ''' Yields 0 whenever no id is found: when not authenticated, when no principal matched the
    ''' email, or after an error. Example: an address unknown to the site gives a Nothing principal,
    ''' PrincipalId stays 0 and 0 is returned, so callers must treat 0 as "no user".
    ''' </summary>
    Public Function GetSharePointUserIDFromEmail(UserEmail As String) As Integer
10:     On Error GoTo L0

20:     Dim PrincipalId As Integer = 0

30:     If blnAuthenticated Then
40:         Dim SharePointUserPrincipal As Utilities.PrincipalInfo = Nothing
50:         SharePointUserPrincipal = objCSOM.GetSharePointUserFromEmail(UserEmail)
60:         If SharePointUserPrincipal IsNot Nothing Then
70:             PrincipalId = SharePointUserPrincipal.PrincipalId
80:         End If
90:         SharePointUserPrincipal = Nothing
100:    End If

110:    Return PrincipalId
L0:
130:    subGlobalErrorHandler(Err, Erl, "SharePointObject.GetSharePointUserIDFromEmail", "")
    End Function

    ''' <summary>
    ''' SiteType, blnSamePermission and the ByRef newUrl and ErrorMessasge are forwarded to cCSOM
    ''' unchanged. The result is False when not authenticated.
    ''' </summary>
    Public Function CreateNewSite(Title As String, Description As String, SiteName As String, Optional SiteType As SharePointSiteType = SharePointSiteType.BlankSite, Optional blnSamePermission As Boolean = True, Optional ByRef newUrl As String = "", Optional ByRef ErrorMessasge As String = "") As Boolean
10:     On Error GoTo L0

30:     If blnAuthenticated Then
            Return objCSOM.CreateNewSite(Title, Description, SiteName, SiteType, blnSamePermission, newUrl, ErrorMessasge)
        End If
120:    Exit Function
L0:
130:    subGlobalErrorHandler(Err, Erl, "SharePointObject.CreateNewSite", "")
    End Function

    ''' <summary>
    ''' The ListName and ListGUID parameters shadow the fields, so creating a list neither reads nor
    ''' updates the connection's stored list. The new id comes back only through the ByRef ListGUID
    ''' argument.
    ''' </summary>
    Public Function CreateNewList(ListName As String, Description As String, template As ListTemplateType, Optional ByRef ListGUID As String = "", Optional ByRef DefaultViewUrl As String = "", Optional ByRef ErrorMessasge As String = "") As Boolean
10:     On Error GoTo L0
30:     If blnAuthenticated Then
            Return objCSOM.CreateNewList(ListName, Description, template, ListGUID, DefaultViewUrl, ErrorMessasge)
        End If
120:    Exit Function
L0:
130:    subGlobalErrorHandler(Err, Erl, "SharePointObject.CreateNewList", "")
    End Function

    ''' <summary>
    ''' Fetches the user's profile item by id and returns the single column chosen by dataType,
    ''' which is not limited to the display name. userEmail is set from EMail whenever the item is
    ''' found, whatever dataType is. The result is an empty string when not authenticated, when the
    ''' item is missing or when dataType matches no case, and Nothing after an error.
    ''' </summary>
    Public Function GetDisplayNameFromSharePointUserId(Id As Integer, dataType As SharePointUserProfileData, Optional ByRef userEmail As String = "") As String
10:     On Error GoTo L0

20:     Dim UserName As String = ""

30:     If blnAuthenticated Then
40:         Dim UserListItem As ListItem = Nothing
50:         UserListItem = objCSOM.GetSharePointUserProfileFromSharePointUserId(Id)
60:         If UserListItem IsNot Nothing Then
70:             Select Case dataType
                    ' DisplayName reads the Title column and LoginName reads Name. Every case
                    ' converts with CStr except GUID, which calls ToString on the value.
                    Case SharePointUserProfileData.DisplayName
80:                     UserName = CStr(UserListItem("Title"))
90:                 Case SharePointUserProfileData.Email
100:                    UserName = CStr(UserListItem("EMail"))
110:                Case SharePointUserProfileData.LoginName
120:                    UserName = CStr(UserListItem("Name"))
130:                Case SharePointUserProfileData.JobTitle
140:                    UserName = CStr(UserListItem("JobTitle"))
150:                Case SharePointUserProfileData.Department
160:                    UserName = CStr(UserListItem("Department"))
170:                Case SharePointUserProfileData.IsSiteAdmin
180:                    UserName = CStr(UserListItem("IsSiteAdmin"))
190:                Case SharePointUserProfileData.IsActive
200:                    UserName = CStr(UserListItem("IsActive"))
210:                Case SharePointUserProfileData.MobilePhone
220:                    UserName = CStr(UserListItem("MobilePhone"))
230:                Case SharePointUserProfileData.GUID
240:                    UserName = UserListItem("GUID").ToString()
250:                Case SharePointUserProfileData.TimeZone
260:                    UserName = CStr(UserListItem("TimeZone"))
270:                Case SharePointUserProfileData.Time24
280:                    UserName = CStr(UserListItem("Time24"))
290:            End Select
300:            userEmail = CStr(UserListItem("EMail"))
310:        End If
320:        UserListItem = Nothing
330:    End If
340:    Return UserName
L0:
360:    subGlobalErrorHandler(Err, Erl, "SharePointObject.GetDisplayNameFromSharePointUserId", "")
    End Function

End Class

''' <summary>
''' A copy of a SharePoint Field's main properties, filled by FromSPField and stored by
''' GetListFields in cSharePointFields.dicList under the field's InternalName.
''' </summary>
Public Class cSharePointField
    Public Name As String
    Public Caption As String
    Public bReadOnly As Boolean
    Public FieldType As FieldType
    ''' <summary>
    ''' Holds the field Id formatted with "B": 32 hex digits in hyphenated groups enclosed in
    ''' braces.
    ''' </summary>
    Public ColName As String
    Public Merge As Boolean
    ''' <summary>
    ''' FromSPField sets neither Merge nor Alternatives, so they stay False and Nothing unless a
    ''' caller assigns them.
    ''' </summary>
    Public Alternatives As Object
    Public Hidden As Boolean
    Public [Sealed] As Boolean

    ''' <summary>
    ''' Copies the properties one by one in this order. An error on any property jumps to the
    ''' handler, so the properties after it keep their defaults.
    ''' </summary>
    Public Sub FromSPField(objField As Field)
10:     On Error GoTo L0
20:     Me.bReadOnly = objField.ReadOnlyField
30:     Me.Caption = objField.Title
40:     Me.FieldType = objField.FieldTypeKind
50:     Me.ColName = objField.Id.ToString("B")
60:     Me.Name = objField.InternalName
70:     Me.Hidden = objField.Hidden
80:     Me.Sealed = objField.Sealed
90:     Exit Sub
L0:
100:    subGlobalErrorHandler(Err, Erl, "SPField.FromSPField", "")
    End Sub

End Class
