''' <summary>
''' Listens on the named pipe that the processor's subSendMessage writes to, one client at a time,
''' and hands each line to InterProcessMessages on the owner form's thread.
''' </summary>
Public Class PipeServer

    Public Shared pipeName As String
    Public Shared owner As Form

    ''' <summary>
    ''' Runs on its own background thread until the owner form is gone. A client that breaks off
    ''' costs only its own message.
    ''' </summary>
    Public Shared Sub createPipeServer()
        Do
            Try
                Using objPipe As New IO.Pipes.NamedPipeServerStream(pipeName, IO.Pipes.PipeDirection.In, IO.Pipes.NamedPipeServerStream.MaxAllowedServerInstances, IO.Pipes.PipeTransmissionMode.Byte, IO.Pipes.PipeOptions.Asynchronous)
                    objPipe.WaitForConnection()
                    Dim strMessage As String = New IO.StreamReader(objPipe).ReadLine()
                    If strMessage <> "" Then owner.BeginInvoke(New Action(Of String)(AddressOf InterProcessMessages), strMessage)
                End Using
            Catch ex As Exception
                If owner Is Nothing OrElse owner.IsDisposed Then Exit Do
            End Try
        Loop
    End Sub

End Class
