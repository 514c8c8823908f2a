' Gathers helpers shared by the rest of the program for Outlook items and folders, list site URLs
' and per-user registry settings. Credentials are stored per host: ReadCredential and
' SaveCredential reduce a site URL to one subkey name through AddHTTPToSite, GetRootSiteURL and
' EncodeFolderPath, and pass the values through the reversible fncEncrypt and fncDecrypt pair.
' Several routines read or set module globals held elsewhere, such as objTeamSettings,
' objSelectedConfigureList, UserName, Password and fProgressDialog, and these must be set before
' those routines are called. Most routines report errors through subGlobalErrorHandler and then
' return their type's default rather than raising. subEnd is the shutdown path that releases the
' shared COM state.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Collections.Generic
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Outlook

Public Module mCommonCodes
    Public blnEnterpriseVersion As Boolean = False
    ''' <summary>
    ''' Name of the subfolder that copy and move modes 1 and 2 look for or create under an item's
    ''' own folder. Every comparison with it upper-cases both sides, so the match ignores case.
    ''' </summary>
    Public Const PUBLISHED_SUB_FOLDER = "Published Items"
    ''' <summary>
    ''' Releases shared state in a fixed order: team settings, then subShutdownRdoSession, the
    ''' namespace and oua references, and lastly subShutdownRedemption. Resume Next lets each later
    ''' step run even if an earlier one throws, and the final Err.Clear leaves no error behind for
    ''' the caller.
    ''' </summary>
    Public Sub subEnd()
        On Error Resume Next

        objTeamSettings = Nothing

        Call subShutdownRdoSession()

        ReleaseCOM(ounCurrNameSpace)
        ounCurrNameSpace = Nothing

        ReleaseCOM(oua)
        oua = Nothing

        Call subShutdownRedemption()
        RedemptionLoaded = Nothing
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Removes every "{...}" group from the item's subject and writes the result back. Splitting on
    ''' "{" shows whether any brace exists. Each part containing "}" gives the text up to and
    ''' including that brace, and "{" plus that text is removed. Example: "Re: {123} Help" splits
    ''' into "Re: " and "123} Help"; the second part gives "123}", so "{123}" is removed and "Re:
    ''' Help" remains, keeping the double space.
    ''' </summary>
    Public Sub EmptyTicketIDEntryInSubject(ByRef objOutlookItem As Object)
        On Error GoTo L0
        '10
        Dim objSubject

        ' From here Resume Next replaces the L0 handler. A failing read of Subject leaves
        ' strSubject empty and the item untouched, and an empty subject is never written back.
        On Error Resume Next
        '20
        Dim strSubject As String = objOutlookItem.Subject
        Err.Clear()

        If strSubject <> "" Then
            '30
            Dim arrSubjectParts As Object = Split(strSubject, "{")
            '40
            If UBound(arrSubjectParts) > 0 Then
                ' Parts without "}" are skipped, so an unclosed "{" stays in the subject. An empty
                ' pair "{}" gives "}" and is removed.
                Dim strTickID As String
                '50
                Dim intPosEndBracket As Integer
                '60
                For Each objSubject In arrSubjectParts
                    '70
                    intPosEndBracket = InStr(objSubject, "}")
                    '80
                    If intPosEndBracket > 0 Then
                        '90
                        strTickID = Left(objSubject, intPosEndBracket)
                        '100
                        strSubject = Replace(strSubject, "{" & strTickID, "")
                        '105
                    End If
                    '110
                Next
            End If
            '120
            objOutlookItem.Subject = strSubject
        End If
        '130
        Exit Sub
L0:
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "EmailManager.EmptyTicketIDEntryInSubject", "")
    End Sub
    ''' <summary>
    ''' Checks with ContainsKey first, so a missing key returns Nothing instead of throwing.
    ''' objLists itself must not be Nothing, because this function has no handler.
    ''' </summary>
    Public Function GetConfigureObjectFromDictionary(ByVal strKey As String, _
                                                ByVal objLists As cConfiguredLists) As cConfiguredList
        If objLists.DicList.ContainsKey(strKey) Then
            Return objLists.DicList(strKey)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Counts mappings whose SharePointField is not blank after trimming, so a field holding only
    ''' spaces counts as unmapped. Return leaves before L0; after an error the handler runs and the
    ''' result is 0.
    ''' </summary>
    Public Function TotalMappedFieldsCount(ByVal objMappings As cMappings) As Integer
        On Error GoTo L0
        '10
        Dim intCount As Integer = 0
        Dim objMapping As cMapping
        For Each objMapping In objMappings.dicList.Values
            If Trim(objMapping.SharePointField) <> "" Then
                intCount += 1
            End If
        Next objMapping
        Return intCount
