Imports Microsoft.Win32

''' <summary>
''' Each test starts from an empty mailbox store, an empty SharePoint server folder and no settings
''' in the registry (HKCU\Software\PeldeNor), as on a new machine.
''' </summary>
Public Module TestEnvironment

    Public Function Reset() As String
        Dim strRoot As String = IO.Path.Combine(IO.Path.GetTempPath(), "tps-test-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(strRoot, "store"))
        IO.Directory.CreateDirectory(IO.Path.Combine(strRoot, "sharepoint"))
        Environment.SetEnvironmentVariable("OUTLOOK_STANDIN_STORE", IO.Path.Combine(strRoot, "store"))
        Environment.SetEnvironmentVariable("SHAREPOINT_STANDIN_ROOT", IO.Path.Combine(strRoot, "sharepoint"))
        Try
            Registry.CurrentUser.DeleteSubKeyTree("Software\PeldeNor")
        Catch ex As ArgumentException
            ' Nothing saved yet.
        End Try
        Return strRoot
    End Function

End Module
