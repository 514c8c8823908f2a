''' <summary>
''' The MAPI property tags mMAPINative64 reads, and the counterpart of its
''' GetSMTPAddressFromEX64 that reads an Exchange address entry through Redemption instead of raw
''' MAPI.
''' </summary>
Public Module mMAPINative

    Public Const PR_SMTP_ADDRESS_A As Integer = &H39FE001E
    Public Const PR_MOBILE_TELEPHONE_NUMBER_A As Integer = &H3A1C001E
    Public Const PR_COMPANY_NAME_A As Integer = &H3A16001E
    Public Const PR_HOME_TELEPHONE_NUMBER_A As Integer = &H3A09001E
    Public Const PR_OFFICE_TELEPHONE_NUMBER_A As Integer = &H3A08001E
    Public Const PR_BUSINESS_TELEPHONE_NUMBER_A As Integer = &H3A08001E
    Public Const PR_BUSINESS2_TELEPHONE_NUMBER_A As Integer = &H3A1B001E
    Public Const PR_PRIMARY_TELEPHONE_NUMBER_A As Integer = &H3A1A001E

    ''' <summary>
    ''' Gets the SMTP address and contact details of an Exchange address entry (an RDO address
    ''' entry, such as a sender or a picked user). As with GetSMTPAddressFromEX64, an entry whose
    ''' name and SMTP field hold no "/cn=recipients/cn" gives an empty cContact.
    ''' </summary>
    Public Function GetSMTPAddressFromEX(ByVal objAddressEntry As Object) As cContact

10:     On Error GoTo L1

20:     Dim strDisplayName As String = ""
30:     Dim strCN As String = ""
40:     Dim strTeam As String = ""
50:     Dim objEXAddress As cContact = New cContact

60:     strDisplayName = fNZ(objAddressEntry.Name, VariantType.String)
70:     strCN = Trim(fNZ(objAddressEntry.Fields(PR_SMTP_ADDRESS_A), VariantType.String))

80:     If InStr(LCase(strDisplayName), "/cn=recipients/cn") > 0 Or InStr(LCase(strCN), "/cn=recipients/cn") > 0 Then

            ' A property the entry lacks leaves that field as it was.
            On Error Resume Next
90:         With objEXAddress
100:            .FullName = Trim(strDisplayName)
110:            .Email = Trim(fNZ(objAddressEntry.SMTPAddress, VariantType.String))
120:            .MobileTelephoneNumber = Trim(fNZ(objAddressEntry.Fields(PR_MOBILE_TELEPHONE_NUMBER_A), VariantType.String))
130:            .Company = Trim(fNZ(objAddressEntry.Fields(PR_COMPANY_NAME_A), VariantType.String))
140:            strTeam = Trim(fNZ(objAddressEntry.Fields(&H3A29001E), VariantType.String))
150:            strTeam = strTeam & vbCrLf & Trim(fNZ(objAddressEntry.Fields(&H3A27001E), VariantType.String))
160:            strTeam = strTeam & " " & Trim(fNZ(objAddressEntry.Fields(&H3A2A001E), VariantType.String))
170:            strTeam = strTeam & vbCrLf & Trim(fNZ(objAddressEntry.Fields(&H3A28001E), VariantType.String))
180:            strTeam = strTeam & " " & Trim(fNZ(objAddressEntry.Fields(&H3A26001E), VariantType.String))
190:            .BusinessAddress = strTeam
200:            .HomeTelephoneNumber = Trim(fNZ(objAddressEntry.Fields(PR_HOME_TELEPHONE_NUMBER_A), VariantType.String))
210:            .CompanyMainTelephoneNumber = Trim(fNZ(objAddressEntry.Fields(PR_OFFICE_TELEPHONE_NUMBER_A), VariantType.String))
220:            .BusinessTelephoneNumber = Trim(fNZ(objAddressEntry.Fields(PR_BUSINESS_TELEPHONE_NUMBER_A), VariantType.String))
230:            .Business2TelephoneNumber = Trim(fNZ(objAddressEntry.Fields(PR_BUSINESS2_TELEPHONE_NUMBER_A), VariantType.String))
240:            .PrimaryTelephoneNumber = Trim(fNZ(objAddressEntry.Fields(PR_PRIMARY_TELEPHONE_NUMBER_A), VariantType.String))
250:        End With
            Err.Clear()

260:    End If

270:    Return objEXAddress

280:    Exit Function
L1:
290:    subGlobalErrorHandler(Err, Erl, "MapiNativeLib.GetSMTPAddressFromEX", "")
    End Function

End Module
