Imports System.Runtime.InteropServices

''' <summary>
''' Both public functions only look up entries whose name or SMTP field contains
''' "/cn=recipients/cn", compared in lower case. For any other entry they return an empty cContact
''' or "".
''' </summary>
Public Module mMAPINative64
    'This module exposes functions to get the SMTP address and contact details
    'from an AddressEntry object whose user type is either
    'exchangeuser or exchangedistributionlist.

    'The API call "HrGetOneProp" retrieves the required property.
    'This code is a wrapper around this API that gets the necessary
    'interface pointers from the Outlook MAPIOBJECT, performs the API call
    'and releases them again.

    Private Const S_OK = 0

    Private Declare Sub HrGetOneProp Lib "MAPI32.DLL" ( _
                                ByVal pmp As IntPtr, _
                                ByVal ulPropTag As UInteger, _
                                ByRef ppProp As IntPtr)
                                
    Private Declare Sub HrSetOneProp Lib "MAPI32.DLL" ( _
                                ByVal pmp As IntPtr, _
                                ByVal pprop As IntPtr)

    Private Declare Sub MAPIFreeBuffer Lib "MAPI32.DLL" (ByVal lpBuffer As IntPtr)

    Private Declare Function MAPIInitialize Lib "MAPI32.DLL" (ByVal lpMapiInit As IntPtr) As Integer

    Private Declare Sub MAPIUninitialize Lib "MAPI32.DLL" ()

    ''' <summary>
    '''Gets SMTP address from an exchange address entry
    ''' </summary>
    Public Function GetSMTPAddressFromEX64(ByVal objAddressEntry As Object) As cContact

        '@ErrorDescription("Gets SMTP address from an exchange address entry")
10:     On Error GoTo L1

20:     Dim strDisplayName As String = ""
30:     Dim strCN As String = ""
40:     Dim strAddressEntry As String = ""
50:     Dim strTeam As String = ""
70:     Dim objEXAddress As cContact = New cContact

80:     If Not blnAddinMode Then Exit Function

90:     strDisplayName = objAddressEntry.Name
100:    strCN = Trim(objAddressEntry.Fields(mMAPINative.PR_SMTP_ADDRESS_A))
110:    If InStr(LCase(strDisplayName), "/cn=recipients/cn") > 0 Then
120:        strAddressEntry = strDisplayName
130:    ElseIf InStr(LCase(strCN), "/cn=recipients/cn") > 0 Then
140:        strAddressEntry = strCN
150:    End If

160:    If strAddressEntry <> "" Then
170:        Dim oRecipient As Microsoft.Office.Interop.Outlook.Recipient = Nothing

180:        oRecipient = ounCurrNameSpace.CreateRecipient(strAddressEntry)
190:        oRecipient.Resolve()

            ' From here a failed property read leaves that field as it was, and the next read
            ' still runs.
            On Error Resume Next