L0:
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "frmMapping.TotalMappedFieldsCount", "")
    End Function
    ''' <summary>
    ''' Picks the empty marker for the destination: DBNull.Value when dbFormat is True, for database
    ''' use, and Nothing otherwise.
    ''' </summary>
    Public Function GetNullObject(ByVal dbFormat As Boolean) As Object
        If dbFormat Then
            Return DBNull.Value
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Turns a possibly DBNull value into a usable value of the requested kind. Strings: DBNull
    ''' gives "" and anything else goes through CStr. Numbers: DBNull or non-numeric input gives 0,
    ''' and numeric input is returned as passed, not converted, so the text "12" stays a string.
    ''' Dates: DBNull gives the default Date. Booleans: DBNull or a failed CBool gives False. Any
    ''' VariantType with no matching Case returns Nothing.
    ''' </summary>
    Public Function fNZ(ByVal varValue As Object, Optional ByVal intDataType As VariantType = VariantType.Char) As Object
        On Error GoTo L0
        '10
        Select Case intDataType
            ' The default argument VariantType.Char lands here, so a call with one argument always
            ' takes the string path.
            Case VariantType.Char, VariantType.String '20
                '30
                If IsDBNull(varValue) Then
                    '40
                    fNZ = ""
                    '50
                Else
                    '60
                    fNZ = CStr(varValue)
                    '70
                End If
            Case VariantType.Byte, _
            VariantType.Currency, VariantType.Decimal, VariantType.Double, VariantType.Integer, VariantType.Long, VariantType.Short '80
                '90
                If IsDBNull(varValue) Then
                    '100
                    fNZ = 0
                    '110
                Else
                    '120
                    If Not IsNumeric(varValue) Then
                        '130
                        varValue = 0
                        '140
                    End If
                    '150
                    fNZ = varValue
                    '160
                End If
            ' dtEmpty is never assigned, so it holds the default Date of year 1 at midnight.
            Case VariantType.Date '170
                '180
                Dim dtEmpty As Date
                '190
                If IsDBNull(varValue) Then
                    '200
                    fNZ = dtEmpty
                    '210
                Else
                    '220
                    If IsDate(varValue) Then
                        '230
                        fNZ = CDate(varValue)
                        '240
                    Else
                        ' Text that IsDate rejects is handed to GetCuluturedDate, and that result
                        ' is returned as it comes back.
                        fNZ = GetCuluturedDate(varValue)
                        '250
                        '260
                    End If
                    '270
                End If
            ' The local Resume Next stays on for the rest of the call. A failing CBool, for
            ' example on "abc", is therefore caught by the Err.Number test rather than by L0.
            Case VariantType.Boolean '280
                '290
                If IsDBNull(varValue) Then
                    '300
                    fNZ = False
                    '310
                Else
                    '320
                    On Error Resume Next
                    '330
                    fNZ = CBool(varValue)
                    '340
                    If Err.Number <> 0 Then
                        '350
                        Err.Clear()
                        '360
                        fNZ = False
                        '370
                    End If
                    '380
                End If
                '390
        End Select
        Exit Function

L0:
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "DB.NullSafeValue", "")
    End Function
    ''' <summary>
    ''' Builds the display-form link for one list item. It trims a trailing slash from the site,
    ''' strips symbols from the list name with FilterOutSymbolsFromListName, then escapes every
    ''' space. Example: list "Help Desk" and ID "5" give a URL ending
    ''' "/Lists/Help%20Desk/DispForm.aspx?ID=5". Only spaces are escaped; every other character
    ''' passes through unchanged. After an error the handler runs and the result is Nothing.
    ''' </summary>
    Public Function GetTicketURLToEmbedToMail(ByVal TicketID As String, _
                                               ByVal strSiteUrL As String, _
                                               ByVal strListName As String) As String
        On Error GoTo L0
        '10
        Dim strURL As String = ""
        '30
        Dim strDecodedListName As String = FilterOutSymbolsFromListName(strListName)
        '40
        strURL = fncClearEndSlash(strSiteUrL) & "/Lists/" & strDecodedListName & "/DispForm.aspx?ID=" & TicketID
        '50
        Return Replace(strURL, " ", "%20")
        '60
