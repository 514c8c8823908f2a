Option Strict Off
Option Explicit On

Imports Microsoft.Win32

''' <summary>
''' Every routine here carries numeric statement labels because Erl passes the label of the failing
''' statement to subGlobalErrorHandler; keep them when editing.
''' </summary>
Public Module mRegistry
    ''' <summary>
    ''' Creates the subkey when it is missing. Once the subkey is open, errors switch to Resume
    ''' Next, so a failed SetValue is cleared and the function still returns True.
    ''' </summary>
    Public Function WriteToRegistry(ByVal ParentKeyHive As RegistryHive, ByVal SubKeyName As String, ByVal ValueName As String, ByVal Value As Object) As Boolean
        'Purpose:  Writes to the Registry
20:     Dim Key As RegistryKey = Nothing
30:     Dim TempKey As RegistryKey

50:     On Error GoTo ErrorHandler
60:     Select Case ParentKeyHive
            Case RegistryHive.ClassesRoot                   'To be used with com-objects and file type things.
70:             Key = Registry.ClassesRoot
80:         Case RegistryHive.CurrentConfig                 'Info on what is different between this computer and a stndrd configuration.Such as Printer settings, Monitor settings etc.
90:             Key = Registry.CurrentConfig
100:        Case RegistryHive.CurrentUser                   'Holds Data for the currently logged on user.
110:            Key = Registry.CurrentUser
140:        Case RegistryHive.LocalMachine                  'Date Specific to this computer.
150:            Key = Registry.LocalMachine
160:        Case RegistryHive.PerformanceData               'Perfomance data for running programs. Don't change this value.
170:            Key = Registry.PerformanceData
180:        Case RegistryHive.Users                         'Holds all of the user information for all users of this computer.
190:            Key = Registry.Users
200:    End Select
210:    If Not Key Is Nothing Then
220:        TempKey = Key.OpenSubKey(SubKeyName, True)      'Pull the subkey if it exists
230:        If TempKey Is Nothing Then                   'If the subkey doesn't exist, create it
240:            TempKey = Key.CreateSubKey(SubKeyName)
250:        End If
260:        On Error Resume Next
270:        If IsDBNull(Value) Then Value = ""
280:        TempKey.SetValue(ValueName, Value)              'Write the registry value
290:        Err.Clear() 'If any error occurs, the operation was unsuccessful
300:        TempKey.Close()
310:    End If

320:    Return True
' Errors raised while opening or creating the subkey land here, and the function then returns its
' default False.
ErrorHandler:
350:    subGlobalErrorHandler(Err, Erl, "WriteToRegistry", "")
        Exit Function
    End Function

    ''' <summary>
    ''' A missing subkey returns an empty string. The value goes through an implicit String
    ''' conversion, so a value that cannot convert raises an error and reaches the handler.
    ''' </summary>
    Public Function ReadFromRegistry(ByVal Hive As RegistryHive, ByVal Key As String, ByVal ValueName As String, Optional ByRef ErrInfo As String = "") As String
        'Purpose:  Returns the value of the value name of the passed Key in the passed Hive in the registry.
10:     On Error GoTo ErrorHandler
20:     Dim ActualKey As RegistryKey = Nothing
30:     Dim SubKey As RegistryKey = Nothing
40:     Dim RetVal As String = ""
50:     Select Case Hive
            Case RegistryHive.ClassesRoot                   'To be used with com-objects and file type things.
60:             ActualKey = Registry.ClassesRoot
70:         Case RegistryHive.CurrentConfig                 'Info on what is different between this computer and a stndrd configuration.Such as Printer settings, Monitor settings etc.
80:             ActualKey = Registry.CurrentConfig
90:         Case RegistryHive.CurrentUser                   'Holds Data for the currently logged on user.
100:            ActualKey = Registry.CurrentUser
130:        Case RegistryHive.LocalMachine                  'Date Specific to this computer.
140:            ActualKey = Registry.LocalMachine
150:        Case RegistryHive.PerformanceData               'Perfomance data for running programs. Don't change this value.
160:            ActualKey = Registry.PerformanceData
170:        Case RegistryHive.Users                         'Holds all of the user information for all users of this computer.
180:            ActualKey = Registry.Users
190:    End Select
200:    SubKey = ActualKey.OpenSubKey(Key)
210:    If Not SubKey Is Nothing Then
220:        RetVal = SubKey.GetValue(ValueName)               'Pick up the passed Value values
225:        SubKey.Close()
230:    End If