200:        With objEXAddress
210:            .FullName = Trim(oRecipient.Name)
220:            .Email = Trim(fNZ(GetMAPIProperty64(oRecipient.AddressEntry.MAPIOBJECT, mMAPINative.PR_SMTP_ADDRESS_A), VariantType.String))
230:            .MobileTelephoneNumber = Trim(fNZ(GetMAPIProperty64(oRecipient.AddressEntry.MAPIOBJECT, PR_MOBILE_TELEPHONE_NUMBER_A), VariantType.String))
240:            .Company = Trim(fNZ(GetMAPIProperty64(oRecipient.AddressEntry.MAPIOBJECT, PR_COMPANY_NAME_A), VariantType.String))
250:            strTeam = Trim(fNZ(GetMAPIProperty64(oRecipient.AddressEntry.MAPIOBJECT, &H3A29001E), VariantType.String))
260:            strTeam = strTeam & vbCrLf & Trim(fNZ(GetMAPIProperty64(oRecipient.AddressEntry.MAPIOBJECT, &H3A27001E), VariantType.String))
270:            strTeam = strTeam & " " & Trim(fNZ(GetMAPIProperty64(oRecipient.AddressEntry.MAPIOBJECT, &H3A2A001E), VariantType.String))
280:            strTeam = strTeam & vbCrLf & Trim(fNZ(GetMAPIProperty64(oRecipient.AddressEntry.MAPIOBJECT, &H3A28001E), VariantType.String))
290:            strTeam = strTeam & " " & Trim(fNZ(GetMAPIProperty64(oRecipient.AddressEntry.MAPIOBJECT, &H3A26001E), VariantType.String))
300:            .BusinessAddress = strTeam
310:            .HomeTelephoneNumber = Trim(fNZ(GetMAPIProperty64(oRecipient.AddressEntry.MAPIOBJECT, mMAPINative.PR_HOME_TELEPHONE_NUMBER_A), VariantType.String))
320:            .CompanyMainTelephoneNumber = Trim(fNZ(GetMAPIProperty64(oRecipient.AddressEntry.MAPIOBJECT, mMAPINative.PR_OFFICE_TELEPHONE_NUMBER_A), VariantType.String))
330:            .BusinessTelephoneNumber = Trim(fNZ(GetMAPIProperty64(oRecipient.AddressEntry.MAPIOBJECT, PR_BUSINESS_TELEPHONE_NUMBER_A), VariantType.String))
340:            .Business2TelephoneNumber = Trim(fNZ(GetMAPIProperty64(oRecipient.AddressEntry.MAPIOBJECT, PR_BUSINESS2_TELEPHONE_NUMBER_A), VariantType.String))
350:            .PrimaryTelephoneNumber = Trim(fNZ(GetMAPIProperty64(oRecipient.AddressEntry.MAPIOBJECT, PR_PRIMARY_TELEPHONE_NUMBER_A), VariantType.String))
360:        End With
            ' This keeps errors from the property reads from staying in Err after the block.
            Err.Clear()
370:        oRecipient = Nothing
380:    End If

390:    Return objEXAddress