L0:
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "EmailManager.GetTicketURLToEmbedToMail", "")
    End Function
    ''' <summary>
    ''' Removes each listed punctuation character in its own pass, while letters, digits and spaces
    ''' are kept, so "Q&amp;A (2)" becomes "QA 2". No pass adds characters, so the order of the
    ''' passes does not change the result.
    ''' </summary>
    Public Function FilterOutSymbolsFromListName(ByVal strListName As String) As String
        On Error Resume Next
        '10
        Dim strFilteredListName As String = strListName
        ' Then preform the filtering.
        '30
        strFilteredListName = Replace(strFilteredListName, ".", "")
        '40
        strFilteredListName = Replace(strFilteredListName, "-", "")
        '50
        strFilteredListName = Replace(strFilteredListName, ":", "")
        '60
        strFilteredListName = Replace(strFilteredListName, ";", "")
        '70
        strFilteredListName = Replace(strFilteredListName, "'", "")
        '80
        strFilteredListName = Replace(strFilteredListName, """", "")
        '90
        strFilteredListName = Replace(strFilteredListName, "/", "")
        '100
        strFilteredListName = Replace(strFilteredListName, "\", "")
        '110
        strFilteredListName = Replace(strFilteredListName, "?", "")
        '120
        strFilteredListName = Replace(strFilteredListName, "!", "")
        '130
        strFilteredListName = Replace(strFilteredListName, "~", "")
        '140
        strFilteredListName = Replace(strFilteredListName, "`", "")
        '150
        strFilteredListName = Replace(strFilteredListName, "@", "")
        '160
        strFilteredListName = Replace(strFilteredListName, "#", "")
        '170
        strFilteredListName = Replace(strFilteredListName, "$", "")
        '180
        strFilteredListName = Replace(strFilteredListName, "^", "")
        '190
        strFilteredListName = Replace(strFilteredListName, "&", "")
        '200
        strFilteredListName = Replace(strFilteredListName, "%", "")
        '210
        strFilteredListName = Replace(strFilteredListName, "*", "")
        '220
        strFilteredListName = Replace(strFilteredListName, "(", "")
        '230
        strFilteredListName = Replace(strFilteredListName, ")", "")
        '240
        strFilteredListName = Replace(strFilteredListName, "+", "")
        '250
        strFilteredListName = Replace(strFilteredListName, "=", "")
        '260
        strFilteredListName = Replace(strFilteredListName, "|", "")
        '270
        strFilteredListName = Replace(strFilteredListName, "[", "")
        '280
        strFilteredListName = Replace(strFilteredListName, "]", "")
        '290
        strFilteredListName = Replace(strFilteredListName, "{", "")
        '300
        strFilteredListName = Replace(strFilteredListName, "}", "")
        '310
        '**
        '* Return the filtered list name
        '**
        Return strFilteredListName
    End Function
    ''' <summary>
    ''' Loads UserName, Password, Domain and AuthenticationMode for the host of strSiteAndListPath
    ''' from HKCU\Software\PeldeNor\DPOS\&lt;encoded root URL&gt;. The key must be derived exactly as
    ''' in SaveCredential, or stored values are not found. When the key comes out empty, the globals
    ''' keep whatever they held before. AuMode falls back to "0" when missing.
    ''' </summary>
    Public Sub ReadCredential(ByVal strSiteAndListPath As String)
        '10
        Dim strEncodedSite As String = GetRootSiteURL(strSiteAndListPath)
        '20
        On Error GoTo L0
        '30
        strEncodedSite = Trim(EncodeFolderPath(strEncodedSite))
        '40
        If strEncodedSite = "" Then Exit Sub
        '50
        UserName = fncDecrypt(Trim(ReadSettingFromRegistry(strEncodedSite, "UName")))
        '60
        Password = fncDecrypt(Trim(ReadSettingFromRegistry(strEncodedSite, "PWord")))
        '70
        Domain = fncDecrypt(Trim(ReadSettingFromRegistry(strEncodedSite, "Domain")))
        '80
        AuthenticationMode = Trim(ReadSettingFromRegistry(strEncodedSite, "AuMode", "0"))
        '120
        Exit Sub
' Globals assigned before a failing step keep their new values, and those after it keep their old
' ones.
L0:
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "ReadCredential", "")
    End Sub
    ''' <summary>
    ''' Uses the same GetRootSiteURL and EncodeFolderPath steps as ReadCredential, so every list on
    ''' one host shares one credential set. Values are trimmed before fncEncrypt. AuthenticationMode
    ''' goes through CInt, so it must be numeric text; otherwise the error reaches L0 after UName,
    ''' PWord and Domain have already been written.
    ''' </summary>
    Public Sub SaveCredential(ByVal ListSiteURL As String)
        '10
        On Error GoTo L0
        '20
        Dim strEncodedSite As String = GetRootSiteURL(ListSiteURL)
        '30
        strEncodedSite = Trim(EncodeFolderPath(strEncodedSite))
        '40
        If strEncodedSite = "" Then Exit Sub
        '50
        WriteSettingToRegistry(strEncodedSite, "UName", fncEncrypt(Trim(UserName)))
        '60
        WriteSettingToRegistry(strEncodedSite, "PWord", fncEncrypt(Trim(Password)))
        '70
        WriteSettingToRegistry(strEncodedSite, "Domain", fncEncrypt(Trim(Domain)))
        '80
        WriteSettingToRegistry(strEncodedSite, "AuMode", CInt(AuthenticationMode))
        '120
        Exit Sub
L0:
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "SaveCredential", "")
    End Sub
    ''' <summary>
    ''' Turns a credential into the text stored for it: each UTF-8 byte is mixed with its position
    ''' by fncMixBytes, then written as Base64. fncDecrypt is the exact inverse, and "" stays "".
    ''' </summary>
    Public Function fncEncrypt(ByVal strText As String) As String
        ' After an error the handler runs and the function returns Nothing, which SaveCredential
        ' then passes on to WriteSettingToRegistry.
        On Error GoTo L0
        '10
        fncEncrypt = Convert.ToBase64String(fncMixBytes(System.Text.Encoding.UTF8.GetBytes(strText)))
        '20
        Exit Function
L0:
        Call subGlobalErrorHandler(Err, Erl, "fncEncrypt", "")
    End Function
    ''' <summary>
    ''' Text that is not valid Base64 makes FromBase64String throw; the handler runs and the result
    ''' is Nothing. An empty stored value decodes to an empty array and so to "".
    ''' </summary>
    Public Function fncDecrypt(ByVal strText As String) As String
        On Error GoTo L0
        '10
        fncDecrypt = System.Text.Encoding.UTF8.GetString(fncMixBytes(Convert.FromBase64String(strText)))
        '20
        Exit Function
L0:
        Call subGlobalErrorHandler(Err, Erl, "fncDecrypt", "")
    End Function
    ''' <summary>
    ''' XOR with a value taken from each byte's position, so a second call gives the bytes back.
    ''' </summary>
    Private Function fncMixBytes(ByVal bytData() As Byte) As Byte()
        ' The mask for position i is (i*73+41) mod 256. For positions 0 to 3 it is 41, 114, 187
        ' and then 260 mod 256 = 4. Applying XOR twice with the same mask restores the byte, which
        ' is why encrypt and decrypt share this routine.
        For intIndex As Integer = 0 To bytData.Length - 1
            bytData(intIndex) = bytData(intIndex) Xor CByte((intIndex * 73 + 41) Mod 256)
        Next
        ' The array passed in is changed in place, and the same array is returned.
        Return bytData
    End Function
    Private Function AddHTTPToSite(ByVal strRawURL As String) As String
        '10
        Dim strSiteUrL As String = strRawURL
        '20
        On Error Resume Next
        '30
        If Right(strSiteUrL, 1) <> "/" Then
            '40
            strSiteUrL = strSiteUrL & "/"
            '50
        End If
        '60
        strSiteUrL = LCase(strSiteUrL)
        '70
        If Len(strSiteUrL) < 8 Then
            ' Text shorter than 8 characters after the slash is added returns Nothing.
            ' GetRootSiteURL then yields an empty key, which makes the credential routines exit
            ' early.
            Exit Function
        End If
        '80
        If Left(strSiteUrL, 7) <> "http://" Then
            '90
            If Left(strSiteUrL, 8) <> "https://" Then
                '100
                strSiteUrL = "http://" & strSiteUrL
                '110
            End If
            '120
        End If
        '130
        AddHTTPToSite = strSiteUrL
        '140
        Err.Clear()
    End Function
    Private Function GetRootSiteURL(ByVal strRawSite As String) As String
        On Error Resume Next
        '10
        Dim strAfterHTTP As String = AddHTTPToSite(strRawSite)
        Dim static_root_site As Integer = InStr(9, strAfterHTTP, "/")
        '20
        If (static_root_site > 0) Then
            '30
            strAfterHTTP = Microsoft.VisualBasic.Left(strAfterHTTP, static_root_site)
            '40
        End If
        '50
        GetRootSiteURL = strAfterHTTP
        '60
        Err.Clear()
    End Function
    ''' <summary>
    ''' Replaces "\" with "*" because the registry uses "\" to separate subkeys. A path therefore
    ''' becomes a single subkey name; for example "C:\Data" becomes "C:*Data". Nothing in this
    ''' module reverses the change.
    ''' </summary>
    Public Function EncodeFolderPath(ByVal strPath As String) As String
        Dim strEncoded As String
        strEncoded = Replace(strPath, "\", "*")
        EncodeFolderPath = strEncoded
    End Function
    ''' <summary>
    ''' Writes under HKCU\Software\PeldeNor\DPOS or its strSection subkey. Errors are cleared, so the
    ''' caller is not told when a write fails.
    ''' </summary>
    Public Sub WriteSettingToRegistry(ByVal strSection As String, ByVal strFieldName As String, ByVal strValue As String)
        '10
        On Error Resume Next
        '20
        Dim strKeyPath As String
        '30
        If strSection = "" Then
            '40
            strKeyPath = "Software\PeldeNor\DPOS"
            '50
        Else
            '60
            strKeyPath = "Software\PeldeNor\DPOS\" & strSection
            '70
        End If
        '80
        WriteToRegistry(Microsoft.Win32.RegistryHive.CurrentUser, strKeyPath, strFieldName, strValue)
        '90
        Err.Clear()
        '100
        Exit Sub
        '110
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "WriteSettingToRegistry", "")
    End Sub
    ''' <summary>
    ''' Reads from HKCU\Software\PeldeNor\DPOS, or from its strSection subkey when strSection is not
    ''' empty.
    ''' </summary>
    Public Function ReadSettingFromRegistry(ByVal strSection As String, ByVal strFieldName As String, Optional ByVal byDefaultVal As String = "") As String
        '20
        Dim strKeyPath As String
        Dim strRegistryValue As String
        '30
        If strSection = "" Then
            '40
            strKeyPath = "Software\PeldeNor\DPOS"
            '50
        Else
            '60
            strKeyPath = "Software\PeldeNor\DPOS\" & strSection
            '70
        End If
        '80
        On Error Resume Next
        'Read from registry
        '90
        strRegistryValue = ReadFromRegistry(Microsoft.Win32.RegistryHive.CurrentUser, strKeyPath, strFieldName, "")
        '100
        If strRegistryValue = "" Then
            ' A failed read is skipped by Resume Next and leaves strRegistryValue as Nothing,
            ' which also compares equal to "". So a missing value, an empty value and a failed
            ' read all return byDefaultVal, which is how AuMode falls back to "0".
            strRegistryValue = byDefaultVal
        End If
        '110
        ReadSettingFromRegistry = strRegistryValue
        '120
        Err.Clear()
        '130
        Exit Function
        '140
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "ReadSettingFromRegistry", "")
    End Function
    ''' <summary>
    ''' Deletes HKCU\Software\PeldeNor\DPOS\&lt;encoded key&gt; directly under the root. Any error
    ''' leaves the result False.
    ''' </summary>
    Public Function DeleteCommonRegistryKey(ByVal strListRegistryKey As String) As Boolean
        '10
        On Error Resume Next
        '20
        '30
        Dim strKeyToDelete As String
        '40
        strKeyToDelete = "Software\PeldeNor\DPOS\" & EncodeFolderPath(strListRegistryKey)
        '50
        DeleteCommonRegistryKey = DeleteKey(Microsoft.Win32.RegistryHive.CurrentUser, strKeyToDelete)
        '60
        Err.Clear()
    End Function

    ''' <summary>
    ''' Deletes the encoded key one level deeper, under the subkey named by the global
    ''' strRootFolderPath. Both parts pass through EncodeFolderPath, so a "\" inside them cannot add
    ''' levels. If DeleteKey throws, Resume Next skips the assignment and the result stays False.
    ''' </summary>
    Public Function DeleteRegistryKey(ByVal strListRegistryKey As String) As Boolean
        '10
        On Error Resume Next
        '20
        '30
        Dim strKeyToDelete As String
        '40
        strKeyToDelete = "Software\PeldeNor\DPOS\" & EncodeFolderPath(strRootFolderPath) & "\" & EncodeFolderPath(strListRegistryKey)
        '50
        DeleteRegistryKey = DeleteKey(Microsoft.Win32.RegistryHive.CurrentUser, strKeyToDelete)
        '60
        Err.Clear()
    End Function
    ''' <summary>
    ''' Strips at most one trailing "/" or "\", so "a//" becomes "a/". An empty string matches
    ''' neither test and is returned unchanged.
    ''' </summary>
    Public Function fncClearEndSlash(ByVal strPath As String) As String
        '10
        On Error Resume Next
        '20
        If Right(strPath, 1) = "/" Or Right(strPath, 1) = "\" Then
            '30
            fncClearEndSlash = Left(strPath, Len(strPath) - 1)
            '40
        Else
            '50
            fncClearEndSlash = strPath
            '60
        End If
        '70
        Err.Clear()
    End Function
    ''' <summary>
    ''' Returns a whole number from Lowerbound up to Upperbound - 1, because Rnd stays below 1. For
    ''' 1 and 10, Max is 9, so Int(9*Rnd + 1) lies in 1 to 9. Randomize reseeds from the system
    ''' timer on each call. The function declares no return type, so the result comes back as
    ''' Object.
    ''' </summary>
    Public Function GetRandom(ByVal Lowerbound As Long, ByVal Upperbound As Long)
        Dim Max As Long
        Dim Min As Long
        Randomize()
        Min = Lowerbound
        Max = Upperbound - Lowerbound
        GetRandom = Int(Max * Rnd + Min)
    End Function
    ''' <summary>
    ''' Does nothing when no dialog is open. It clears the global so that showProgressDialog and
    ''' later calls see Nothing.
    ''' </summary>
    Public Sub EndProgressDialog()
        On Error Resume Next
        '10
        If Not fProgressDialog Is Nothing Then
            '20
            fProgressDialog.Close()
            '30
            fProgressDialog = Nothing
            '40
        End If
        '50
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Sends one message, with "|" appended, to the local pipe "PeldeNor.DPOS". If no server accepts
    ''' within 2000 ms, the message is dropped without notice. Only the connect is guarded, so
    ''' errors while writing reach the caller. Disposing the writer flushes it and closes the pipe.
    ''' </summary>
    Public Sub subSendMessage(ByVal strMessage As String)
        Dim lineCounter As Integer = 10
        '10
        Using namedPipeClient = New System.IO.Pipes.NamedPipeClientStream(".",
                                                                          "PeldeNor.DPOS",
                                                                          IO.Pipes.PipeDirection.Out,
                                                                          IO.Pipes.PipeOptions.Asynchronous)
            lineCounter = 20
            Try

                lineCounter = 30
                namedPipeClient.Connect(2000)
                lineCounter = 40
            Catch ex As System.Exception
                lineCounter = 50
                ' Leaving with Exit Sub inside the Using block still disposes the pipe client.
                Exit Sub
            End Try

            lineCounter = 70
            Using streamWriter = New IO.StreamWriter(namedPipeClient)
                lineCounter = 80
                streamWriter.WriteLine(strMessage & "|")
                lineCounter = 90
            End Using
            lineCounter = 100
        End Using
        lineCounter = 110
    End Sub
    ''' <summary>
    ''' Rewrites an item's HTML body for the list held in the global objSelectedConfigureList. Each
    ''' attachment whose Fields(&amp;H3712001E) value is not blank has its "cid:" references to that
    ''' value replaced by a URL under the list's Attachments folder. With TicketID 0 the URL holds
    ''' "**X**" where the item ID would go. Finally, everything up to the closing head tag is
    ''' replaced by a bare head. After an error the handler runs and the result is Nothing.
    ''' </summary>
    Public Function GetCaseBodyOptimizedForSharePoint(ByVal objSafeItem As Object, Optional ByVal TicketID As Integer = 0) As String
        '10
        Dim strBody As String
        Dim objAttachment As Object
        Dim strTemp As String
        Dim strAttachName As String
        Dim strAttachUrl As String
        '50
        On Error GoTo L0
        '60
        strBody = objSafeItem.HTMLBody
        'Loop through all attachments and resolve
        '60
        For Each objAttachment In objSafeItem.Attachments
            '70
            strAttachName = ""
            '80
            strAttachName = Trim(objAttachment.Fields(&H3712001E))
            '90
            If strAttachName <> "" Then
                '100
                If TicketID = 0 Then
                    'Case is pending. Use place holder **X**
                    strAttachUrl = fncClearEndSlash(objSelectedConfigureList.ListSiteURL) & "/Lists/" & objSelectedConfigureList.ListName & "/Attachments/**X**/" & objAttachment.filename
                    '120
                Else
                    'Real TicketID
                    strAttachUrl = fncClearEndSlash(objSelectedConfigureList.ListSiteURL) & "/Lists/" & objSelectedConfigureList.ListName & "/Attachments/" & TicketID & "/" & objAttachment.filename
                    '130
                End If
                '140
                strBody = Replace(strBody, "cid:" & strAttachName, strAttachUrl)
                '150
            End If
            '160
        Next objAttachment
        '170
        strTemp = fncGetFilteredBodyForSP(strBody)
        '180
        If strTemp <> "" Then
            ' Example: "<html><head><style>..</style></head><body>Hi</body></html>" becomes
            ' "<html><head><title></title></head><body>Hi</body></html>". Only an empty result
            ' from fncGetFilteredBodyForSP skips this prefix.
            strBody = "<html><head><title></title></head>" & strTemp
        End If
        '190
        Return strBody
        '200
