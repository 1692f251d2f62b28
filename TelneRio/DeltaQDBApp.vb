Imports System.Configuration
Imports System.Threading
Imports MySql.Data.MySqlClient
Imports TorvaNo.Communications

''' <summary>
''' Online charge event database worker. Uploads the local charge and system events to the MySQL
''' server named by MySQLConnectionString and downloads the events of chosen chargers from it into
''' the local database. Every job runs on a worker thread, one job at a time, so the event handlers
''' must Invoke back onto the UI thread. The server tables are the local ChargeEventTable and
''' SystemEventTable with a HostName column added (schema: TelneRio/OnlineDB.sql).
''' </summary>
Public Class DeltaQDBApp

    ''' <summary>
    ''' Starts from the MySQLConnectionString setting in the program's .config file (Nothing when
    ''' the setting is missing). Every job and frmDeltaQDBDownload read it when they connect.
    ''' </summary>
    Public Shared MySQLConnectionString As String = ConfigurationManager.AppSettings("MySQLConnectionString")

    ''' <summary>
    ''' percentComplete lies in 0..100. A status starting with "Connection" is a connection result:
    ''' exactly "ConnectionOK" when the server answered, "ConnectionFailed" when it could not be
    ''' reached. Any other status is progress text for the progress label.
    ''' </summary>
    Public Event ProgressReported(ByVal percentComplete As Integer, ByVal status As String)

    ''' <summary>
    ''' Raised once at the end of every upload or download (not after a connection check): Success
    ''' when the job ran to its end, NoChargerConnected when the server could not be reached or the
    ''' job broke off. A cancelled job raises nothing.
    ''' </summary>
    Public Event ProgrammingCompleted(ByVal result As ProgrammingResult)

    Private Const STATUS_CONNECTION_OK As String = "ConnectionOK"
    Private Const STATUS_CONNECTION_FAILED As String = "ConnectionFailed"

    Private Const CHGEVENT_TABLE_NAME As String = "ChargeEventTable"
    Private Const CHGSYSTEM_TABLE_NAME As String = "SystemEventTable"

    ''' <summary>
    ''' The local tables' columns, in the local order, which is also the field order that
    ''' QuiQClubDataBase.ParseChargeEvents and ParseSystemEvents expect.
    ''' </summary>
    Private Shared ReadOnly CHARGE_EVENT_COLUMNS() As String = {
        "ChargerSN", "EventNumber", "EventType", "DownloadTime", "AlgID", "AlgVersion",
        "ChargeStatusFinal", "ChargeStatusCumulative", "ChargeFaultsFinal", "ChargeFaultsCumulative",
        "ChargeExceptionsFinal", "ChargeExceptionsCumulative", "TerminationReason",
        "BatteryVoltageFinal", "InternalTempFinal", "BatteryTempFinal", "ChargeDurationSec", "ChargeAH",
        "TotChargeDurat10_Low", "TotChargeDurat10_High", "TotAH_Low", "TotAH_High", "TotNumCharges",
        "TotCompleteCharges", "TotCompleteEqCharges", "TotTerminatedAlgDisable", "TotTerminatedACFail",
        "TotTerminatedExtDisable", "TotTerminatedDCOutOfRange", "TotMaintenanceCycle",
        "TotExceptionACBrownout", "TotExceptionACOutOfRange", "TotExceptionUnderTemp",
        "TotExceptionThermalCutback", "TotExceptionThermalShutdown", "TotFaultLowBatteryVoltage",
        "TotFaultHighBatteryVoltage", "TotFaultChargeTimeout", "TotFaultOverTemp",
        "TotFaultBatteryDefective", "TotFaultQuiQInternal", "TotFaultBatteryTemperature",
        "nPerCellFactor", "AppVer"}

    Private Shared ReadOnly SYSTEM_EVENT_COLUMNS() As String = {
        "ChargerSNSys", "EventNumberSys", "EventTypeSys", "DownloadTime", "TmStampSysDate",
        "TmStampSysTime", "ChgEventNumberSys", "AlgID", "AlgVersion", "BattCode", "AppVer"}

    ''' <summary>
    ''' Columns left out of the duplicate test, as IsChargeEventDuplicate and IsSystemEventDuplicate
    ''' leave them out: the same event read at another time or by another program version is the
    ''' same event.
    ''' </summary>
    Private Shared ReadOnly NOT_COMPARED_COLUMNS() As String = {"DownloadTime", "AppVer"}

    Private m_db As QuiQClubDataBase = Nothing

    ''' <summary>
    ''' Held by the job that runs. Uploads and downloads wait for it; a connection check is skipped
    ''' while another job holds it.
    ''' </summary>
    Private m_jobLock As New Object
    Private m_worker As Thread = Nothing

    ''' <summary>
    ''' Cancelled by CancelAsync. Each job keeps the token in force when it was asked for, and a job
    ''' asked for after CancelAsync gets a new one, so it runs.
    ''' </summary>
    Private m_cancel As New CancellationTokenSource

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Keeps the local database that uploads read and downloads write. Its tables are read and
    ''' written here only under SyncLock db.
    ''' </summary>
    Public Sub Initialize(ByVal db As QuiQClubDataBase)
        m_db = db
    End Sub

    ''' <summary>
    ''' Tries to open a connection to the server and reports "ConnectionOK" or "ConnectionFailed".
    ''' Returns at once; the check runs on a worker thread and is skipped while another job runs.
    ''' </summary>
    Public Sub ConnectionStatusCheck()
        StartJob(AddressOf CheckConnection, True)
    End Sub

    ''' <summary>
    ''' Uploads every local charge and system event that the server does not hold yet, tagged with
    ''' this computer's name. Returns at once; waits for a job already running.
    ''' </summary>
    Public Sub UploadFromDeltaQDBAsync()
        StartJob(Sub(token As CancellationToken) RunServerJob(token, "Upload", AddressOf Upload), False)
    End Sub

    ''' <summary>
    ''' Downloads the server's charge and system events of the chargers in serials, a list of
    ''' serial numbers each followed by a comma (e.g. "DQCM1,DQCM2,"), into the local database.
    ''' Events the local database already holds are skipped. Returns at once; waits for a job
    ''' already running.
    ''' </summary>
    Public Sub DownloadFromDeltaQDBAsync(ByVal serials As String)
        Dim listSN As New List(Of String)
        For Each sn As String In serials.Split(","c)
            If sn.Trim() <> "" Then
                listSN.Add(sn.Trim())
            End If
        Next

        StartJob(Sub(token As CancellationToken) RunServerJob(token, "Download", Function(cn, t) Download(cn, listSN, t)), False)
    End Sub

    ''' <summary>
    ''' Stops the jobs asked for so far (the one that runs stops after the step in hand and raises
    ''' no more events) and waits up to timeout for the last upload or download to end.
    ''' </summary>
    Public Sub CancelAsync(ByVal timeout As TimeSpan)
        m_cancel.Cancel()
        Dim worker As Thread = m_worker
        If worker IsNot Nothing Then
            worker.Join(timeout)
        End If
    End Sub

    Private Sub StartJob(ByVal job As Action(Of CancellationToken), ByVal bSkipWhenBusy As Boolean)
        If m_cancel.IsCancellationRequested Then
            m_cancel = New CancellationTokenSource
        End If
        Dim token As CancellationToken = m_cancel.Token
        Dim worker As New Thread(Sub()
                                     If bSkipWhenBusy Then
                                         If Not Monitor.TryEnter(m_jobLock) Then Return
                                     Else
                                         Monitor.Enter(m_jobLock)
                                     End If
                                     Try
                                         If Not token.IsCancellationRequested Then job(token)
                                     Catch ex As Exception
                                         ' Nothing may leave the worker thread: an exception there
                                         ' ends the program.
                                         Trace.WriteLine(ex.Message)
                                     Finally
                                         Monitor.Exit(m_jobLock)
                                     End Try
                                 End Sub)
        worker.IsBackground = True
        If Not bSkipWhenBusy Then
            m_worker = worker
        End If
        worker.Start()
    End Sub

    Private Sub Report(ByVal token As CancellationToken, ByVal percentComplete As Integer, ByVal status As String)
        If Not token.IsCancellationRequested Then
            RaiseEvent ProgressReported(percentComplete, status)
        End If
    End Sub

    Private Sub Complete(ByVal token As CancellationToken, ByVal result As ProgrammingResult)
        If Not token.IsCancellationRequested Then
            RaiseEvent ProgrammingCompleted(result)
        End If
    End Sub

    ''' <summary>
    ''' Returns an open connection, or Nothing (after reporting "ConnectionFailed") when the server
    ''' cannot be reached.
    ''' </summary>
    Private Function OpenConnection(ByVal token As CancellationToken) As MySqlConnection
        Dim cn As MySqlConnection = Nothing
        Try
            cn = New MySqlConnection(MySQLConnectionString)
            cn.Open()
            Return cn
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
            If cn IsNot Nothing Then
                cn.Dispose()
            End If
            Report(token, 0, STATUS_CONNECTION_FAILED)
            Return Nothing
        End Try
    End Function

    Private Sub CheckConnection(ByVal token As CancellationToken)
        Dim cn As MySqlConnection = OpenConnection(token)
        If cn IsNot Nothing Then
            cn.Dispose()
            Report(token, 0, STATUS_CONNECTION_OK)
        End If
    End Sub

    ''' <summary>
    ''' Runs an upload or download (strAction "Upload" or "Download") on a new connection and ends
    ''' it: job returns the text that reports its end, or Nothing when it was cancelled; an
    ''' exception is reported as "<strAction> failed: ...". Completes with Success only when job
    ''' ran to its end.
    ''' </summary>
    Private Sub RunServerJob(ByVal token As CancellationToken, ByVal strAction As String, ByVal job As Func(Of MySqlConnection, CancellationToken, String))
        Dim cn As MySqlConnection = OpenConnection(token)
        If cn Is Nothing Then
            Complete(token, ProgrammingResult.NoChargerConnected)
            Return
        End If

        Dim result As ProgrammingResult = ProgrammingResult.NoChargerConnected
        Try
            Dim strDone As String = job(cn, token)
            If strDone Is Nothing Then Return
            Report(token, 100, strDone)
            result = ProgrammingResult.Success
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
            Report(token, 0, strAction & " failed: " & ex.Message)
        Finally
            cn.Dispose()
        End Try

        Complete(token, result)
    End Sub

    Private Function Upload(ByVal cn As MySqlConnection, ByVal token As CancellationToken) As String
        Dim listSystemEvents As New List(Of QuiQClubDataBase.SystemEventStruct)
        Dim listChargeEvents As New List(Of QuiQClubDataBase.ChargeEventStruct)
        SyncLock m_db
            m_db.GetAllSystemEvents(listSystemEvents)
            m_db.GetAllChargeEvents(listChargeEvents)
        End SyncLock

        Dim nTotal As Integer = listSystemEvents.Count + listChargeEvents.Count
        Dim nDone As Integer = 0
        Dim nNew As Integer = 0
        Dim hostname As String = GetHostname()
        Report(token, 0, "Uploading...")

        Dim cmdSystem As MySqlCommand = CreateInsertCommand(cn, CHGSYSTEM_TABLE_NAME, SYSTEM_EVENT_COLUMNS, hostname)
        For Each se As QuiQClubDataBase.SystemEventStruct In listSystemEvents
            If token.IsCancellationRequested Then Return Nothing
            nNew += ExecuteInsert(cmdSystem, SystemEventValues(se))
            nDone += 1
            ReportCount(token, nDone, nTotal, "Uploading")
        Next

        Dim cmdCharge As MySqlCommand = CreateInsertCommand(cn, CHGEVENT_TABLE_NAME, CHARGE_EVENT_COLUMNS, hostname)
        For Each ce As QuiQClubDataBase.ChargeEventStruct In listChargeEvents
            If token.IsCancellationRequested Then Return Nothing
            nNew += ExecuteInsert(cmdCharge, ChargeEventValues(ce))
            nDone += 1
            ReportCount(token, nDone, nTotal, "Uploading")
        Next

        Return String.Format("Upload done: {0} of {1} events were new.", nNew, nTotal)
    End Function

    Private Function Download(ByVal cn As MySqlConnection, ByVal listSN As List(Of String), ByVal token As CancellationToken) As String
        Report(token, 0, "Downloading...")
        Dim rowsSystem As List(Of String()) = ReadServerRows(cn, CHGSYSTEM_TABLE_NAME, SYSTEM_EVENT_COLUMNS, listSN)
        Dim rowsCharge As List(Of String()) = ReadServerRows(cn, CHGEVENT_TABLE_NAME, CHARGE_EVENT_COLUMNS, listSN)

        Dim nTotal As Integer = rowsSystem.Count + rowsCharge.Count
        Dim nDone As Integer = 0
        Dim nNew As Integer = 0

        ' As in QuiQClubDataBase.AddDatabase: system events first, each added only when the
        ' local duplicate test does not find it.
        Dim sysEvent As New QuiQClubDataBase.SystemEventStruct
        For Each vals() As String In rowsSystem
            If token.IsCancellationRequested Then Return Nothing
            SyncLock m_db
                If m_db.ParseSystemEvents(sysEvent, vals) AndAlso Not m_db.IsSystemEventDuplicate(sysEvent) Then
                    If m_db.AddSystemEvent(sysEvent) Then nNew += 1
                End If
            End SyncLock
            nDone += 1
            ReportCount(token, nDone, nTotal, "Downloading")
        Next

        Dim chgEvent As New QuiQClubDataBase.ChargeEventStruct
        For Each vals() As String In rowsCharge
            If token.IsCancellationRequested Then Return Nothing
            SyncLock m_db
                If m_db.ParseChargeEvents(chgEvent, vals) AndAlso Not m_db.IsChargeEventDuplicate(chgEvent) Then
                    If m_db.AddChargeEvent(chgEvent) Then nNew += 1
                End If
            End SyncLock
            nDone += 1
            ReportCount(token, nDone, nTotal, "Downloading")
        Next

        Return String.Format("Download done: {0} of {1} events were new.", nNew, nTotal)
    End Function

    ''' <summary>
    ''' Reports only when the percentage changes, so a large table does not Invoke the UI for every
    ''' event.
    ''' </summary>
    Private Sub ReportCount(ByVal token As CancellationToken, ByVal nDone As Integer, ByVal nTotal As Integer, ByVal strAction As String)
        Dim nPercent As Integer = CInt((nDone * 100L) \ nTotal)
        If nPercent <> CInt(((nDone - 1) * 100L) \ nTotal) Then
            Report(token, nPercent, String.Format("{0} {1} of {2}", strAction, nDone, nTotal))
        End If
    End Sub

    ''' <summary>
    ''' Builds "INSERT ... SELECT @HostName, @p0, ... WHERE NOT EXISTS (a row equal in every column
    ''' but DownloadTime and AppVer)", so an event the server holds, from any computer, is not
    ''' inserted again. Values are set per row by ExecuteInsert.
    ''' </summary>
    Private Function CreateInsertCommand(ByVal cn As MySqlConnection, ByVal strTable As String, ByVal columns() As String, ByVal hostname As String) As MySqlCommand
        Dim strValues As String = "@HostName"
        Dim strCompare As String = ""
        Dim cmd As New MySqlCommand()
        cmd.Connection = cn
        cmd.Parameters.AddWithValue("@HostName", hostname)

        For i As Integer = 0 To columns.Length - 1
            strValues &= ",@p" & i.ToString()
            cmd.Parameters.AddWithValue("@p" & i.ToString(), Nothing)
            If Array.IndexOf(NOT_COMPARED_COLUMNS, columns(i)) < 0 Then
                ' <=> is equality that also holds between two NULLs.
                strCompare &= columns(i) & " <=> @p" & i.ToString() & " AND "
            End If
        Next
        strCompare = strCompare.Substring(0, strCompare.Length - 5)

        cmd.CommandText = "INSERT INTO " & strTable & " (HostName," & String.Join(",", columns) & ") " &
                          "SELECT " & strValues & " FROM DUAL " &
                          "WHERE NOT EXISTS (SELECT 1 FROM " & strTable & " WHERE " & strCompare & ")"
        Return cmd
    End Function

    ''' <summary>
    ''' Returns 1 when the row was inserted, 0 when the server already held it.
    ''' </summary>
    Private Function ExecuteInsert(ByVal cmd As MySqlCommand, ByVal values() As Object) As Integer
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters("@p" & i.ToString()).Value = values(i)
        Next
        Return cmd.ExecuteNonQuery()
    End Function

    ''' <summary>
    ''' The values of one charge event in CHARGE_EVENT_COLUMNS order. The lifetime totals are split
    ''' into 16-bit words as QuiQClubDataBase.AddChargeEvent stores them.
    ''' </summary>
    Private Function ChargeEventValues(ByVal ce As QuiQClubDataBase.ChargeEventStruct) As Object()
        Dim nTotDurat10 As Long = ce.nTotChgDurationSec \ 10
        Return New Object() {
            ce.strChargerSN, ce.nEventNum, ce.nEventType, DownloadTimeValue(ce.timeUpload), ce.nAlgID, ce.nAlgVer,
            ce.nChgStatusFinal, ce.nChgStatusCumulative, ce.nChgFaultsFinal, ce.nChgFaultsCumulative,
            ce.nChgExceptionsFinal, ce.nChgExceptionsCumulative, ce.nTerminationReason,
            ce.nBatteryVoltageFinal, ce.nInternalTempFinal, ce.nBatteryTempFinalRaw, ce.nChgDurationSec, ce.nChgAH,
            nTotDurat10 And &HFFFF, (nTotDurat10 \ &H10000) And &HFFFF,
            ce.nTotChgAH And &HFFFF, (ce.nTotChgAH \ &H10000) And &HFFFF, ce.nTotCharges,
            ce.nTotCompleteCharges, ce.nTotCompleteEqCharges, ce.nTotTerminatedAlgDisable, ce.nTotTerminatedACFail,
            ce.nTotTerminatedExtDisable, ce.nTotTerminatedDCOutOfRange, ce.nTotMaintenanceCycles,
            ce.nTotExceptionACBrownout, ce.nTotExceptionACOutOfRange, ce.nTotExceptionACUnderTemp,
            ce.nTotExceptionThermalCutback, ce.nTotExceptionThermalShutdown, ce.nTotFaultLowBatteryVoltage,
            ce.nTotFaultHighBatteryVoltage, ce.nTotFaultChgTimeout, ce.nTotFaultOverTemp,
            ce.nTotFaultBatteryDefective, ce.nTotFaultQuiQInternal, ce.nTotFaultBatteryTemp,
            ce.nPerCellFactor, ce.strAppVer}
    End Function

    Private Function SystemEventValues(ByVal se As QuiQClubDataBase.SystemEventStruct) As Object()
        Return New Object() {
            se.strChargerSN, se.nEventNum, se.nEventType, DownloadTimeValue(se.timeUpload), se.nDateStamp,
            se.nTimeStamp, se.nChgEventNum, se.nAlgID, se.nAlgVer, se.strBattCode, se.strAppVer}
    End Function

    ''' <summary>
    ''' timeUpload holds either GetTimeString's "yyyy-MM-dd HH.mm.ss" or the local table's DateTime
    ''' as text in the current culture. Text that is neither is passed on as it is.
    ''' </summary>
    Private Function DownloadTimeValue(ByVal timeUpload As String) As Object
        Dim dt As DateTime
        If QuiQClubDataBase.ExtractTime(dt, timeUpload) Then
            Return dt
        End If
        Return timeUpload
    End Function

    ''' <summary>
    ''' Reads the rows of the listed serial numbers as text fields in the local column order, the
    ''' form the Parse methods of QuiQClubDataBase take. DownloadTime comes back in GetTimeString's
    ''' form and NULL as an empty field.
    ''' </summary>
    Private Function ReadServerRows(ByVal cn As MySqlConnection, ByVal strTable As String, ByVal columns() As String, ByVal listSN As List(Of String)) As List(Of String())
        Dim rows As New List(Of String())
        If listSN.Count = 0 Then
            Return rows
        End If

        Dim cmd As New MySqlCommand()
        cmd.Connection = cn
        Dim strIn As String = ""
        For i As Integer = 0 To listSN.Count - 1
            strIn &= "@s" & i.ToString() & ","
            cmd.Parameters.AddWithValue("@s" & i.ToString(), listSN(i))
        Next
        strIn = strIn.Substring(0, strIn.Length - 1)

        cmd.CommandText = "SELECT " & String.Join(",", columns) & " FROM " & strTable &
                          " WHERE " & columns(0) & " IN (" & strIn & ")" &
                          " ORDER BY " & columns(0) & "," & columns(1)

        Using reader As MySqlDataReader = cmd.ExecuteReader()
            While reader.Read()
                Dim vals(columns.Length - 1) As String
                For i As Integer = 0 To columns.Length - 1
                    If reader.IsDBNull(i) Then
                        vals(i) = ""
                    ElseIf TypeOf reader.GetValue(i) Is DateTime Then
                        vals(i) = m_db.GetTimeString(CDate(reader.GetValue(i)))
                    Else
                        vals(i) = CStr(reader.GetValue(i))
                    End If
                Next
                rows.Add(vals)
            End While
        End Using

        Return rows
    End Function

    ''' <summary>
    ''' The computer's name as frmDeltaQDBDownload passes it to GetChargers: domain and host joined
    ''' by an underscore, e.g. "LAB_PC7".
    ''' </summary>
    Private Function GetHostname() As String
        Return Environment.UserDomainName() & "_" & Net.Dns.GetHostName
    End Function

End Class
