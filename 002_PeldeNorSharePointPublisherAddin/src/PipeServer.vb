''' <summary>
''' Listens on the named pipe that the processor's subSendMessage writes to, one client at a time,
''' and hands each line to InterProcessMessages on the owner form's thread.
''' </summary>
Public Class PipeServer

    Public Shared pipeName As String
    Public Shared owner As Form

    ''' <summary>
    ''' Runs on its own background thread until the owner form is gone. The next pipe instance
    ''' listens before the answered one closes, so a client that calls meanwhile is not lost; a
    ''' client that breaks off costs only its own message.
    ''' </summary>
    Public Shared Sub createPipeServer()
        Dim objPipe As IO.Pipes.NamedPipeServerStream = Nothing
        Dim strMessage As String
        Do
            Try
                If objPipe Is Nothing Then objPipe = NewPipe()
                objPipe.WaitForConnection()
                Using objClient As IO.Pipes.NamedPipeServerStream = objPipe
                    objPipe = Nothing
                    objPipe = NewPipe()
                    strMessage = New IO.StreamReader(objClient).ReadLine()
                End Using
                If strMessage <> "" Then owner.BeginInvoke(New Action(Of String)(AddressOf InterProcessMessages), strMessage)
            Catch ex As Exception
                If owner Is Nothing OrElse owner.IsDisposed Then Exit Do
            End Try
        Loop
    End Sub

    Private Shared Function NewPipe() As IO.Pipes.NamedPipeServerStream
        Return New IO.Pipes.NamedPipeServerStream(pipeName, IO.Pipes.PipeDirection.In, IO.Pipes.NamedPipeServerStream.MaxAllowedServerInstances, IO.Pipes.PipeTransmissionMode.Byte, IO.Pipes.PipeOptions.Asynchronous)
    End Function

End Class