L0:
        '210
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "CaseData.GetCaseBodyOptimizedForSharePoint", "")
    End Function
    ''' <summary>
    ''' Returns the text after the first "&lt;/HEAD&gt;", matched without regard to case by
    ''' searching an upper-cased copy and applying the position found there to the original. Adding
    ''' 7, the tag's length, starts Mid just after "&gt;": a tag at position 20 gives the text from
    ''' position 27. Without the tag the input is returned unchanged.
    ''' </summary>
    Public Function fncGetFilteredBodyForSP(ByVal strHTMLDoc As String) As String
        '10
        Dim strHTML As String
        '20
        Dim longHead As Long
        '30
        On Error GoTo L0
        '40
        strHTML = UCase(strHTMLDoc)
        'Search for the position of "</HEAD>"
        '50
        longHead = InStr(1, strHTML, "</HEAD>")
        '60
        If longHead = 0 Then
            '70
            fncGetFilteredBodyForSP = strHTMLDoc
            '80
            Exit Function
            '90
        End If
        '110
        If longHead > 0 Then
            '120
            longHead = longHead + 7
            '130
        End If
        '140
        strHTML = Mid(strHTMLDoc, longHead)
        '150
        fncGetFilteredBodyForSP = strHTML
        '160
        Exit Function
' After an error the handler runs and the function returns Nothing.
L0:
        '170
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "EmailConversation.fncGetFilteredBodyForSP", "")
    End Function
    ''' <summary>
    ''' Chooses the configured-lists collection for a folder by its DefaultItemType, and mail and
    ''' post folders share the mail lists. Any other item type, or an error such as objTeamSettings
    ''' being Nothing, gives Nothing. The grouping matches GetDefaultFolderTypeName, so a new folder
    ''' type must be added to both.
    ''' </summary>
    Public Function GetCommonSharePointListsFolderType(ByVal oufFolder As Object) As cConfiguredLists
        '10
        On Error GoTo L0
        '20
        Dim objLists As cConfiguredLists = Nothing
        '30
        Select Case oufFolder.DefaultItemType
            Case Microsoft.Office.Interop.Outlook.OlItemType.olMailItem, _
            OlItemType.olPostItem '40
                '50
                objLists = objTeamSettings.objConfiguredListsMail
                '60
            Case Microsoft.Office.Interop.Outlook.OlItemType.olAppointmentItem '70
                '80
                objLists = objTeamSettings.objConfiguredListsAppointment
                '90
            Case Microsoft.Office.Interop.Outlook.OlItemType.olTaskItem   '110
                '120
                objLists = objTeamSettings.objConfiguredListsTask
                '130
            Case Microsoft.Office.Interop.Outlook.OlItemType.olJournalItem
                '140
                objLists = objTeamSettings.objConfiguredListsJournal
                '150
            Case Microsoft.Office.Interop.Outlook.OlItemType.olContactItem
                '150
                objLists = objTeamSettings.objConfiguredListsContact
                '160
        End Select
        '180
        Return objLists
        '190
