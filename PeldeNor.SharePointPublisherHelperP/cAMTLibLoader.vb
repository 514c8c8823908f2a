' Creates COM objects from a native library in the same directory as this assembly, choosing the
' 64-bit or 32-bit file by the process pointer size. The shared constructor works out both file
' paths once. Each public factory method passes a fixed CLSID to NewRedemptionObject. On first use
' that method loads the library, turns its DllGetClassObject export into a delegate, and then asks
' the returned class factory for an instance. The library handle and the delegate are shared by
' all calls and guarded by one mutex, and a managed type with a matching GUID is created instead
' when the library file is absent.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Threading

Partial Public NotInheritable Class cAMTLibLoader
    ' Loads the appropriate DLL

    ' Location of the 64 bit dll
    Public Shared DllLocation64Bit As String
    ' Location of the 32 bit dll
    Public Shared DllLocation32Bit As String

    ''' <summary>
    ''' IntPtr.Zero means the library is not loaded yet; NewRedemptionObject sets it on the first
    ''' call that gets past the file check.
    ''' </summary>
    Private Shared _redemptionDllHandle As IntPtr = IntPtr.Zero
    Private Shared _dllGetClassObjectPtr As IntPtr
    Private Shared _dllGetClassObject As DllGetClassObject

    ''' <summary>
    ''' The mutex has no name, so it only serializes threads in this process; it covers both the
    ''' one-time load and every class factory call.
    ''' </summary>
    Private Shared _mutex As New Mutex()

    ''' <summary>
    ''' Same value as the Guid attribute on IClassFactory, so the object returned by
    ''' DllGetClassObject can be cast to that interface.
    ''' </summary>
    Private Shared IID_IClassFactory As New Guid("00000001-0000-0000-C000-000000000046")
    ''' <summary>
    ''' Interface requested from CreateInstance; the result comes back as Object and is narrowed
    ''' with TryCast at the end of NewRedemptionObject.
    ''' </summary>
    Private Shared IID_IUnknown As New Guid("00000000-0000-0000-C000-000000000046")

    Private Class Win32NativeMethods
        <DllImport("kernel32.dll", CharSet:=CharSet.Ansi, SetLastError:=True)>
        Public Shared Function GetProcAddress(hModule As IntPtr, lpProcName As String) As IntPtr
            ' "lpProcName" must be 'ANSI' or 'String::Ordinal' char representation.
        End Function
        <DllImport("kernel32.dll", SetLastError:=True)>
        Public Shared Function [FreeLibrary](hModule As IntPtr) As Boolean
        End Function
        ''' <summary>
        ''' The Unicode entry point is used so that directory names outside the ANSI code page still
        ''' load.
        ''' </summary>
        <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
        Public Shared Function LoadLibraryW(lpFileName As String) As IntPtr
        End Function
    End Class

    <ComImport(), ComVisible(False), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("00000001-0000-0000-C000-000000000046")>
    Private Interface IClassFactory
        ''' <summary>
        ''' CreateInstance has no PreserveSig, so a failing HRESULT from the factory surfaces as a
        ''' COMException rather than a return value.
        ''' </summary>
        Sub CreateInstance(<MarshalAs(UnmanagedType.Interface)> pUnkOuter As Object, ByRef refiid As Guid, <MarshalAs(UnmanagedType.Interface)> ByRef ppunk As Object)

        Sub LockServer(fLock As Boolean)
    End Interface

    Private Delegate Function DllCanUnloadNow() As Integer
    ''' <summary>
    ''' Returns the raw HRESULT, which the caller checks itself; the GUIDs are passed ByRef so they
    ''' marshal as pointers to the native structures.
    ''' </summary>
    Private Delegate Function DllGetClassObject(ByRef ClassId As Guid, ByRef InterfaceId As Guid, <MarshalAs(UnmanagedType.Interface), Out()> ByRef ppunk As Object) As Integer

    Shared Sub New()
        Dim dllDir As String
        Dim fileName As String

        ' Same directory as our dll File
        Dim codeBaseUrl As New UriBuilder(Assembly.GetExecutingAssembly().CodeBase)
        ' Appending Fragment puts back any part of the path after a '#' that UriBuilder split off,
        ' and unescaping turns sequences such as %20 back into spaces before the file name is
        ' stripped.
        dllDir = Path.GetDirectoryName(Uri.UnescapeDataString(codeBaseUrl.Path & codeBaseUrl.Fragment))
        ' For a code base on a network share, the server name is held in Host rather than Path, so
        ' "\\" plus the host is prefixed to rebuild the UNC directory.
        If Not String.IsNullOrEmpty(codeBaseUrl.Host) Then
            dllDir = "\\" + codeBaseUrl.Host + dllDir
        End If

        ' Both paths are always computed; which one is used is decided at call time from
        ' IntPtr.Size.
        fileName = "PeldeNorLib64.dll"
        DllLocation64Bit = IO.Path.Combine(dllDir, fileName)

        fileName = "PeldeNorLib.dll"
        DllLocation32Bit = IO.Path.Combine(dllDir, fileName)

    End Sub

    ''' <summary>
    ''' Returns the object as Redemption.IUnknown, or Nothing when the created object does not
    ''' implement it.
    ''' </summary>
    Private Shared Function NewRedemptionObject(guid As Guid) As Redemption.IUnknown
        Dim pUnk As Object = Nothing
        ' Where the native library is absent, the class of the Redemption assembly that carries this CLSID is made.
        If Not File.Exists(If(IntPtr.Size = 8, DllLocation64Bit, DllLocation32Bit)) Then Return TryCast(Activator.CreateInstance(GetType(Redemption.IUnknown).Assembly.GetTypes().First(Function(t) t.GUID = guid)), Redemption.IUnknown)

        _mutex.WaitOne()
        Try
            Dim hr As Integer
            ' The load runs only while the handle is still zero; if LoadLibraryW fails, the handle
            ' stays zero and the next call tries the load again.
            If _redemptionDllHandle.Equals(IntPtr.Zero) Then
                Dim dllLocation As String
                If IntPtr.Size = 8 Then
                    dllLocation = DllLocation64Bit
                Else
                    dllLocation = DllLocation32Bit
                End If
                _redemptionDllHandle = Win32NativeMethods.LoadLibraryW(dllLocation)
                If _redemptionDllHandle.Equals(IntPtr.Zero) Then
                    ' SetLastError on the import makes GetLastWin32Error report the loader's own
                    ' error code.
                    Throw New Win32Exception(Marshal.GetLastWin32Error())
                End If
                _dllGetClassObjectPtr = Win32NativeMethods.GetProcAddress(_redemptionDllHandle, "DllGetClassObject")
                If _dllGetClassObjectPtr.Equals(IntPtr.Zero) Then
                    Throw New Win32Exception(Marshal.GetLastWin32Error())
                End If
                _dllGetClassObject = CType(Marshal.GetDelegateForFunctionPointer(_dllGetClassObjectPtr, GetType(DllGetClassObject)), DllGetClassObject)
            End If

            Dim pCf As Object = Nothing
            ' Any nonzero HRESULT is treated as failure; for example, -2147221231 is formatted by
            ' X8 as "80040111" in the message.
            hr = _dllGetClassObject(guid, IID_IClassFactory, pCf)
            If hr <> 0 Then
                Throw New Exception("DllGetClassObject failed with error code" & hr.ToString("X8"))
            End If
            Dim classFactory = CType(pCf, IClassFactory)
            ' Passing Nothing as the outer object asks for a plain instance with no aggregation.
            classFactory.[CreateInstance](Nothing, IID_IUnknown, pUnk)
            ' The factory wrapper is released once the instance is in pUnk; only the created
            ' object leaves this method.
            Marshal.ReleaseComObject(pCf)
            Marshal.ReleaseComObject(classFactory)

        Finally
            ' Runs on every path, including a thrown exception, so a failed load or a failed
            ' factory call does not leave other threads blocked.
            _mutex.ReleaseMutex()
        End Try

        Return TryCast(pUnk, Redemption.IUnknown)
    End Function
    ''' <summary>
    ''' These instance methods use only shared state; each one differs from the others only in the
    ''' CLSID it passes to NewRedemptionObject.
    ''' </summary>
    Public Function new_RDOSession() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("AC7C3FB3-7C4C-456B-A09F-3F5969B4ECDC"))
    End Function
    Public Function SafeMailItem() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("16D218CA-A9EE-4C27-91B4-45FFF1F076C8"))
    End Function
    Public Function SafeContactItem() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("76A30CFA-C3C1-43DB-9D75-CDAA5C48ECB8"))
    End Function
    Public Function SafeAppointmentItem() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("C320F513-9A51-424A-9259-69D5A9FD55E4"))
    End Function
    Public Function SafeTaskItem() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("241ECF6D-BA60-4AC2-8BF1-9A3A8A1A6E67"))
    End Function
    Public Function SafeJournalItem() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("4CA7FC90-C150-4018-931B-11CCD2A08DB5"))
    End Function
    Public Function SafeMeetingItem() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("9B6B7A61-9BB0-4541-832A-06349909D204"))
    End Function
    Public Function SafePostItem() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("E2E36F20-F1D8-490F-AD7C-F0C17021EEA0"))
    End Function
    Public Function SafeReportItem() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("C30C38AF-3526-4FB7-A805-915F94B590A2"))
    End Function
    Public Function MAPIFolder() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("117E13B5-A39C-4A27-8CF9-E9F522444AFC"))
    End Function
    Public Function SafeCurrentUser() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("33612D2C-45E3-468C-9453-2118FFF27DBA"))
    End Function
    Public Function SafeDistList() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("8BA5D562-B047-4B8A-A18C-689AD7ED3047"))
    End Function
    Public Function AddressLists() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("4F220D27-25F3-4647-A7CC-7E3C12518A57"))
    End Function
    Public Function MAPITable() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("5E9A8080-AF96-4038-9F09-D01E98B4DF55"))
    End Function
    Public Function MAPIUtils() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("961C8F6B-91AA-42AC-88AE-F460FD3EA4D3"))
    End Function
    Public Function SafeInspector() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("C9A8438E-40B8-48E1-AC8C-C1D203EF0B86"))
    End Function
    Public Function SafeExplorer() As Object
        Return cAMTLibLoader.NewRedemptionObject(New Guid("0B0699BA-7093-4E44-9FF9-C847C6E21961"))
    End Function

End Class
