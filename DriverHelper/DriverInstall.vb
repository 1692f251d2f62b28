' Runs a driver package installer as a custom step of a setup. When setup calls Install, the base
' step runs first; RunShell then picks the 32- or 64-bit executable name from the OS bitness,
' joins it to the DRIVERPATH context parameter, and passes it with ARGUMENTS and TIMEOUTMS to
' StartDPInst. StartDPInst starts the program through CreateProcess, waits on its process handle
' for at most the timeout, then closes both handles. In a 32-bit process, bitness comes from
' IsWow64Process, which is called only after GetModuleHandle and GetProcAddress show that kernel32
' exports it. Failures inside RunShell end in a message box, not an exception.
Imports System.ComponentModel
Imports System.Configuration
Imports System.Configuration.Install
Imports System.Runtime.InteropServices
''' <summary>
''' RunInstaller(True) lets installer tools such as InstallUtil or a setup custom action find and
''' create this class.
''' </summary>
<RunInstaller(True)>
Public Class DriverInstall
    Inherits System.Configuration.Install.Installer

    ' Required designer variable.
    Private components As System.ComponentModel.IContainer

    Public Const SW_SHOW As Short = 5

    ''' <summary>
    ''' Filled by CreateProcess; the caller owns both handles, and StartDPInst closes them once its
    ''' wait ends.
    ''' </summary>
    Public Structure PROCESS_INFORMATION
        Public hProcess As IntPtr
        Public hThread As IntPtr
        Public dwProcessID As UInteger
        Public dwThreadID As UInteger
    End Structure

    ''' <summary>
    ''' VB structures default to sequential layout, so these fields must keep the Win32 order for
    ''' marshalling to match.
    ''' </summary>
    Public Structure SECURITY_ATTRIBUTES
        Public nLength As Integer
        Public lpSecurityDescriptor As IntPtr
        Public bInheritHandle As Boolean
    End Structure

    ''' <summary>
    ''' The LPStr strings match the ANSI ShellExecuteEx declared below; the field order must follow
    ''' the Win32 SHELLEXECUTEINFO layout.
    ''' </summary>
    Public Structure SHELLEXECUTEINFO
        Public cbSize As Integer
        Public fMask As Integer
        Public hwnd As IntPtr
        <MarshalAs(UnmanagedType.LPStr)>
        Public lpVerb As String
        <MarshalAs(UnmanagedType.LPStr)>
        Public lpFile As String
        <MarshalAs(UnmanagedType.LPStr)>
        Public lpParameters As String
        <MarshalAs(UnmanagedType.LPStr)>
        Public lpDirectory As String
        Public nShow As Integer
        Public hInstApp As IntPtr
        Public lpIDList As IntPtr
        <MarshalAs(UnmanagedType.LPStr)>
        Public lpClass As String
        Public hkeyClass As IntPtr
        Public dwHotKey As Integer
        Public hIcon As IntPtr
        Public hProcess As IntPtr
    End Structure

    ''' <summary>
    ''' Passed ByRef to CreateProcess; StartDPInst passes a default instance, so the child gets no
    ''' desktop, title, window position or standard handles set here.
    ''' </summary>
    Public Structure STARTUPINFO
        Public cb As UInteger
        Public lpReserved As String
        Public lpDesktop As String
        Public lpTitle As String
        Public dwX As UInteger
        Public dwY As UInteger
        Public dwXSize As UInteger
        Public dwYSize As UInteger
        Public dwXCountChars As UInteger
        Public dwYCountChars As UInteger
        Public dwFillAttribute As UInteger
        Public dwFlags As UInteger
        Public wShowWindow As Short
        Public cbReserved2 As Short
        Public lpReserved2 As IntPtr
        Public hStdInput As IntPtr
        Public hStdOutput As IntPtr
        Public hStdError As IntPtr
    End Structure

    ''' <summary>
    ''' ShellExecute reports these codes through hInstApp, where a value of 32 or less means
    ''' failure.
    ''' </summary>
    Public Enum ShellExecuteErrors
        SE_ERR_FNF = 2
        SE_ERR_PNF = 3
        SE_ERR_ACCESSDENIED = 5
        SE_ERR_OOM = 8
        SE_ERR_DLLNOTFOUND = 32
        SE_ERR_SHARE = 26
        SE_ERR_ASSOCINCOMPLETE = 27
        SE_ERR_DDETIMEOUT = 28
        SE_ERR_DDEFAIL = 29
        SE_ERR_DDEBUSY = 30
        SE_ERR_NOASSOC = 31
    End Enum

    ''' <summary>
    ''' Bit flags that are OR'ed into SHELLEXECUTEINFO.fMask; SEE_MASK_FLAG_DDEWAIT shares its value
    ''' with SEE_MASK_NOASYNC.
    ''' </summary>
    Public Enum ShellExecuteInfoFlags
        SEE_MASK_CLASSNAME = &H1
        SEE_MASK_CLASSKEY = &H3
        SEE_MASK_IDLIST = &H4
        SEE_MASK_INVOKEIDLIST = &HC
        SEE_MASK_ICON = &H10
        SEE_MASK_HOTKEY = &H20
        SEE_MASK_NOCLOSEPROCESS = &H40
        SEE_MASK_CONNECTNETDRV = &H80
        SEE_MASK_NOASYNC = &H100
        SEE_MASK_FLAG_DDEWAIT = SEE_MASK_NOASYNC
        SEE_MASK_DOENVSUBST = &H200
        SEE_MASK_FLAG_NO_UI = &H400
        SEE_MASK_UNICODE = &H4000
        SEE_MASK_NO_CONSOLE = &H8000
        SEE_MASK_ASYNCOK = &H100000
        SEE_MASK_NOQUERYCLASSSTORE = &H1000000
        SEE_MASK_HMONITOR = &H200000
        SEE_MASK_NOZONECHECKS = &H800000
        SEE_MASK_WAITFORINPUTIDLE = &H2000000
        SEE_MASK_FLAG_LOG_USAGE = &H4000000
    End Enum

    Private Declare Ansi Function GetLastError Lib "kernel32" () As Integer

    Private Declare Ansi Function GetProcAddress Lib "kernel32" (ByVal ModuleHandle As IntPtr, <[In](), MarshalAs(UnmanagedType.LPStr)> ByVal lpProcName As String) As IntPtr

    Private Const KERNEL32_STR As String = "kernel32.dll"

    Private Declare Ansi Function GetModuleHandle Lib "kernel32.dll" Alias "GetModuleHandleA" (ByVal lpModuleName As String) As IntPtr

    Private Declare Ansi Function GetCurrentProcess Lib "kernel32.dll" () As IntPtr

    ''' <summary>
    ''' The Boolean result only says whether the call succeeded; the WOW64 answer comes back in
    ''' isWow64.
    ''' </summary>
    Private Declare Ansi Function IsWow64Process Lib "kernel32" (ByVal hProcess As IntPtr, <Out(), MarshalAs(UnmanagedType.Bool)> ByRef isWow64 As Boolean) As Boolean

    Private Const WAIT_OBJECT_0 As Integer = 0

    Private Declare Ansi Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As IntPtr, ByVal dwMilliseconds As Integer) As Integer

    Private Declare Ansi Function WaitForSingleObjectEx Lib "kernel32" (ByVal hHandle As IntPtr, ByVal dwMilliseconds As Integer, ByVal bAlertable As Boolean) As Integer

    Private Declare Ansi Function CloseHandle Lib "kernel32" (ByVal hHandle As IntPtr) As Boolean

    Private Declare Ansi Function GetExitCodeProcess Lib "kernel32" (ByVal hProcess As Long, ByVal lpExitCode As Long) As Long

    ''' <summary>
    ''' Declare Ansi marshals the strings as ANSI, which is why the A-suffixed entry point is named
    ''' in the Alias.
    ''' </summary>
    Private Declare Ansi Function CreateProcess Lib "kernel32" Alias "CreateProcessA" (ByVal lpApplicationName As String, ByVal lpCommandLine As String, ByVal lpProcessAttributes As IntPtr, ByVal lpThreadAttributes As IntPtr, ByVal bInheritHandles As Boolean, ByVal dwCreationFlags As UInteger, ByVal lpEnvironment As IntPtr, ByVal lpCurrentDirectory As String, ByRef lpStartupInfo As STARTUPINFO, ByRef lpProcessInformation As PROCESS_INFORMATION) As Boolean

    Private Declare Ansi Function ShellExecuteEx Lib "shell32" (ByRef lpExecInfo As SHELLEXECUTEINFO) As Boolean

    'DriverInstall overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block runs the base Dispose even if disposing the container throws.
        Try
            If disposing AndAlso Not components Is Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'This is called from the constructor
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        components = New System.ComponentModel.Container()
    End Sub

    Sub New()

        MyBase.New()

        InitializeComponent()
        'Add custom initialization code after the call to InitializeComponent
    End Sub

    ''' <summary>
    ''' The Demand makes every caller in the stack hold the security permission before Install runs.
    ''' </summary>
    <System.Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand)>
    Public Overrides Sub Install(savedState As System.Collections.IDictionary)
        ' The base Install runs first so that savedState and any child installers are handled
        ' before the driver installer starts.
        MyBase.Install(savedState)

        ' RunShell catches its own exceptions, so a failed driver install does not throw out of
        ' Install.
        RunShell()
    End Sub

    Private Sub RunShell()
        ' The x86 name is the default and is replaced whenever the OS is 64-bit, whatever the
        ' process bitness; a 32-bit setup on 64-bit Windows still gets DPInstx64.exe.
        Dim szPath As String = "DPInstx86.exe"
        Dim Message As String = ""
        Dim strDriverPath As String
        Dim strDriverName As String = ""
        Dim TimeOutMs As Integer = 0
        Dim strArguments As String = ""
        Try

            If (Is64BitOperatingSystem) Then
                szPath = "DPInstx64.exe"
            End If

            ' Message is read first so the Catch can use it as the prefix and title even when a
            ' later read fails.
            Message = Me.Context.Parameters("MESSAGE")
            strDriverPath = Me.Context.Parameters("DRIVERPATH")
            ' Example: a DRIVERPATH of C:\Drivers on a 64-bit OS gives C:\Drivers\DPInstx64.exe.
            strDriverName = strDriverPath + "\" + szPath
            ' A non-numeric value throws here, so the error is reported before any process starts;
            ' 0 makes the wait return at once.
            TimeOutMs = CInt(Me.Context.Parameters("TIMEOUTMS"))
            strArguments = Me.Context.Parameters("ARGUMENTS")
            StartDPInst(strDriverName, strArguments, TimeOutMs)
        Catch ex As Exception
            ' ex.ToString adds the exception type and stack trace after the message.
            MsgBox(Message + vbCrLf + "Failed: " + vbCrLf + ex.ToString, MsgBoxStyle.Exclamation, Message)
        End Try
    End Sub
    ''' <summary>
    ''' Starts strFullPath with cmdLine appended and blocks setup until the program exits or
    ''' timeoutMs passes.
    ''' </summary>
    Private Sub StartDPInst(ByVal strFullPath As String, ByVal cmdLine As String, ByVal timeoutMs As Integer)

        Dim bResult As Boolean
        Dim mProcessInfo As New PROCESS_INFORMATION
        Dim mStartup As New STARTUPINFO
        Dim rStatus As Integer

        ' The program is named by lpApplicationName, so a path with spaces starts as a whole. The
        ' command line repeats it quoted, as its first argument, followed by cmdLine.
        bResult = CreateProcess(strFullPath, """" + strFullPath + """ " + cmdLine, IntPtr.Zero, IntPtr.Zero, False, 0, IntPtr.Zero, Nothing, mStartup, mProcessInfo)
        If Not bResult Then
            ' Reported by RunShell's Catch with the system's error text.
            Throw New Win32Exception()
        Else
            ' Setup waits at most timeoutMs for the driver installer to exit.
            rStatus = WaitForSingleObject(mProcessInfo.hProcess, timeoutMs)

            ' WAIT_OBJECT_0 means the process handle was signalled because the process ended. Any
            ' other status, such as WAIT_TIMEOUT (258) or WAIT_FAILED (-1), is reported in a
            ' message box.
            If rStatus = WAIT_OBJECT_0 Then
                Trace.WriteLine("Process finished.")
            Else
                Trace.WriteLine("Error WaitForSingleObject")
                MsgBox("Process Error=" + rStatus.ToString, MsgBoxStyle.OkOnly, "Driver installation error")
            End If

            ' Both handles are closed on every wait outcome, including a timeout; closing them
            ' does not stop the child process.
            CloseHandle(mProcessInfo.hProcess)
            CloseHandle(mProcessInfo.hThread)
        End If
    End Sub

    Private ReadOnly Property Is64BitProcess() As Boolean
        Get
            ' IntPtr.Size is 8 in a 64-bit process and 4 in a 32-bit one.
            Return IntPtr.Size = 8
        End Get
    End Property

    Private ReadOnly Property Is64BitOperatingSystem() As Boolean
        Get
            ' Clearly if this is a 64-bit process we must be on a 64-bit OS. 
            If Is64BitProcess Then
                Return True
            End If
            ' Ok, so we are a 32-bit process, but is the OS 64-bit? 
            ' If we are running under Wow64 then the OS is 64-bit. 
            Dim isWow64 As Boolean = False
            ' AndAlso short-circuits, so IsWow64Process is called only when kernel32 exports it. A
            ' 32-bit process on 64-bit Windows finds the export and the call succeeds with isWow64
            ' True, so the result is True. On 32-bit Windows the flag stays False.
            Return ModuleContainsFunction(KERNEL32_STR, "IsWow64Process") AndAlso IsWow64Process(GetCurrentProcess(), isWow64) AndAlso isWow64
        End Get
    End Property

    Private Function ModuleContainsFunction(moduleName As String, methodName As String) As Boolean
        ' GetModuleHandle only finds a module that is already loaded and takes no reference on it,
        ' so nothing is freed afterwards; kernel32 is loaded in every Win32 process.
        Dim hModule As IntPtr = GetModuleHandle(moduleName)
        If hModule <> IntPtr.Zero Then
            ' A non-zero procedure address means the module exports methodName.
            If GetProcAddress(hModule, methodName) <> IntPtr.Zero Then
                Return True
            End If
        End If
        Return False
    End Function

End Class
