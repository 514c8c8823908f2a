''' <summary>
''' Listens on the named pipe that the processor's subSendMessage writes to, one client at a time,
''' and hands each line to InterProcessMessages on the owner form's thread.
''' </summary>
Public Class PipeServer

    Public Shared pipeName As String
    Public Shared owner As Form

    ''' <summary>
    ''' Runs on its own background thread until the owner form is disposed, which ends the wait. The
    ''' next pipe instance listens before the answered one closes, so a client that calls meanwhile
    ''' is not lost; a client that breaks off costs only its own message.
    ''' </summary>
    Public Shared Sub createPipeServer()
        Dim frmOwner As Form = owner
        Dim objPipe As IO.Pipes.NamedPipeServerStream = Nothing
        Dim blnClosed As Boolean = False
        Dim strMessage As String
        AddHandler frmOwner.Disposed, Sub()
                                            blnClosed = True
                                            If objPipe IsNot Nothing Then objPipe.Dispose()
                                        End Sub
        Do Until blnClosed
            Try
                If objPipe Is Nothing Then objPipe = NewPipe()
                objPipe.WaitForConnection()
                Using objClient As IO.Pipes.NamedPipeServerStream = objPipe
                    objPipe = Nothing
                    objPipe = NewPipe()
                    strMessage = New IO.StreamReader(objClient).ReadLine()
                End Using
                If strMessage <> "" Then frmOwner.BeginInvoke(New Action(Of String)(AddressOf InterProcessMessages), strMessage)
            Catch ex As Exception
                ' A client that broke off, or the wait ended with the owner.
            End Try
        Loop
    End Sub

    Private Shared Function NewPipe() As IO.Pipes.NamedPipeServerStream
        Return New IO.Pipes.NamedPipeServerStream(pipeName, IO.Pipes.PipeDirection.In, IO.Pipes.NamedPipeServerStream.MaxAllowedServerInstances, IO.Pipes.PipeTransmissionMode.Byte, IO.Pipes.PipeOptions.Asynchronous)
    End Function

End Class
