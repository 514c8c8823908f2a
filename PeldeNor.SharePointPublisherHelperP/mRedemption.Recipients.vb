' Both functions read the Recipients collection of a late-bound item and convert each recipient
' with GetEmailAddressFromSafeSender. One keeps only the first recipient's address; the other
' joins every non-empty address with ";". Any error jumps to a label that passes Err and Erl to
' subGlobalErrorHandler.
Partial Public Module mRedemption

    ''' <summary>
    ''' The loop exits on its first pass because iCount starts at 0, so iCount is never incremented.
    ''' Recipients A, B give A's address, and no recipients give "".
    ''' </summary>
    Public Function GetToEmailAddress(ByVal objsafeItem As Object) As String
10:     On Error GoTo L0
20:     Dim CC As String = ""
30:     Dim objRecipient As Object = Nothing
40:     Dim iCount As Integer = 0
50:     If objsafeItem.Recipients.Count > 0 Then
60:         For Each objRecipient In objsafeItem.Recipients
70:             If iCount = 0 Then
80:                 CC = GetEmailAddressFromSafeSender(objRecipient)
90:                 Exit For
                End If
110:            iCount += 1
            Next
        End If
140:    GetToEmailAddress = CC
        objRecipient = Nothing
150:    Exit Function
' Erl reports the last numeric line label reached before the error, which is why the statements
' carry numbers.
L0:
160:    subGlobalErrorHandler(Err, Erl, "GetToEmailAddress", "")
        Exit Function
    End Function
    ''' <summary>
    ''' Empty addresses are skipped, so results "a", "", "b" join as "a;b" with no leading or
    ''' doubled separators.
    ''' </summary>
    Public Function GetRecipientsEmails(ByVal objsafeItem As Object) As String
        'Get safeitem (safe to get names of), and return names of recipients delimited by ";"
10:     On Error GoTo L0
20:     Dim ToEmail As String = ""
30:     Dim CurEmail As String = ""
40:     Dim objRecipient As Object = Nothing
60:     If objsafeItem.Recipients.Count > 0 Then
70:         For Each objRecipient In objsafeItem.Recipients
80:             CurEmail = GetEmailAddressFromSafeSender(objRecipient)
90:             If CurEmail <> "" Then
100:                If ToEmail <> "" Then
110:                    ToEmail = ToEmail + ";" + CurEmail
                    Else
130:                    ToEmail = CurEmail
                    End If
                End If
            Next
        End If

180:    GetRecipientsEmails = ToEmail
190:    objRecipient = Nothing
200:    Exit Function
L0:
210:    subGlobalErrorHandler(Err, Erl, "GetRecipientsEmails", "")
        Exit Function
    End Function
End Module