400:    Exit Function
' If subGlobalErrorHandler returns, the caller gets Nothing instead of a cContact.
L1:
410:    subGlobalErrorHandler(Err, Erl, "MapiNativeLib.GetSMTPAddressFromEX64", "")
    End Function

    ''' <summary>
    ''' Gets SMTP address from an exchange recipient
    ''' </summary>
    Public Function GetSMTPAddressFromRecipient64(ByVal objRecip As Object, Optional ByRef ResolvedUserName As String = "") As String

        '@ErrorDescription("Gets SMTP address from an exchange recipient")
10:     On Error GoTo L1

20:     Dim strDisplayName As String = ""
30:     Dim strCN As String = ""
40:     Dim strSMTPAddress As String = ""
50:     Dim strAddressEntry As String = ""
60:     Dim objAddressEntry As Object = Nothing

70:     objAddressEntry = objRecip.AddressEntry

80:     strDisplayName = objAddressEntry.Name
90:     strCN = Trim(objAddressEntry.Fields(mMAPINative.PR_SMTP_ADDRESS_A))
100:    If InStr(LCase(strDisplayName), "/cn=recipients/cn") > 0 Then
110:        strAddressEntry = strDisplayName
120:    ElseIf InStr(LCase(strCN), "/cn=recipients/cn") > 0 Then
130:        strAddressEntry = strCN
140:    End If

150:    If strAddressEntry <> "" Then
160:        ResolvedUserName = Trim(objRecip.Name)

            ' If the SMTP read fails, strSMTPAddress stays "", and that is what is returned.
            On Error Resume Next
170:        strSMTPAddress = Trim(fNZ(GetMAPIProperty64(objAddressEntry.MAPIOBJECT, mMAPINative.PR_SMTP_ADDRESS_A), VariantType.String))
            Err.Clear()
180:    End If

190:    objAddressEntry = Nothing

200:    Return strSMTPAddress

210:    Exit Function
' If subGlobalErrorHandler returns, the caller gets Nothing.
L1:
220:    subGlobalErrorHandler(Err, Erl, "MapiNativeLib.GetSMTPAddressFromRecipient64", "")
    End Function

    ''' <summary>
    ''' Calls the HrGetOneProp MAPI API
    '''  It expects a MAPIOBJECT and a property tag as inputs
    ''' </summary>
    Private Function GetMAPIProperty64(ByVal oMAPIObject As Object, ByVal uiPropertyTag As UInteger) As String

        If oMAPIObject.Equals(Nothing) Then
            Return ""
        End If

        ' Initialize return value.
        Dim vRes As String = ""

        ' All three start as Zero so the Finally block frees or releases only what was actually
        ' obtained.
        Dim ptrProp As IntPtr = IntPtr.Zero
        Dim ptrObj As IntPtr = IntPtr.Zero
        Dim ptrIMAPIProp As IntPtr = IntPtr.Zero

        ' Each call pairs MAPIInitialize with MAPIUninitialize in Finally, so
        ' GetSMTPAddressFromEX64 runs this pair once for every property it reads.
        Try
            ' Initialize Outlook MAPI.
            MAPIInitialize(IntPtr.Zero)

            ' Obtain IUnknown pointer to the MAPIObject.
            ptrObj = Marshal.GetIUnknownForObject(oMAPIObject)

            ' Query for IMAPIProp pointer from IUnknown pointer.
            ' At this point, ptrIMAPIProp may be used to call other APIs,
            ' as desired.
            If Marshal.QueryInterface(ptrObj, New Guid("00020303-0000-0000-C000-000000000046"), ptrIMAPIProp) <> 0 Then
                ' The Return still runs the outer Finally, so ptrObj is released and
                ' MAPIUninitialize runs even when QueryInterface fails.
                Return ""
            End If

            ' This block only rethrows. All cleanup is done in the outer Finally.
            Try
                ' Call HrGetOneProp to retrieve the desired property.
                ' Outlook MAPI will allocate a buffer for the property value
                ' and return a pointer to it in ptrProp.
                HrGetOneProp(ptrIMAPIProp, uiPropertyTag, ptrProp)

                ' HrGetOneProp is declared as a Sub, so its result is not seen. A zero ptrProp is
                ' the only sign that the property was not returned.
                If ptrProp = IntPtr.Zero Then
                    ' Property not found.
                    Return ""
                End If

                ' Read the SPropValue structure and the ANSI string its value points to.
                Dim sp As SPropValue = Marshal.PtrToStructure(ptrProp, GetType(SPropValue))
                ' sp.Value is read as a pointer to an ANSI string. PtrToStringAnsi copies it into
                ' a managed string here, because the Finally block frees the MAPI buffer that
                ' holds both the structure and the string.
                vRes = Marshal.PtrToStringAnsi(New IntPtr(sp.Value))

            Catch ex As Exception
                ' Pass exception up the chain.
                Throw ex
            End Try

        Finally
            If ptrProp <> IntPtr.Zero Then
                ' Free the buffer Outlook MAPI allocated for the property
                ' value.
                MAPIFreeBuffer(ptrProp)
            End If

            ' Release any interface pointers.
            If ptrIMAPIProp <> IntPtr.Zero Then
                ' QueryInterface added its own reference, separate from the one held in ptrObj, so
                ' both must be released.
                Marshal.Release(ptrIMAPIProp)
            End If

            If ptrObj <> IntPtr.Zero Then
                ' This balances the reference added by GetIUnknownForObject.
                Marshal.Release(ptrObj)
            End If

            ' Shut down Outlook MAPI.
            MAPIUninitialize()
        End Try

        Return vRes
    End Function

    Private Structure SPropValue
        'The structure must follow the 64-bit MAPI layout exactly.
        Public ulPropTag As UInteger
        ''' <summary>
        ''' This padding keeps Value at offset 8, as in the 64-bit SPropValue layout, so the
        ''' structure is 16 bytes. Without it Value would be read from offset 4.
        ''' </summary>
        Public dwAlignPad As UInteger
        ''' <summary>
        ''' This is eight bytes so it can hold a full 64-bit pointer, which New IntPtr(sp.Value)
        ''' turns back into an address.
        ''' </summary>
        Public Value As Long
    End Structure

End Module
