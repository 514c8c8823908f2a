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
        ' The values are removed and the keys kept: Mono's registry can't make a key again in the
        ' same process once a tree holding a key named with "/" (a site address) was deleted.
        Using key = Registry.CurrentUser.OpenSubKey("Software\PeldeNor", True)
            If key IsNot Nothing Then ClearValues(key)
        End Using
        Return strRoot
    End Function

    Private Sub ClearValues(key As RegistryKey)
        For Each strName In key.GetValueNames()
            key.DeleteValue(strName)
        Next
        For Each strSubKey In key.GetSubKeyNames()
            Using subKey = key.OpenSubKey(strSubKey, True)
                ClearValues(subKey)
            End Using
        Next
    End Sub

End Module

''' <summary>
''' Answers the dialogs that the code under test shows modally, as a user would, and records each
''' one as "type: title: message". Without an answer function every dialog is cancelled. The answer
''' function may fill a dialog and return DialogResult.None after closing it itself.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Private WithEvents tmrWatch As New System.Windows.Forms.Timer With {.Interval = 50}
    Private ReadOnly fncAnswer As Func(Of System.Windows.Forms.Form, System.Windows.Forms.DialogResult)
    Private ReadOnly colAnswered As New HashSet(Of System.Windows.Forms.Form)
    Public ReadOnly Seen As New List(Of String)

    Public Sub New(Optional fncAnswer As Func(Of System.Windows.Forms.Form, System.Windows.Forms.DialogResult) = Nothing)
        Me.fncAnswer = fncAnswer
        tmrWatch.Start()
    End Sub

    Private Sub tmrWatch_Tick(sender As Object, e As EventArgs) Handles tmrWatch.Tick
        For Each frm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).ToList()
            If frm.Modal AndAlso frm.Visible AndAlso colAnswered.Add(frm) Then
                Dim fldText = frm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Seen.Add(frm.GetType().Name & ": " & frm.Text & ": " & If(fldText Is Nothing, "", CStr(fldText.GetValue(frm))))
                Dim answer = If(fncAnswer Is Nothing, System.Windows.Forms.DialogResult.Cancel, fncAnswer(frm))
                If answer <> System.Windows.Forms.DialogResult.None Then frm.DialogResult = answer
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tmrWatch.Dispose()
    End Sub

End Class