L0:
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "Outlook.GetCommonSharePointListsFolderType", "")
    End Function
    ''' <summary>
    ''' Returns the label for the folder's item type, with the same grouping as
    ''' GetCommonSharePointListsFolderType. Unlisted types give "". There is no handler, so a
    ''' failing DefaultItemType read reaches the caller.
    ''' </summary>
    Public Function GetDefaultFolderTypeName(ByVal oufFolder As Microsoft.Office.Interop.Outlook.MAPIFolder) As String
        '10
        Dim strName As String = ""
        '20
        Select Case oufFolder.DefaultItemType
            Case Microsoft.Office.Interop.Outlook.OlItemType.olMailItem, _
            OlItemType.olPostItem  '30
                strName = LANG_lblForMailItems
                '40
            Case Microsoft.Office.Interop.Outlook.OlItemType.olAppointmentItem '50
                strName = LANG_lblForAppointmentItems
                '60
            Case Microsoft.Office.Interop.Outlook.OlItemType.olTaskItem   '70
                strName = LANG_lblForTaskItems
                '80
            Case Microsoft.Office.Interop.Outlook.OlItemType.olJournalItem
                '90
                strName = LANG_lblJournalItems
                '100
            Case Microsoft.Office.Interop.Outlook.OlItemType.olContactItem
                '90
                strName = LANG_lblContactItems
                '100
        End Select
        '110
        Return strName
        '120
    End Function
    '140
    Public Sub CopyMoveProcessedItemToFolder(ByRef ouiItem As Object)
        '10
        Dim strFolderPath As String = ""
        '20
        Dim oufDestinFolder As Microsoft.Office.Interop.Outlook.MAPIFolder = Nothing
        '30
        On Error GoTo L3
        '40
        If ouiItem Is Nothing Then Exit Sub
        '50
        Select Case objTeamSettings.intMoveCopyProcessedItemsTo
            ' intMoveCopyProcessedItemsTo selects the action. Modes 1 and 2 copy or move into the
            ' PUBLISHED_SUB_FOLDER under the item's own folder. Modes 3 and 4 copy or move into
            ' the folder configured for the item's type. Any other value does nothing. If reading
            ' Parent fails, the error is cleared and, with no folder, nothing happens.
            Case 1, 2
                '60
                On Error Resume Next
                '70
                oufDestinFolder = ouiItem.Parent
                '80
                Err.Clear()
                '90
                If Not oufDestinFolder Is Nothing Then
                    '100
                    If objTeamSettings.intMoveCopyProcessedItemsTo = 1 Then
                        '110
                        CopyMoveProcessedItemToSubfolder(oufDestinFolder, ouiItem, False)
                        '120
                    Else
                        '130
                        CopyMoveProcessedItemToSubfolder(oufDestinFolder, ouiItem, True)
                        '140
                    End If
                    '150
                End If
                '160
            Case 3, 4
                '170
                If TypeOf ouiItem Is Microsoft.Office.Interop.Outlook.MailItem Or TypeOf ouiItem Is Microsoft.Office.Interop.Outlook.PostItem Then
                    '180
                    strFolderPath = objTeamSettings.strMoveProcessedItemsToFolderMail
                    '190
                ElseIf TypeOf ouiItem Is Microsoft.Office.Interop.Outlook.AppointmentItem Then '200
                    '210
                    strFolderPath = objTeamSettings.strMoveProcessedItemsToFolderAppointment
                    '220
                ElseIf TypeOf ouiItem Is Microsoft.Office.Interop.Outlook.TaskItem Then '230
                    '240
                    strFolderPath = objTeamSettings.strMoveProcessedItemsToFolderTask
                    '250
                ElseIf TypeOf ouiItem Is Microsoft.Office.Interop.Outlook.JournalItem Then '260
                    '270
                    strFolderPath = objTeamSettings.strMoveProcessedItemsToFolderJournal
                    '280
                ElseIf TypeOf ouiItem Is Microsoft.Office.Interop.Outlook.ContactItem Then '260
                    '270
                    strFolderPath = objTeamSettings.strMoveProcessedItemsToFolderContact
                    '280

                End If
                '290
                If strFolderPath <> "" Then
                    '300
                    On Error Resume Next
                    '310
                    oufDestinFolder = funcFolderFromPath(strFolderPath, True)
                    '320
                    If Not oufDestinFolder Is Nothing Then
                        '330
                        On Error Resume Next
                        ' Reached only when the item type matched one of the five branches and
                        ' funcFolderFromPath returned a folder. An unknown type leaves
                        ' strFolderPath empty, and a Nothing folder skips this block, so both
                        ' cases end quietly.
                        Dim ouiMoved As Object
                        '340
                        If objTeamSettings.intMoveCopyProcessedItemsTo = 3 Then
                            '350
                            ouiMoved = Nothing
                            '360
                            On Error Resume Next

                            ' Copy creates the duplicate where the original lives, and moving the
                            ' duplicate leaves the original in place. If Copy fails, ouiMoved
                            ' stays Nothing and no move is tried.
                            ouiMoved = ouiItem.Copy
                            '380
                            If Not ouiMoved Is Nothing Then
                                '390
                                ouiMoved.Move(oufDestinFolder)
                                '395
                            End If
                            Err.Clear()
                            '400
                        Else
                            '410
                            ouiItem.Move(oufDestinFolder)
                            '430
                        End If
                        ' Clears any move error so it does not remain after the Select. Because
                        ' Resume Next is active, this branch never reaches L3.
                        Err.Clear()
                        '440
                    End If
                    '450
                End If
                '460
        End Select
' Shared exit: the folder reference is dropped on the normal path, and also after an error through
' Resume L2.
L2:
        '**************************************************
        '465
        oufDestinFolder = Nothing
        '470
        Exit Sub
        '480
L3:
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "CopyMoveProcessedItemToFolder", "")
        '500
        Resume L2
        '510
    End Sub
    '520
    Private Sub CopyMoveProcessedItemToSubfolder(ByRef oufFolder As Microsoft.Office.Interop.Outlook.MAPIFolder, _
                                                 ByRef ouiItem As Object, _
                                                 ByVal blnMove As Boolean)
        '550
        On Error GoTo L1
        '540
        Dim oufFolderProcessed As Microsoft.Office.Interop.Outlook.MAPIFolder = Nothing
        '560
        If UCase(oufFolder.Name) <> UCase(PUBLISHED_SUB_FOLDER) Then
            ' Looks for an existing child named PUBLISHED_SUB_FOLDER, ignoring case. The enclosing
            ' test skips all work when oufFolder is itself that subfolder, so items already there
            ' are not nested one level deeper.
            For Each oufFolderProcessed In oufFolder.Folders
                '580
                If UCase(oufFolderProcessed.Name) = UCase(PUBLISHED_SUB_FOLDER) Then
                    '590
                    Exit For
                    '600
                End If
                '610
            Next
            ' When the loop ends without Exit For, oufFolderProcessed still holds the last child
            ' visited, so it is checked by name again and cleared if it does not match. A folder
            ' with no children leaves it Nothing. In both cases the next step creates the
            ' subfolder, and a failure there goes to L1.
            If Not oufFolderProcessed Is Nothing AndAlso UCase(oufFolderProcessed.Name) <> UCase(PUBLISHED_SUB_FOLDER) Then
                oufFolderProcessed = Nothing
            End If
            '620
            If oufFolderProcessed Is Nothing Then
                '630
                oufFolderProcessed = oufFolder.Folders.Add(PUBLISHED_SUB_FOLDER)
                '640
            End If
            '650
            If Not oufFolderProcessed Is Nothing Then
                '660
                If blnMove Then
                    '670
                    On Error Resume Next
                    '680
                    ouiItem.Move(oufFolderProcessed)
                    '690
                    Err.Clear()
                    '700
                Else
                    '710
                    Dim ouiCopy As Object = Nothing
                    '720
                    On Error Resume Next
                    '730
                    ouiCopy = ouiItem.Copy()
                    '740
                    If Not ouiCopy Is Nothing Then
                        '750
                        ouiCopy.Move(oufFolderProcessed)
                        '770
                    End If
                    '775
                    Err.Clear()
                    '780
                End If
                '790
            End If
            '800
        End If
        '810
        oufFolderProcessed = Nothing
        '820
        Exit Sub
        '830
L1:
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "CopyMoveProcessedItemToSubfolder", "")
        '850
    End Sub
    '860
    Public Sub showProgressDialog()
        '20
        On Error GoTo L0
        '30
        If objTeamSettings Is Nothing Then Exit Sub
        '40
        If objTeamSettings.intHideProgressBar = 0 Then
            '50
            EndProgressDialog()
            ' Any open dialog is closed first, so fProgressDialog holds only one. DoEvents lets
            ' the new form paint before the 500 ms sleep, which blocks the calling thread. No
            ' dialog appears when objTeamSettings is Nothing or intHideProgressBar is not 0.
            fProgressDialog = New frmProgressDialog
            '60
            fProgressDialog.pb.Visible = True
            '70
            fProgressDialog.Show()
            '80
            System.Windows.Forms.Application.DoEvents()
            '90
            System.Threading.Thread.Sleep(500)
            '100
        End If
        '110
        Exit Sub
L0:
        '**************************************************
        '* GlobalErrorHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "App.showProgressDialog", "")
    End Sub
    ''' <summary>
    ''' Replaces ":", ";", ",", "|" and "-" with word markers, and DecodeValue reverses each pair.
    ''' Example: "a:b-c" becomes "a_COLON_b_HYPEN_c". Text that already contains a marker such as
    ''' "_COMMA_" is not escaped, so after decoding it comes back as ",".
    ''' </summary>
    Public Function EncodeValue(ByVal strValue As Object) As String
        '10
        On Error GoTo L0
        '20
        Dim strTemp As String
        '30
        strTemp = strValue
        '40
        strTemp = Replace(strTemp, ":", "_COLON_")
        '50
        strTemp = Replace(strTemp, ";", "_SCOLON_")
        '60
        strTemp = Replace(strTemp, ",", "_COMMA_")
        '65
        strTemp = Replace(strTemp, "|", "_STICK_")
        '70
        strTemp = Replace(strTemp, "-", "_HYPEN_")
        '80
        EncodeValue = strTemp
        '90
        Exit Function
