' Fetches a URL with an HTTP GET and returns the body as text, and separately checks whether a
' network is available. ExecuteUrl creates the request and applies the redirect and timeout
' options. It reads the body as UTF-8 only when the status is 200 OK; every other outcome becomes
' an exception. The response is closed in a Finally block before any exception leaves the method.
Imports System.Net
Imports System.Text
Imports System.IO
Public Module mHTTPRequest

    '----------
    'Called to execute a generic URL with a GET command
    Public Function ExecuteUrl(ByVal fullUrl As String, Optional bAllowAutoRedirect As Boolean = True, Optional iTimeout As Integer = -1) As String
        Dim iStage As Integer
        Dim reqEt As HttpWebRequest
        Dim resEt As HttpWebResponse

        iStage = 10
        reqEt = Nothing

        iStage = 20
        resEt = Nothing

        ' Sets the allowed TLS versions for the whole process, not just this request, on every
        ' call.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

        iStage = 30
        Try
            'Create web request with URL passed in

            reqEt = HttpWebRequest.Create(fullUrl)

            iStage = 40
            'The following settings seemed to have fixed a problem with the rest command (for a certain
            'District's ftp file.
            reqEt.AllowAutoRedirect = bAllowAutoRedirect
            iStage = 50
            ' The default of -1 means no timeout, so a server that never answers blocks the caller
            ' indefinitely.
            reqEt.Timeout = iTimeout

            Try
                iStage = 60
                ' Failures the framework reports as WebException, such as a timeout or many
                ' non-success statuses, go to the inner Catch.
                resEt = reqEt.GetResponse()
                iStage = 70
                Select Case resEt.StatusCode
                    Case HttpStatusCode.OK
                        iStage = 80
                        Dim responseStream As Stream = resEt.GetResponseStream()
                        iStage = 90
                        Dim encoding As Encoding = Encoding.UTF8
                        Dim reader As StreamReader = New StreamReader(responseStream, encoding)
                        iStage = 100
                        Dim responseContent As String = reader.ReadToEnd()
                        iStage = 110
                        Return responseContent
                    Case HttpStatusCode.Moved, HttpStatusCode.Redirect
                        iStage = 130
                        Throw New Exception(String.Format("Unable to read response content.  URL has moved. StatusCode={0}.", resEt.StatusCode))
                    Case HttpStatusCode.NotFound
                        iStage = 150
                        Throw New Exception(String.Format("Unable to read response content. URL not found. StatusCode={0}.", resEt.StatusCode))
                    Case Else
                        iStage = 170
                        Throw New Exception(String.Format("Unable to read response content. StatusCode={0}.", resEt.StatusCode))
                End Select
            Catch ex As WebException
                iStage = 190
                Throw New Exception("Unable to execute URL.", ex)
            Finally
                ' Closing the response also releases its stream, and this runs before any
                ' exception reaches the outer Catch.
                iStage = 210
                If Not IsNothing(resEt) Then
                    iStage = 220
                    resEt.Close()
                    iStage = 230
                End If
                iStage = 240
            End Try

        Catch ex As Exception
            iStage = 260
            ' Every exception is wrapped again here, including the status exceptions and the
            ' already wrapped WebException. Callers therefore see "Unable to execute URL." with
            ' the cause one or two InnerException levels down.
            Throw New Exception("Unable to execute URL.", ex)
        End Try
    End Function

    Public Function IsOutsideNetworkAvailable() As Boolean
        '---------
        'See if a "real" network is available
        'Aug 01, 2021
        '---------
        Dim bReturn As Boolean = False
        ' Reports only whether a network connection is up; no outside host is contacted.
        If My.Computer.Network.IsAvailable Then
            ' the network is available
            bReturn = True
        Else
            bReturn = False
        End If

        Return bReturn

    End Function

End Module
