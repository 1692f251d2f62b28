Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports TorvaNo.Communications

' The tests share the program's Shared state (operator mode, language table, grids' database) and
' one window system, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What every test needs around the program: its files beside the program, a registry of the tests'
''' own, a charger stand-in file, a UI thread, and a driver for the dialogs the program opens.
''' </summary>
Public Module TestEnvironment

    Private s_prepared As Boolean

    ''' <summary>
    ''' Every test starts with no charger file. Once a run: Mono's registry goes to a folder of the
    ''' tests' own, the language files go where the program looks for them
    ''' (Application.StartupPath is the test host's folder here), the local database starts empty
    ''' and the language table is loaded.
    ''' </summary>
    Public Sub Prepare()
        Environment.SetEnvironmentVariable("TELNERIO_CHARGER", Nothing)
        If s_prepared Then Return
        s_prepared = True
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", NewFolder("registry"))
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        For Each name As String In {"ENGLISH.txt", "FRENCH.txt"}
            If Path.GetFullPath(here) <> Path.GetFullPath(Application.StartupPath) Then
                File.Copy(Path.Combine(here, name), Path.Combine(Application.StartupPath, name), True)
            End If
        Next
        File.Delete(QuiQClubDataBase.GetFileName())
        Call New LangString().Init()
    End Sub

    ''' <summary>
    ''' A new empty folder under the temporary folder.
    ''' </summary>
    Public Function NewFolder(ByVal name As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "telnerio-tests", name & "-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' A connected charger on COM3 (the last port listed, so the start picks it without asking):
    ''' serial DQCM01234, software 3.1.0.12, three algorithms with 12 the default.
    ''' </summary>
    Public Const CONNECTED_CHARGER As String =
        "PORTS=COM1,COM3" & vbLf & "PORT=COM3" & vbLf & "SERIAL=DQCM01234" & vbLf & "SOFTWARE=3.1.0.12" & vbLf &
        "HARDWARE=1536" & vbLf & "LOWMEMORY=1" & vbLf &
        "SLOT index=0 id=12 hi=3 lo=4 valid=1 selected=1" & vbLf &
        "SLOT index=1 id=17 hi=2 lo=5 valid=1" & vbLf &
        "SLOT index=2 id=40 hi=1 lo=10 valid=1" & vbLf

    ''' <summary>
    ''' Writes the charger stand-in's state file and points TELNERIO_CHARGER at it.
    ''' </summary>
    Public Function UseCharger(ByVal state As String) As String
        Dim file As String = Path.Combine(NewFolder("charger"), "charger.txt")
        IO.File.WriteAllText(file, state)
        Environment.SetEnvironmentVariable("TELNERIO_CHARGER", file)
        Return file
    End Function

    ''' <summary>
    ''' The charger as QuiQProgrammer.Main makes it: a QuiqCharger whose port frmCOMSettings set up.
    ''' </summary>
    Public Function NewCharger() As QuiqCharger
        Dim chgr As New QuiqCharger(New ModbusProtocol)
        Using connDlg As New frmCOMSettings(chgr.Protocol.Port)
            connDlg.AutoDetectSettings(False)
            connDlg.SettingsOK()
        End Using
        Return chgr
    End Function

    Private s_uiControl As Control
    Private s_uiStuck As Boolean

    ''' <summary>
    ''' Runs the action on the tests' UI thread and rethrows what it threw. Fails when it takes
    ''' longer than the timeout. All tests share one UI thread (STA, running a message loop), as the
    ''' program has one: under Mono, messages posted to a second UI thread can be lost.
    ''' </summary>
    Public Sub RunOnUiThread(ByVal action As Action, Optional ByVal timeoutSeconds As Integer = 60)
        If s_uiControl Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            Dim startFailure As Exception = Nothing
            Dim thread As New Thread(
                Sub()
                    Try
                        OpenX11Driver()
                        Dim control As New Control()
                        control.Handle.ToString()
                        s_uiControl = control
                    Catch ex As Exception
                        ' No display, say: every test that needs the window system fails at once.
                        startFailure = ex
                        Return
                    Finally
                        ready.Set()
                    End Try
                    Application.Run()
                End Sub)
            thread.SetApartmentState(ApartmentState.STA)
            thread.IsBackground = True
            thread.Start()
            If Not ready.WaitOne(TimeSpan.FromSeconds(timeoutSeconds)) OrElse s_uiControl Is Nothing Then
                Throw New InvalidOperationException("The UI thread did not start (DISPLAY=" & Environment.GetEnvironmentVariable("DISPLAY") & ").", startFailure)
            End If
        End If
        If s_uiStuck Then Throw New TimeoutException("The UI thread is still held by an earlier test.")
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEvent(False)
        s_uiControl.BeginInvoke(New MethodInvoker(
            Sub()
                Try
                    action()
                Catch ex As Exception
                    failure = ex
                Finally
                    ' Windows a test left open would meet the next test.
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        f.Close()
                    Next
                    ' What the test left behind is finalized now, while this thread draws nothing,
                    ' not during the next test: CI's test host once aborted on a corrupt heap in
                    ' Mono's finalizer thread while the tests drew.
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                    done.Set()
                End Try
            End Sub))
        If Not done.WaitOne(TimeSpan.FromSeconds(timeoutSeconds)) Then
            s_uiStuck = True
            Throw New TimeoutException("The UI thread did not finish in " & timeoutSeconds & " s.")
        End If
        If failure IsNot Nothing Then
            Throw New Exception("On the UI thread: " & failure.Message, failure)
        End If
    End Sub

    ''' <summary>
    ''' Makes Mono's X11 driver before the first control does, with up to ten tries. Made by the
    ''' first control, now and then it could not open a display that answered (a second
    ''' XOpenDisplay at once succeeded), and the failure then stayed in Windows Forms' XplatUI type
    ''' initializer for the whole run.
    ''' </summary>
    Private Sub OpenX11Driver()
        Dim x11 As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11")
        If x11 Is Nothing Then Return
        For attempt As Integer = 1 To 10
            Try
                x11.GetMethod("GetInstance", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(Nothing, Nothing)
                Return
            Catch ex As TargetInvocationException When attempt < 10
                Thread.Sleep(200)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Pumps the UI thread's messages until the condition holds; False when it did not within the
    ''' timeout.
    ''' </summary>
    Public Function PumpUntil(ByVal condition As Func(Of Boolean), Optional ByVal timeoutSeconds As Integer = 15) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(timeoutSeconds)
        Do
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(20)
        Loop While DateTime.Now < until
        Return False
    End Function

    ''' <summary>
    ''' The main window's local database.
    ''' </summary>
    Public Function LocalDatabase(ByVal dlg As MainDialog) As QuiQClubDataBase
        Return CType(GetPrivate(dlg, "m_db"), QuiQClubDataBase)
    End Function

    ''' <summary>
    ''' Calls a member of the program that is not reachable from outside (a Private handler, say).
    ''' </summary>
    Public Function CallPrivate(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Dim method As MethodInfo = target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
        Return method.Invoke(target, args)
    End Function

    ''' <summary>
    ''' Reads a field of the program that is not reachable from outside.
    ''' </summary>
    Public Function GetPrivate(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(target)
    End Function

End Module

''' <summary>
''' Answers the dialogs the program opens on the UI thread it is made on, from a timer that runs in
''' their modal loops too. Message boxes are recorded (Messages) and answered with MessageBoxAnswer;
''' a handler given to OnForm gets every open form of its type at each tick until it returns True.
''' </summary>
Public Class DialogDriver
    Implements IDisposable

    Private WithEvents m_timer As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly m_handlers As New List(Of Func(Of Form, Boolean))

    Public ReadOnly Messages As New List(Of String)
    Public MessageBoxAnswer As DialogResult = DialogResult.OK

    Public Sub New()
        m_timer.Start()
    End Sub

    Public Sub OnForm(Of T As Form)(ByVal handler As Func(Of T, Boolean))
        m_handlers.Add(Function(f As Form) TypeOf f Is T AndAlso handler(CType(f, T)))
    End Sub

    Private Sub m_timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
            If text IsNot Nothing Then
                If f.Visible AndAlso f.DialogResult = DialogResult.None Then
                    Messages.Add(CStr(text.GetValue(f)))
                    f.DialogResult = MessageBoxAnswer
                End If
                Continue For
            End If
            For Each handler As Func(Of Form, Boolean) In m_handlers.ToList()
                If f.Visible AndAlso handler(f) Then m_handlers.Remove(handler)
            Next
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Stop()
        m_timer.Dispose()
    End Sub

End Class