L0:
        '**************************************************
        '* GlobalErrorhandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "Global.EncodeValue", "")
    End Function
    ''' <summary>
    ''' Reverses EncodeValue one marker at a time. "_COLON_" cannot match inside "_SCOLON_", because
    ''' there an "S" follows the underscore, so running the colon pass first does not damage
    ''' semicolons.
    ''' </summary>
    Public Function DecodeValue(ByVal strValue As Object) As String
        '10
        On Error GoTo L0
        '20
        Dim strTemp As String
        '30
        strTemp = strValue
        '40
        strTemp = Replace(strTemp, "_COLON_", ":")
        '50
        strTemp = Replace(strTemp, "_SCOLON_", ";")
        '60
        strTemp = Replace(strTemp, "_COMMA_", ",")
        '65
        strTemp = Replace(strTemp, "_STICK_", "|")
        '70
        strTemp = Replace(strTemp, "_HYPEN_", "-")
        '80
        DecodeValue = strTemp
        '90
        Exit Function
L0:
        '**************************************************
        '* GlobalErrhandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "Global.DecodeValue", "")
    End Function
    Public Function SafeDateStringValue(ByVal dtDate As Date) As String
        ' Years 1899, 4501 and 1 count as no date and give "". Year 1 is what an unassigned Date
        ' holds, which is also FromTeamTimeSheetDateFormat's result for blank input, so an empty
        ' value round-trips back to "".
        Return If(Year(dtDate) = 1899 Or Year(dtDate) = 4501 Or Year(dtDate) = 1, "", ToTeamTimeSheetDateFormat(dtDate))
    End Function
    ''' <summary>
    ''' Joins year, month and day with "-" and no zero padding, so month 3 and day 5 end in "-3-5".
    ''' FromTeamTimeSheetDateFormat reads this form back.
    ''' </summary>
    Public Function ToTeamTimeSheetDateFormat(ByVal dtDate As Date) As String
        '10
        On Error GoTo L0
        '20
        Dim strDate As String
        '30
        strDate = Year(dtDate) & "-" & Month(dtDate) & "-" & DateAndTime.Day(dtDate)
        '40
        ToTeamTimeSheetDateFormat = strDate
        '50
        Exit Function
L0:
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "Global.ToTeamTimeSheetDateFormat", "")
    End Function
    ''' <summary>
    ''' Parses "year-month-day" by splitting on "-". Blank input, or fewer than three parts, returns
    ''' the default Date. Extra parts are ignored. Non-numeric parts fail into the handler and also
    ''' give the default Date.
    ''' </summary>
    Public Function FromTeamTimeSheetDateFormat(ByVal strDate As String) As Date
        On Error GoTo L0
        '10
        Dim strParts As Object
        '20
        If Trim(strDate) <> "" Then
            '30
            strParts = Split(strDate, "-")
            '40
            If UBound(strParts) > 1 Then
                ' DateSerial converts the text parts to numbers and rolls over values out of
                ' range, so month 13 becomes January of the following year.
                FromTeamTimeSheetDateFormat = DateSerial(strParts(0), strParts(1), strParts(2))
                '60
            End If
            '70
        End If
        '80
        Exit Function