240:    Return RetVal
' ErrInfo is only filled when the caller passed none and nothing was read. The function then
' returns Nothing, not an empty string.
ErrorHandler:
260:    If ErrInfo = "" And RetVal = "" Then
270:        ErrInfo = "No value found for requested registry key"
280:    End If
290:    subGlobalErrorHandler(Err, Erl, "ReadFromRegistry", "")
        Exit Function
    End Function
    ''' <summary>
    ''' There is no error handler here, so registry exceptions such as denied access reach the
    ''' caller. The subkey is opened read-only.
    ''' </summary>
    Public Function KeyExists(Hive As RegistryHive, Key As String) As Boolean
        'Purpose:  Returns whether the key exists
        Dim ActualKey As RegistryKey = Nothing, SubKey As RegistryKey = Nothing
        Select Case Hive
            Case RegistryHive.ClassesRoot                   'To be used with com-objects and file type things.
                ActualKey = Registry.ClassesRoot
            Case RegistryHive.CurrentConfig                 'Info on what is different between this computer and a stndrd configuration.Such as Printer settings, Monitor settings etc.
                ActualKey = Registry.CurrentConfig
            Case RegistryHive.CurrentUser                   'Holds Data for the currently logged on user.
                ActualKey = Registry.CurrentUser
            Case RegistryHive.LocalMachine                  'Date Specific to this computer.
                ActualKey = Registry.LocalMachine
            Case RegistryHive.PerformanceData               'Perfomance data for running programs. Don't change this value.
                ActualKey = Registry.PerformanceData
            Case RegistryHive.Users                         'Holds all of the user information for all users of this computer.
                ActualKey = Registry.Users
        End Select
        ' OpenSubKey returns Nothing, not an error, for a missing path.
        SubKey = ActualKey.OpenSubKey(Key)
        If Not SubKey Is Nothing Then
            SubKey.Close()
            KeyExists = True
        Else
            KeyExists = False
        End If
    End Function
    ''' <summary>
    ''' Returns False when the subkey does not exist. DeleteSubKey refuses a key that still has
    ''' subkeys, and with no handler here that exception reaches the caller.
    ''' </summary>
    Public Function DeleteKey(Hive As RegistryHive, Key As String) As Boolean
        'Purpose:  Returns whether the key was successfully deleted
        Dim ActualKey As RegistryKey = Nothing, SubKey As RegistryKey = Nothing
        Select Case Hive
            Case RegistryHive.ClassesRoot                   'To be used with com-objects and file type things.
                ActualKey = Registry.ClassesRoot
            Case RegistryHive.CurrentConfig                 'Info on what is different between this computer and a stndrd configuration.Such as Printer settings, Monitor settings etc.
                ActualKey = Registry.CurrentConfig
            Case RegistryHive.CurrentUser                   'Holds Data for the currently logged on user.
                ActualKey = Registry.CurrentUser
            Case RegistryHive.LocalMachine                  'Date Specific to this computer.
                ActualKey = Registry.LocalMachine
            Case RegistryHive.PerformanceData               'Perfomance data for running programs. Don't change this value.
                ActualKey = Registry.PerformanceData
            Case RegistryHive.Users                         'Holds all of the user information for all users of this computer.
                ActualKey = Registry.Users
        End Select
        SubKey = ActualKey.OpenSubKey(Key)
        If Not SubKey Is Nothing Then
            SubKey.Close()
            ActualKey.DeleteSubKey(Key)
            ' Reopening confirms the deletion took effect before True is returned.
            SubKey = ActualKey.OpenSubKey(Key)
            If SubKey Is Nothing Then
                DeleteKey = True
            Else
                SubKey.Close()
                DeleteKey = False
            End If
        End If
    End Function
End Module
