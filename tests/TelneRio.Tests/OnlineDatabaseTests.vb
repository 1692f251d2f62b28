Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Xml.Linq
Imports MySql.Data.MySqlClient

''' <summary>
''' The online database jobs against the MariaDB that .ci/run starts, through the main window's
''' handlers: the connection check, Upload to and Get From TorvaNo DB, the automatic upload after a
''' receive, and the completion that gives back what the jobs stopped. The records carry serial
''' numbers of these tests only (SN_PREFIX); they are deleted from the server afterwards.
''' </summary>
Public Class OnlineDatabaseTests
    Implements IDisposable

    Private Const SN_PREFIX As String = "TEST-"
    Private Const CONNECTION_OK As String = "TorvaNo Charge Event Server Connection OK."

    ''' <summary>
    ''' Root over the server's Unix socket (Debian's path): the program's login may not delete.
    ''' </summary>
    Private Const ADMIN_CONNECTION As String = "Server=/run/mysqld/mysqld.sock;Protocol=unix;Uid=root;Database=telnerio;SslMode=None"

    Private Shared ReadOnly READ_AT As New DateTime(2024, 1, 5, 10, 0, 0)
    Private Shared ReadOnly READ_AGAIN_AT As New DateTime(2024, 3, 9, 16, 30, 0)

    Private ReadOnly m_savedConnection As String = DeltaQDBApp.MySQLConnectionString
    Private ReadOnly m_serverConnection As String
    Private ReadOnly m_host As String = Environment.UserDomainName & "_" & Dns.GetHostName()

    Public Sub New()
        Prepare()
        ' The test host has no TelneRio.exe.config of its own; the program's setting is beside it.
        Dim config As XDocument = XDocument.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TelneRio.exe.config"))
        m_serverConnection = config...<add>.First(Function(e) e.@key = "MySQLConnectionString").@value
        DeltaQDBApp.MySQLConnectionString = m_serverConnection
        ' An upload sends the whole local database, so it starts empty: only these records go.
        ClearLocalDatabase()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        DeltaQDBApp.MySQLConnectionString = m_savedConnection
        ClearLocalDatabase()
        Using cn As New MySqlConnection(ADMIN_CONNECTION)
            cn.Open()
            For Each sql As String In {"DELETE FROM ChargeEventTable WHERE ChargerSN LIKE @sn", "DELETE FROM SystemEventTable WHERE ChargerSNSys LIKE @sn"}
                Using cmd As New MySqlCommand(sql, cn)
                    cmd.Parameters.AddWithValue("@sn", SN_PREFIX & "%")
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ConnectionCheckShowsTheServerAndEnablesTheOnlineMenus()
        WithMainDialog(
            Sub(dlg, driver)
                Assert.True(PumpUntil(Function() dlg.lbDownInfo.Text = CONNECTION_OK))
                Assert.True(dlg.DBOnlineToolStripMenuItem.Enabled)
                Assert.True(dlg.UploadToDeltaQDBToolStripMenuItem.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub UploadSendsTheLocalRecordsToTheServer()
        Dim sn As String = SN_PREFIX & "UP"
        WithMainDialog(
            Sub(dlg, driver)
                AddChargeEvent(dlg, sn, 1, READ_AT, "1.0")
                AddSystemEvent(dlg, sn, 1, READ_AT, "1.0")
                Upload(dlg)
                Assert.Equal("Upload done: 2 of 2 events were new.", dlg.lblProgramming.Text)
            End Sub)
        Assert.Equal({m_host & "|1|2024-01-05 10:00:00|1.0"}, ServerRows("ChargeEventTable", "ChargerSN", "EventNumber", sn))
        Assert.Equal({m_host & "|1|2024-01-05 10:00:00|1.0"}, ServerRows("SystemEventTable", "ChargerSNSys", "EventNumberSys", sn))
    End Sub

    <Fact>
    Public Sub GetFromTorvaNoDBDownloadsTheCheckedChargerIntoTheGrids()
        Dim sn As String = SN_PREFIX & "GET"
        Dim listed As New List(Of String)
        WithMainDialog(
            Sub(dlg, driver)
                ' This computer's upload puts the charger on the server; then the local copy goes.
                AddChargeEvent(dlg, sn, 1, READ_AT, "1.0")
                AddSystemEvent(dlg, sn, 1, READ_AT, "1.0")
                Upload(dlg)
                LocalDatabase(dlg).ClearFromDB(New List(Of String) From {sn})
                dlg.tabContain.SelectedTab = dlg.tpChargeEvents

                driver.OnForm(Of frmDeltaQDBDownload)(
                    Function(frm)
                        listed.AddRange(frm.CheckedListBox1.Items.Cast(Of String)())
                        If listed.Contains(sn) Then frm.CheckedListBox1.SetItemChecked(listed.IndexOf(sn), True)
                        frm.Button1.PerformClick()
                        Return True
                    End Function)
                CallPrivate(dlg, "GetFromDeltaQDBToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                Assert.True(PumpUntil(Function() dlg.lblProgramming.Text.StartsWith("Download done"), 30), dlg.lblProgramming.Text)
                Assert.Equal("Download done: 2 of 2 events were new.", dlg.lblProgramming.Text)
                Assert.Single(LocalDatabase(dlg).GetSNChargeEvents(sn))
                Assert.Single(LocalDatabase(dlg).GetSNSystemEvents(sn))
                Assert.True(PumpUntil(Function() dlg.gridChargeView.Visible AndAlso GridShows(dlg.gridChargeView, sn)))
            End Sub, PassEncryption.StartupMode.Developer)
        Assert.Contains(sn, listed)
    End Sub

    <Fact>
    Public Sub ReceiveWithAutomaticUploadSendsTheRecordsToTheServer()
        Dim sn As String = SN_PREFIX & "AUTO"
        UseCharger("PORTS=COM1,COM3" & vbLf & "PORT=COM3" & vbLf & "SERIAL=" & sn & vbLf & "SOFTWARE=3.1.0.12" & vbLf & "KEY=5A3C91E7" & vbLf)
        WithMainDialog(
            Sub(dlg, driver)
                AddChargeEvent(dlg, sn, 1, READ_AT, "1.0")
                ' Options > Uploading Charge Events > Automatically.
                dlg.AutoUploadDBToolStripMenuItem.Checked = True
                Assert.True(PumpUntil(Function() dlg.lbDownInfo.Text = CONNECTION_OK))

                ' File > Receive Charger Events.
                CallPrivate(dlg, "UploadToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                Assert.True(PumpUntil(Function() dlg.lblProgramming.Text.StartsWith("Upload done"), 30), dlg.lblProgramming.Text)
            End Sub)
        Assert.Single(ServerRows("ChargeEventTable", "ChargerSN", "EventNumber", sn))
    End Sub

    ''' <summary>
    ''' Server unreachable: the check greys the online menus, Get From TorvaNo DB says so and lists
    ''' nothing, and its download still ends in the completion that gives back what the handler
    ''' stopped.
    ''' </summary>
    <Fact>
    Public Sub UnreachableServerGreysTheMenusAndGetFromStillGivesTheWindowBack()
        Dim closed As New MySqlConnectionStringBuilder(m_serverConnection)
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        closed.Port = CUInt(CType(listener.LocalEndpoint, IPEndPoint).Port)
        listener.Stop()
        DeltaQDBApp.MySQLConnectionString = closed.ConnectionString

        Dim listed As Integer = -1
        WithMainDialog(
            Sub(dlg, driver)
                Assert.True(PumpUntil(Function() dlg.lbDownInfo.Text = "No connection to TorvaNo Charge Event Server."))
                Assert.False(dlg.DBOnlineToolStripMenuItem.Enabled)
                Assert.False(dlg.UploadToDeltaQDBToolStripMenuItem.Enabled)
                Assert.False(dlg.GetFromDeltaQDBToolStripMenuItem.Enabled)
                dlg.tabContain.SelectedTab = dlg.tpChargeEvents

                driver.OnForm(Of frmDeltaQDBDownload)(
                    Function(frm)
                        listed = frm.CheckedListBox1.Items.Count
                        frm.Button1.PerformClick()
                        Return True
                    End Function)
                CallPrivate(dlg, "GetFromDeltaQDBToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                Assert.False(dlg.timerDBStatus.Enabled)
                Assert.True(PumpUntil(Function() dlg.timerDBStatus.Enabled, 30))
                Assert.True(dlg.cbSeparate.Enabled)
                Assert.True(dlg.gridChargeView.Enabled AndAlso dlg.gridChargeView.Visible)
                Assert.True(dlg.gridAllView.Enabled)
                Assert.Single(driver.Messages, Function(m) m.StartsWith("Unable to connect"))
                driver.Messages.Clear()
            End Sub, PassEncryption.StartupMode.Developer)
        Assert.Equal(0, listed)
    End Sub

    ''' <summary>
    ''' An event the server holds is not sent again, even read at another time by another program
    ''' version (DownloadTime and AppVer are not compared); a new event is.
    ''' </summary>
    <Fact>
    Public Sub UploadSkipsEventsTheServerAlreadyHolds()
        Dim sn As String = SN_PREFIX & "DUP"
        WithMainDialog(
            Sub(dlg, driver)
                AddChargeEvent(dlg, sn, 1, READ_AT, "1.0")
                Upload(dlg)
                LocalDatabase(dlg).ClearFromDB(New List(Of String) From {sn})
                AddChargeEvent(dlg, sn, 1, READ_AGAIN_AT, "2.0")
                AddChargeEvent(dlg, sn, 2, READ_AGAIN_AT, "2.0")
                Upload(dlg)
                Assert.Equal("Upload done: 1 of 2 events were new.", dlg.lblProgramming.Text)
            End Sub)
        Assert.Equal({m_host & "|1|2024-01-05 10:00:00|1.0", m_host & "|2|2024-03-09 16:30:00|2.0"},
                     ServerRows("ChargeEventTable", "ChargerSN", "EventNumber", sn))
    End Sub

    ''' <summary>
    ''' Opens the main window in the given mode on a UI thread (with the charger of
    ''' TELNERIO_CHARGER, if any), runs the test there and closes it. No message box may come up.
    ''' </summary>
    Private Sub WithMainDialog(ByVal test As Action(Of MainDialog, DialogDriver), Optional ByVal mode As PassEncryption.StartupMode = PassEncryption.StartupMode.User)
        Dim savedMode As PassEncryption.StartupMode = PassEncryption.OperatorType
        PassEncryption.OperatorType = mode
        Try
            RunOnUiThread(
                Sub()
                    Using driver As New DialogDriver
                        Dim dlg As New MainDialog(NewCharger(), NewFolder("algs"))
                        dlg.Show()
                        Try
                            test(dlg, driver)
                        Finally
                            dlg.Close()
                        End Try
                        Assert.Empty(driver.Messages)
                    End Using
                End Sub, 120)
        Finally
            PassEncryption.OperatorType = savedMode
        End Try
    End Sub

    ''' <summary>
    ''' File > TorvaNo DB > Upload to TorvaNo DB, until it reports its end.
    ''' </summary>
    Private Shared Sub Upload(ByVal dlg As MainDialog)
        dlg.lblProgramming.Text = ""
        CallPrivate(dlg, "UploadToDeltaQDBToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Assert.True(PumpUntil(Function() dlg.lblProgramming.Text.StartsWith("Upload done"), 30), dlg.lblProgramming.Text)
    End Sub

    Private Shared Function GridShows(ByVal grid As DataGridView, ByVal sn As String) As Boolean
        Return grid.Rows.Cast(Of DataGridViewRow)().Any(Function(r) CStr(r.Cells(0).Value) = sn)
    End Function

    Private Shared Sub ClearLocalDatabase()
        Using db As New QuiQClubDataBase(QuiQClubDataBase.GetFileName(), Nothing)
            db.ClearDB()
        End Using
    End Sub

    Private Shared Sub AddChargeEvent(ByVal dlg As MainDialog, ByVal sn As String, ByVal nEvent As Integer, ByVal readAt As DateTime, ByVal appVer As String)
        Dim db As QuiQClubDataBase = LocalDatabase(dlg)
        Dim ce As New QuiQClubDataBase.ChargeEventStruct With {
            .strChargerSN = sn, .nEventNum = nEvent, .nEventType = 1, .timeUpload = db.GetTimeString(readAt),
            .nAlgID = 12, .nAlgVer = 772, .nChgStatusFinal = 32, .nTerminationReason = 1, .nChgAH = 300 + nEvent,
            .nTotChgAH = 300 * nEvent, .nTotChgDurationSec = 25200 * nEvent, .nTotCharges = nEvent, .nPerCellFactor = 16384, .strAppVer = appVer}
        Assert.True(db.AddChargeEvent(ce))
    End Sub

    Private Shared Sub AddSystemEvent(ByVal dlg As MainDialog, ByVal sn As String, ByVal nEvent As Integer, ByVal readAt As DateTime, ByVal appVer As String)
        Dim db As QuiQClubDataBase = LocalDatabase(dlg)
        Dim se As New QuiQClubDataBase.SystemEventStruct With {
            .strChargerSN = sn, .nEventNum = nEvent, .nEventType = 65, .timeUpload = db.GetTimeString(readAt),
            .nDateStamp = 12449, .nTimeStamp = 28069, .strBattCode = "BAT001", .strAppVer = appVer}
        Assert.True(db.AddSystemEvent(se))
    End Sub

    ''' <summary>
    ''' The server's rows of sn as "HostName|event number|DownloadTime|AppVer", in event order, read
    ''' with the program's login.
    ''' </summary>
    Private Function ServerRows(ByVal table As String, ByVal snColumn As String, ByVal numberColumn As String, ByVal sn As String) As List(Of String)
        Dim rows As New List(Of String)
        Using cn As New MySqlConnection(m_serverConnection)
            cn.Open()
            Using cmd As New MySqlCommand("SELECT HostName, " & numberColumn & ", DownloadTime, AppVer FROM " & table & " WHERE " & snColumn & " = @sn ORDER BY " & numberColumn, cn)
                cmd.Parameters.AddWithValue("@sn", sn)
                Using reader As MySqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        rows.Add(String.Join("|", reader.GetString(0), reader.GetInt32(1), reader.GetDateTime(2).ToString("yyyy-MM-dd HH:mm:ss"), reader.GetString(3)))
                    End While
                End Using
            End Using
        End Using
        Return rows
    End Function

End Class