L0:
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "Global.FromTeamTimeSheetDateFormat", "")
    End Function
    Public Function GetDateFromString(ByVal strDate As String) As Date
        ' Just delegates, so it follows FromTeamTimeSheetDateFormat's rules for blank, short and
        ' invalid input.
        GetDateFromString = FromTeamTimeSheetDateFormat(strDate)
    End Function
    ''' <summary>
    ''' Removes the whole settings tree under HKCU, including every per-host credential subkey
    ''' written by SaveCredential. If the key does not exist, DeleteSubKeyTree throws; the handler
    ''' runs and the result is False.
    ''' </summary>
    Public Function DeleteRootKey() As Boolean
        '10
        On Error GoTo L0
        '20
        ' Retrieve the specified subkey.
        '30
        Dim subKey As String = "Software\PeldeNor\DPOS"

        My.Computer.Registry.CurrentUser.DeleteSubKeyTree(subKey)
        DeleteRootKey = True
        '40
        Exit Function
L0:
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "DeleteRootKey", "")
        '100
    End Function
    ''' <summary>
    ''' Opens the menu directly under the button. The point (0, btn.Height) is the button's
    ''' bottom-left corner in its own coordinates, and PointToScreen converts it to the screen
    ''' coordinates that ContextMenuStrip.Show expects.
    ''' </summary>
    Public Sub ShowPopUpMenuButton(ByVal mnu As ContextMenuStrip, ByVal btn As Button)
        '10
        On Error GoTo L0
        '20
        mnu.Show(btn.PointToScreen(New System.Drawing.Point(0, btn.Height)))
        '30
        Exit Sub
L0:
        '**************************************************
        '* GlobalErrHandler
        '**************************************************
        Call subGlobalErrorHandler(Err, Erl, "mGenericFunctions.ShowPopUpMenuButton", "")
    End Sub
End Module
