' Stores charge, system and program events from chargers in three tables of an .mdb file, through
' the inherited Command, CommandScalar, ReadAllRecords, AddRow and RowExists calls. Events arrive
' in two ways. AddEvents takes a charger's raw event lists, converts each event to a structure,
' checks it against in-memory caches keyed by serial plus event number, replaces the stored row
' and records the event as connected. The other way is as comma-joined rows copied between
' database files. Rows are built and read as comma-joined strings whose field order must match the
' column arrays, and the Parse methods refuse a row with any other field count. Query results come
' back with a header row first, which readers pass over by starting at index 1 or through
' IsDBHeader.
Imports System.ComponentModel.BackgroundWorker
Imports System.ComponentModel
Imports System.Data
Imports System.Data.OleDb
Imports System.IO

<CLSCompliant(False)>
Public Class QuiQClubDataBase
    Inherits DataBase

    Private rValCalc As New Random(System.Environment.TickCount)

    Private testTime As DateTime = DateTime.Now

    ''' <summary>
    ''' Table names. CreateTables derives each Last...View name from these by replacing "Table" with
    ''' "View", so ChargeEventTable gives LastChargeEventView. The view SQL and the DELETE
    ''' statements spell the table names out literally, so a rename has to touch those strings as
    ''' well.
    ''' </summary>
    Private Const CHGEVENT_TABLE_NAME As String = "ChargeEventTable"
    Private Const CHGSYSTEM_TABLE_NAME As String = "SystemEventTable"
    Private Const PROGEVENT_TABLE_NAME As String = "ProgramEventTable"

    ''' <summary>
    ''' Events seen in the latest AddEvents call, keyed by the charger serial followed directly by
    ''' the event number, e.g. "AB12" and 7 give "AB127". AddEvents clears and refills both
    ''' dictionaries; GetIsConnectedChargeEvent and GetIsConnectedSystemEvent only look keys up.
    ''' </summary>
    Private m_listConnectedChargeEvents As New Dictionary(Of String, ChargeEventStruct)
    Private m_listConnectedSystemEvents As New Dictionary(Of String, SystemEventStruct)

    ''' <summary>
    ''' Snapshots of the tables filled by the Cache... methods, keyed by serial plus event number
    ''' text like the connected-event dictionaries, with the whole comma-joined row as the value.
    ''' The ...DuplicateCached checks test only whether a key is present.
    ''' </summary>
    Private m_cachedChargeTableRow As New Dictionary(Of String, String)
    Private m_cachedSystemTableRow As New Dictionary(Of String, String)
    Private m_cachedProgramTableRow As New Dictionary(Of String, String)

    ''' <summary>
    ''' In-memory form of one ChargeEventTable row. The structure is its own comparer: Compare
    ''' ignores the instance it is called on, so any value, even a default one, can be handed to a
    ''' sort. Sorting then orders by upload time and then by event number.
    ''' </summary>
    Public Structure ChargeEventStruct
        Implements IComparer(Of ChargeEventStruct)
        Implements IComparable(Of ChargeEventStruct)

        Public strChargerSN As String
        Public nEventNum As Integer
        Public nEventType As Integer
        ''' <summary>
        ''' Upload time as text, either GetTimeString output or the DownloadTime text read back from
        ''' the table; RetCompare turns it into a date through ExtractTime.
        ''' </summary>
        Public timeUpload As String
        Public nAlgID As Integer
        ''' <summary>
        ''' Algorithm version packed as major * 256 + minor, so version 2.03 is held as 515 and
        ''' OutString prints it back as v2.03.
        ''' </summary>
        Public nAlgVer As Integer
        Public nChgStatusFinal As Integer
        Public nChgStatusCumulative As Integer
        Public nChgFaultsFinal As Integer
        Public nChgFaultsCumulative As Integer
        Public nChgExceptionsFinal As Integer
        Public nChgExceptionsCumulative As Integer
        Public nTerminationReason As Integer
        Public nBatteryVoltageFinal As Integer
        Public nInternalTempFinal As Integer
        ''' <summary>
        ''' Raw value as received from the charger, written to the BatteryTempFinal column without
        ''' scaling.
        ''' </summary>
        Public nBatteryTempFinalRaw As Integer
        ''' <summary>
        ''' Seconds, ten times the charger's tens-of-seconds count (see ConvertToChargeStruct).
        ''' </summary>
        Public nChgDurationSec As Integer
        Public nChgAH As Integer
        ''' <summary>
        ''' Long because ParseChargeEvents rebuilds both totals from a low and a high 16-bit word.
        ''' The duration is stored in tens of seconds, so only a multiple of 10 survives a write and
        ''' a read unchanged.
        ''' </summary>
        Public nTotChgDurationSec As Long
        Public nTotChgAH As Long
        Public nTotCharges As Integer
        Public nTotCompleteCharges As Integer
        Public nTotCompleteEqCharges As Integer
        Public nTotTerminatedAlgDisable As Integer
        Public nTotTerminatedACFail As Integer
        Public nTotTerminatedExtDisable As Integer
        Public nTotTerminatedDCOutOfRange As Integer
        Public nTotMaintenanceCycles As Integer
        Public nTotExceptionACBrownout As Integer
        Public nTotExceptionACOutOfRange As Integer
        Public nTotExceptionACUnderTemp As Integer
        Public nTotExceptionThermalCutback As Integer
        Public nTotExceptionThermalShutdown As Integer
        Public nTotFaultLowBatteryVoltage As Integer
        Public nTotFaultHighBatteryVoltage As Integer
        Public nTotFaultChgTimeout As Integer
        Public nTotFaultOverTemp As Integer
        Public nTotFaultBatteryDefective As Integer
        Public nTotFaultQuiQInternal As Integer
        Public nTotFaultBatteryTemp As Integer
        Public nPerCellFactor As Integer
        Public strAppVer As String

        Public Function Compare(x As ChargeEventStruct, y As ChargeEventStruct) As Integer Implements IComparer(Of ChargeEventStruct).Compare
            Return RetCompare(x, y)
        End Function

        Public Function CompareTo(other As ChargeEventStruct) As Integer Implements IComparable(Of ChargeEventStruct).CompareTo
            Return RetCompare(Me, other)
        End Function

        Private Function RetCompare(x As ChargeEventStruct, y As ChargeEventStruct) As Integer
            Dim result As Integer = 0

            Dim t1 As New DateTime
            Dim t2 As New DateTime
            ' Both dates start from one shared DateTime.Now value, and ExtractTime leaves a date
            ' unchanged when its text cannot be parsed. An unreadable time therefore sorts as the
            ' current moment, and two unreadable times compare equal instead of by two different
            ' clock reads.
            t1 = DateTime.Now
            t2 = t1
            ExtractTime(t1, x.timeUpload)
            ExtractTime(t2, y.timeUpload)
            result = Date.Compare(t1, t2)
            ' Tie-break on the event number: equal times with events 4 and 9 return a negative
            ' value, which orders event 4 first.
            If result = 0 Then
                result = x.nEventNum.CompareTo(y.nEventNum)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Short trace text: serial, event number, type and time joined by commas, then the
        ''' algorithm ID followed directly by the version with no comma between. For example, AlgID
        ''' 7 with nAlgVer 515 ends in "7v2.03".
        ''' </summary>
        Public Function OutString() As String
            Dim out As String = ""

            out = strChargerSN + ","
            out = out + nEventNum.ToString + ","
            out = out + nEventType.ToString + ","
            out = out + timeUpload + ","
            ' The high byte of nAlgVer is the major number and the low byte is the minor, printed
            ' with two digits: 515 = 2 * 256 + 3 gives v2.03.
            out = out + nAlgID.ToString + String.Format("v{0:D}.{1:D2}", nAlgVer >> 8, nAlgVer And 255)

            Return out
        End Function
    End Structure

    ''' <summary>
    ''' In-memory form of one SystemEventTable row, ordered like ChargeEventStruct: by the parsed
    ''' upload time, then by event number.
    ''' </summary>
    Public Structure SystemEventStruct
        Implements IComparer(Of SystemEventStruct)
        Implements IComparable(Of SystemEventStruct)
        Public strChargerSN As String
        Public nEventNum As Integer
        Public nEventType As Integer
        Public timeUpload As String
        ''' <summary>
        ''' Date and time stamps carried by the event itself, stored as integers in TmStampSysDate
        ''' and TmStampSysTime. Unlike timeUpload, they take part in the duplicate test of
        ''' IsSystemEventDuplicate.
        ''' </summary>
        Public nDateStamp As Integer
        Public nTimeStamp As Integer
        ''' <summary>
        ''' Charge event number taken from the raw event's nLastChgEventNumber.
        ''' </summary>
        Public nChgEventNum As Integer
        Public nAlgID As Integer
        Public nAlgVer As Integer
        ''' <summary>
        ''' May be Nothing in the raw event; IsSystemEventDuplicate treats Nothing as an empty code
        ''' and trims both sides before comparing.
        ''' </summary>
        Public strBattCode As String
        Public strAppVer As String

        Public Function Compare(x As SystemEventStruct, y As SystemEventStruct) As Integer Implements IComparer(Of SystemEventStruct).Compare
            Return RetCompare(x, y)
        End Function

        Public Function CompareTo(other As SystemEventStruct) As Integer Implements IComparable(Of SystemEventStruct).CompareTo
            Return RetCompare(Me, other)
        End Function

        ''' <summary>
        ''' Same rules as the charge structure: an unparsable upload time counts as the shared
        ''' current time, and ties are decided by event number.
        ''' </summary>
        Private Function RetCompare(x As SystemEventStruct, y As SystemEventStruct) As Integer
            Dim result As Integer = 0

            Dim t1 As New DateTime
            Dim t2 As New DateTime
            t1 = DateTime.Now
            t2 = t1
            ExtractTime(t1, x.timeUpload)
            ExtractTime(t2, y.timeUpload)
            result = Date.Compare(t1, t2)
            If result = 0 Then
                result = x.nEventNum.CompareTo(y.nEventNum)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Same layout as ChargeEventStruct.OutString; the date and time stamps, battery code and
        ''' application version are not included.
        ''' </summary>
        Public Function OutString() As String
            Dim out As String = ""

            out = strChargerSN + ","
            out = out + nEventNum.ToString + ","
            out = out + nEventType.ToString + ","
            out = out + timeUpload + ","
            out = out + nAlgID.ToString + String.Format("v{0:D}.{1:D2}", nAlgVer >> 8, nAlgVer And 255)

            Return out
        End Function

    End Structure

    ''' <summary>
    ''' In-memory form of one ProgramEventTable row, ordered by upload time and then by program
    ''' event number; nChgEventNum plays no part in the ordering.
    ''' </summary>
    Public Structure ProgramEventStruct
        Implements IComparer(Of ProgramEventStruct)
        Implements IComparable(Of ProgramEventStruct)
        Public strChargerSN As String
        Public nProgEventNum As Integer
        Public nProgEventType As Integer
        Public nProgEventSize As Integer
        ''' <summary>
        ''' Charge event number this program event refers to, copied from the raw event's
        ''' nChgEventNum.
        ''' </summary>
        Public nChgEventNum As Integer
        Public timeUpload As String
        Public nAlgID As Integer
        Public nAlgVer As Integer
        ''' <summary>
        ''' Parser version held as formatted text, e.g. major 1 and minor 5 become "v1.05". It is
        ''' stored in a VARCHAR column and compared as a string.
        ''' </summary>
        Public strParserVer As String
        ''' <summary>
        ''' Seconds, ten times the raw nChgDuration value.
        ''' </summary>
        Public nChargeDurationSec As Integer
        Public nAlgState As Integer
        Public nProgEventCode As Integer
        Public nCounter As Integer

        Public Function Compare(x As ProgramEventStruct, y As ProgramEventStruct) As Integer Implements IComparer(Of ProgramEventStruct).Compare
            Return RetCompare(x, y)
        End Function

        Public Function CompareTo(other As ProgramEventStruct) As Integer Implements IComparable(Of ProgramEventStruct).CompareTo
            Return RetCompare(Me, other)
        End Function

        Private Function RetCompare(x As ProgramEventStruct, y As ProgramEventStruct) As Integer
            Dim result As Integer = 0

            Dim t1 As New DateTime
            Dim t2 As New DateTime
            t1 = DateTime.Now
            t2 = t1
            ExtractTime(t1, x.timeUpload)
            ExtractTime(t2, y.timeUpload)
            result = Date.Compare(t1, t2)
            If result = 0 Then
                result = x.nProgEventNum.CompareTo(y.nProgEventNum)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Trace text of every field in column order, used only for output.
        ''' </summary>
        Public Function OutString() As String
            Dim out As String = ""

            out = strChargerSN + ","
            out = out + nProgEventNum.ToString + ","
            out = out + nProgEventType.ToString + ","
            out = out + nProgEventSize.ToString + ","
            out = out + nChgEventNum.ToString + ","
            out = out + timeUpload + ","
            out = out + nAlgID.ToString + String.Format("v{0:D}.{1:D2}", nAlgVer >> 8, nAlgVer And 255)
            out = out + strParserVer + ","
            out = out + nChargeDurationSec.ToString + ","
            out = out + nAlgState.ToString + ","
            out = out + nProgEventCode.ToString + ","
            out = out + nCounter.ToString

            Return out
        End Function
    End Structure

    ''' <summary>
    ''' Expected GetUpperBound of a split row, one less than the column count: 44 charge columns
    ''' give 43, 11 system columns give 10 and 13 program columns give 12. The Parse methods and
    ''' IsDuplicateRow test a row against the _DB values, so these must change whenever a column
    ''' array does.
    ''' </summary>
    Public UPPERBOUND_CHARGE_EVENT_DB As Integer = 43       'number of charge event columns in the event record, in the version of this DB
    Public UPPERBOUND_CHARGE_EVENT As Integer = 41           'same with SN and event number separated (for extracting real data from sql records)
    Public UPPERBOUND_SYSTEM_EVENT_DB As Integer = 10
    Public UPPERBOUND_SYSTEM_EVENT As Integer = 9
    Public UPPERBOUND_PROGRAM_EVENT_DB As Integer = 12
    Public UPPERBOUND_PROGRAM_EVENT As Integer = 12

    Private m_bgw As System.ComponentModel.BackgroundWorker = Nothing

    Private ArrPosChargerSN As Integer = 0
    Private ArrPosEventNumber As Integer = 1

    ''' <summary>
    ''' Zero-based positions in CHARGE_EVENT_COLUMNS, e.g. DB_IDX_DLTIME 3 is DownloadTime and
    ''' DB_IDX_PERCELLFACTOR 42 is nPerCellFactor. The numbers in the column array's comments count
    ''' from one, so '4 beside DownloadTime matches index 3.
    ''' </summary>
    Public DB_IDX_DLTIME As Integer = 3
    Public DB_IDX_ALGVERSION As Integer = 5
    Public DB_IDX_CHARGESTATUSFINAL As Integer = 6
    Public DB_IDX_CHARGESTATUSCUMUL As Integer = 7
    Public DB_IDX_CHARGEFAULTSFINAL As Integer = 8
    Public DB_IDX_CHARGEFAULTSCUMUL As Integer = 9
    Public DB_IDX_CHARGEEXCEPFINAL As Integer = 10
    Public DB_IDX_CHARGEEXCEPCUMUL As Integer = 11
    Public DB_IDX_TERMINATIONREASON As Integer = 12
    Public DB_IDX_CHGBATVOLTFINAL As Integer = 13
    Public DB_IDX_CHGINTERNALTEMPFINAL As Integer = 14
    Public DB_IDX_CHGBATTEMPFINAL As Integer = 15
    Public DB_IDX_CHGDURATDAYS As Integer = 16
    Public DB_IDX_CHGAH As Integer = 17

    ''' <summary>
    ''' Lifetime duration and amp-hours each take two INT columns, the low 16 bits and the 16 bits
    ''' above them. AddChargeEvent splits the values and ParseChargeEvents joins them, e.g. 70000
    ''' amp-hours are stored as low 4464 and high 1.
    ''' </summary>
    Public DB_IDX_TOTCHGDURAT10_LOW As Integer = 18
    Public DB_IDX_TOTCHGDURAT10_HIGH As Integer = 19
    Public DB_IDX_TOTAH_LOW As Integer = 20
    Public DB_IDX_TOTAH_HIGH As Integer = 21

    Public DB_IDX_PERCELLFACTOR As Integer = 42

    ''' <summary>
    ''' Column name and SQL type for each position, handed to DataBaseTableConfiguration to build
    ''' the CREATE TABLE text. The order is also the field order of the rows AddChargeEvent builds
    ''' and ParseChargeEvents reads.
    ''' </summary>
    Private CHARGE_EVENT_COLUMNS(,) As String = {
        {"ChargerSN", "VARCHAR"},
        {"EventNumber", "INT"},
        {"EventType", "INT"},
        {"DownloadTime", "TIMESTAMP"},                      '4
        {"AlgID", "INT"},
        {"AlgVersion", "INT"},
        {"ChargeStatusFinal", "INT"},
        {"ChargeStatusCumulative", "INT"},
        {"ChargeFaultsFinal", "INT"},
        {"ChargeFaultsCumulative", "INT"},
        {"ChargeExceptionsFinal", "INT"},
        {"ChargeExceptionsCumulative", "INT"},
        {"TerminationReason", "INT"},
        {"BatteryVoltageFinal", "INT"},                     '14
        {"InternalTempFinal", "INT"},
        {"BatteryTempFinal", "INT"},
        {"ChargeDurationSec", "INT"},
        {"ChargeAH", "INT"},
        {"TotChargeDurat10_Low", "INT"},                    '19
        {"TotChargeDurat10_High", "INT"},
        {"TotAH_Low", "INT"},
        {"TotAH_High", "INT"},
        {"TotNumCharges", "INT"},                           '23
        {"TotCompleteCharges", "INT"},
        {"TotCompleteEqCharges", "INT"},
        {"TotTerminatedAlgDisable", "INT"},
        {"TotTerminatedACFail", "INT"},
        {"TotTerminatedExtDisable", "INT"},
        {"TotTerminatedDCOutOfRange", "INT"},
        {"TotMaintenanceCycle", "INT"},
        {"TotExceptionACBrownout", "INT"},
        {"TotExceptionACOutOfRange", "INT"},
        {"TotExceptionUnderTemp", "INT"},
        {"TotExceptionThermalCutback", "INT"},
        {"TotExceptionThermalShutdown", "INT"},             '35
        {"TotFaultLowBatteryVoltage", "INT"},               '36
        {"TotFaultHighBatteryVoltage", "INT"},
        {"TotFaultChargeTimeout", "INT"},
        {"TotFaultOverTemp", "INT"},
        {"TotFaultBatteryDefective", "INT"},
        {"TotFaultQuiQInternal", "INT"},
        {"TotFaultBatteryTemperature", "INT"},
        {"nPerCellFactor", "INT"},
        {"AppVer", "VARCHAR"}
    }

    ''' <summary>
    ''' Zero-based positions in SYSTEM_EVENT_COLUMNS, e.g. 8 is AlgVersion and 9 is BattCode.
    ''' </summary>
    Public DB_IDX_SYSTEMEVENTTYPE As Integer = 2
    Public DB_IDX_SYSTEMDLTIME As Integer = 3
    Public DB_IDX_SYSTEMALGVERSION As Integer = 8
    Public DB_IDX_SYSTEMBATTCODE As Integer = 9

    ''' <summary>
    ''' System row layout. The serial and event number columns are named ChargerSNSys and
    ''' EventNumberSys, so SQL against this table must use those names instead of ChargerSN and
    ''' EventNumber, as DoesSerialNumberExist, ReadSNEventRecords and GetLatestRecord do.
    ''' </summary>
    Private SYSTEM_EVENT_COLUMNS(,) As String = {
        {"ChargerSNSys", "VARCHAR"},
        {"EventNumberSys", "INT"},
        {"EventTypeSys", "INT"},
        {"DownloadTime", "TIMESTAMP"},                      '4
        {"TmStampSysDate", "INT"},                          '5
        {"TmStampSysTime", "INT"},                          '6
        {"ChgEventNumberSys", "INT"},                       '7
        {"AlgID", "INT"},
        {"AlgVersion", "INT"},
        {"BattCode", "VARCHAR"},
        {"AppVer", "VARCHAR"}                               '11
    }

    ''' <summary>
    ''' Zero-based positions in PROGRAM_EVENT_COLUMNS, e.g. 5 is DownloadTime and 12 is CounterVal.
    ''' </summary>
    Public DB_IDX_PROGEVTTYPE As Integer = 2
    Public DB_IDX_PROGCHGEVT As Integer = 4
    Public DB_IDX_PROGDLTIME As Integer = 5
    Public DB_IDX_PROGEVTCODE As Integer = 11
    Public DB_IDX_PROGCOUNTER As Integer = 12

    ''' <summary>
    ''' Program row layout, matching AddProgramEvent and ParseProgramEvents field by field.
    ''' </summary>
    Private PROGRAM_EVENT_COLUMNS(,) As String = {
        {"ChargerSN", "VARCHAR"},
        {"ProgEventNum", "INT"},
        {"ProgEventType", "INT"},
        {"ProgEventSize", "INT"},
        {"ChargeEventNum", "INT"},
        {"DownloadTime", "TIMESTAMP"},
        {"AlgID", "INT"},
        {"AlgVersion", "INT"},
        {"ParserVersion", "VARCHAR"},
        {"ChargeDuration", "INT"},
        {"AlgState", "INT"},
        {"ProgEventCode", "INT"},
        {"CounterVal", "INT"}                       '12
    }

    ''' <summary>
    ''' Table configurations built from the names and column arrays above. Field initializers run in
    ''' declaration order, so these must stay below the arrays they read, or they would see Nothing.
    ''' GetTable picks one by record type, and CreateTables asks them for the column list.
    ''' </summary>
    Private m_chargeEvents As New DataBaseTableConfiguration(CHGEVENT_TABLE_NAME, CHARGE_EVENT_COLUMNS)
    Private m_systemEvents As New DataBaseTableConfiguration(CHGSYSTEM_TABLE_NAME, SYSTEM_EVENT_COLUMNS)
    Private m_programEvents As New DataBaseTableConfiguration(PROGEVENT_TABLE_NAME, PROGRAM_EVENT_COLUMNS)

    ''' <summary>
    ''' Chooses the table and its column names; GetTable maps any value other than System or Program
    ''' to the charge table.
    ''' </summary>
    Public Enum QuiQClubRecordType
        Charge
        System
        Program
    End Enum

    ''' <summary>
    ''' Date order of the current culture, as worked out by DetermineDMY.
    ''' </summary>
    Public Enum InternalTimeFormat
        DayMonthYear
        MonthDayYear
    End Enum

    ''' <summary>
    ''' Shared by all instances and overwritten by each constructor, so the database opened last
    ''' decides its value.
    ''' </summary>
    Public Shared gDateTimeFormat As InternalTimeFormat = InternalTimeFormat.DayMonthYear
    ''' <summary>
    ''' For each table, issues the CREATE TABLE, two CREATE INDEX statements and one CREATE VIEW, in
    ''' that order, so each index and view refers to a table that was created first. Each view keeps
    ''' the highest event number per serial, e.g. events 3, 8 and 5 for one charger leave 8. It runs
    ''' on every construction.
    ''' </summary>
    Protected Sub CreateTables()

        Command("CREATE TABLE " & m_chargeEvents.TableName() & "(" & m_chargeEvents.GetCreateTableString() & ")", True)

        Command("CREATE INDEX ChargerSNIndex ON " & m_chargeEvents.TableName() & " (ChargerSN ASC)", True)
        Command("CREATE INDEX EventNumberIndex ON " & m_chargeEvents.TableName() & " (EventNumber ASC)", True)

        Command("CREATE VIEW Last" & m_chargeEvents.TableName().Replace("Table", "View") & " AS SELECT ChargerSN,MAX(EventNumber) AS EventNumber FROM ChargeEventTable GROUP BY ChargerSN", True)

        Command("CREATE TABLE " & m_systemEvents.TableName() & "(" & m_systemEvents.GetCreateTableString() & ")", True)

        Command("CREATE INDEX ChargerSNSysIndex ON " & m_systemEvents.TableName() & " (ChargerSNSys ASC)", True)
        Command("CREATE INDEX EventNumberSysIndex ON " & m_systemEvents.TableName() & " (EventNumberSys ASC)", True)

        Command("CREATE VIEW Last" & m_systemEvents.TableName().Replace("Table", "View") & " AS SELECT ChargerSNSys,MAX(EventNumberSys) AS EventNumberSys FROM SystemEventTable GROUP BY ChargerSNSys", True)

        Command("CREATE TABLE " & m_programEvents.TableName() & "(" & m_programEvents.GetCreateTableString() & ")", True)

        Command("CREATE INDEX ChargerSNIndex2 ON " & m_programEvents.TableName() & " (ChargerSN ASC)", True)
        Command("CREATE INDEX ProgEventNumIndex ON " & m_programEvents.TableName() & " (ProgEventNum ASC)", True)

        Command("CREATE VIEW Last" & m_programEvents.TableName().Replace("Table", "View") & " AS SELECT ChargerSN,MAX(ProgEventNum) AS ProgEventNum FROM ProgramEventTable GROUP BY ChargerSN", True)

    End Sub

    ''' <summary>
    ''' Empties the three tables but leaves their structure, indexes and views in place; ClearDB
    ''' calls it.
    ''' </summary>
    Protected Function RemoveAll() As Boolean
        Command("DELETE * FROM ChargeEventTable")
        Command("DELETE * FROM SystemEventTable")
        Command("DELETE * FROM ProgramEventTable")
    End Function

    ''' <summary>
    ''' Opens fileName through the base class and keeps the worker. It then sets the shared date
    ''' order before creating the tables. AddDatabase, WriteToFileDB and GetRecords build a second
    ''' instance this way on another file, which resets the shared flag and runs CreateTables on
    ''' that file too.
    ''' </summary>
    Public Sub New(ByVal fileName As String, ByRef bgw As BackgroundWorker)
        MyBase.New(fileName)

        m_bgw = bgw

        gDateTimeFormat = DetermineDMY()
        CreateTables()
    End Sub

    ''' <summary>
    ''' Path of the working database file in the application's startup folder; FileOverwrite copies
    ''' from this path.
    ''' </summary>
    Public Shared Function GetFileName() As String
        GetFileName = IO.Path.Combine(Application.StartupPath, "TelneRioDB.mdb")
        Trace.WriteLine(GetFileName)
    End Function

    ''' <summary>
    ''' Adds each non-blank line through AddRow on the table chosen by rType, without any duplicate
    ''' check. A header line is passed over and the first Failed result stops the loop. The value
    ''' returned is the result of the last line handled, so an empty or all-blank array returns
    ''' Success.
    ''' </summary>
    Public Function AddEventRecords(ByRef records() As String, ByVal rType As QuiQClubRecordType) As AddRecordResult
        Dim result As AddRecordResult = AddRecordResult.Success
        For Each record As String In records
            If record.Trim = "" Then Continue For
            result = Me.AddRow(record, GetTable(rType))
            If result = AddRecordResult.Header Then
                Continue For
            ElseIf result = AddRecordResult.Failed Then
                Exit For
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Traces the record, then checks the store. A charge row of exactly 44 fields goes to the
    ''' inherited RowExists, and a system row of exactly 11 fields is parsed and compared by
    ''' IsSystemEventDuplicate. Any other type or field count, and any parse error, leaves the
    ''' result False, so the row is passed on to AddRow.
    ''' </summary>
    Private Function IsDuplicateRow(ByVal record As String, ByVal rType As QuiQClubRecordType) As Boolean
        IsDuplicateRow = False

        Dim warning As String = ""
        Dim arrParse() As String = record.Split(",")
        ' Echoes the fields joined by commas to the trace output, with no comma after the last
        ' one.
        For i As Integer = 0 To arrParse.GetUpperBound(0)
            Trace.Write(CStr(arrParse.GetValue(i)))
            If i <> arrParse.GetUpperBound(0) Then
                Trace.Write(",")
            End If
        Next

        Trace.WriteLine("")

        Try
            If (rType = QuiQClubRecordType.Charge AndAlso arrParse.GetUpperBound(0) = UPPERBOUND_CHARGE_EVENT_DB) Then
                Return RowExists(arrParse, GetTable(rType))
            ElseIf (rType = QuiQClubRecordType.System AndAlso arrParse.GetUpperBound(0) = UPPERBOUND_SYSTEM_EVENT_DB) Then
                Dim sysEvent As SystemEventStruct = New SystemEventStruct()
                sysEvent.strChargerSN = CStr(arrParse.GetValue(0))
                sysEvent.nEventNum = Convert.ToInt32(CStr(arrParse.GetValue(1)))
                sysEvent.nEventType = Convert.ToInt32(CStr(arrParse.GetValue(2)))
                sysEvent.timeUpload = CStr(arrParse.GetValue(3))
                sysEvent.nDateStamp = Convert.ToInt32(CStr(arrParse.GetValue(4)))
                sysEvent.nTimeStamp = Convert.ToInt32(CStr(arrParse.GetValue(5)))
                sysEvent.nChgEventNum = Convert.ToInt32(CStr(arrParse.GetValue(6)))
                sysEvent.nAlgID = Convert.ToInt32(CStr(arrParse.GetValue(7)))
                sysEvent.nAlgVer = Convert.ToInt32(CStr(arrParse.GetValue(8)))
                sysEvent.strBattCode = CStr(arrParse.GetValue(9))
                sysEvent.strAppVer = CStr(arrParse.GetValue(10))
                Return IsSystemEventDuplicate(sysEvent)
            End If
        Catch ex As Exception
            Trace.WriteLine("problem parsing records to check for duplicates in database!")
        End Try

    End Function

    ''' <summary>
    ''' Inserts one comma-joined row unless IsDuplicateRow reports it; for a duplicate it returns
    ''' DuplicateRecordFound and writes nothing.
    ''' </summary>
    Public Function AddEventRecord(ByVal record As String, ByVal rType As QuiQClubRecordType) As AddRecordResult
        AddEventRecord = AddRecordResult.Success

        If Not IsDuplicateRow(record, rType) Then
            AddEventRecord = AddRow(record, GetTable(rType))
        Else
            AddEventRecord = AddRecordResult.DuplicateRecordFound
        End If

    End Function

    ''' <summary>
    ''' Counts the serial's rows in the charge table, or in the system table under its own column
    ''' name when rType is System; Program also counts in the charge table here. SqlText doubles
    ''' quotes, so O'Neil is sent as O''Neil.
    ''' </summary>
    Public Function DoesSerialNumberExist(ByRef chargerSN As String, ByVal rType As QuiQClubRecordType) As Boolean
        Dim tc As DataBaseTableConfiguration = m_chargeEvents
        Dim SNVar As String = "ChargerSN"  'what the SN column is called
        If rType = QuiQClubRecordType.System Then
            tc = m_systemEvents
            SNVar = "ChargerSNSys"
        End If

        Dim nVal As Integer = CommandScalar("SELECT COUNT(*) FROM " & tc.TableName() & " WHERE " & SNVar & " = '" & SqlText(chargerSN) & "'")
        If (nVal > 0) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Counts distinct serials through a subquery. Only System uses the renamed column, so Program
    ''' counts ChargerSN in the program table.
    ''' </summary>
    Public Function TotalUniqueChargers(ByVal rType As QuiQClubRecordType) As Integer
        Dim SNVar As String = If(rType = QuiQClubRecordType.System, "ChargerSNSys", "ChargerSN")
        Return CommandScalar("SELECT COUNT(*) FROM (SELECT DISTINCT " & SNVar & " FROM " & GetTable(rType).TableName() & ")")
    End Function

    ''' <summary>
    ''' Collects the first comma field of each element into listSN, skipping values already present
    ''' by a linear scan, so the list keeps first-seen order. Elements are taken from index 0 with
    ''' no header test. Any exception stops the scan and returns False, keeping what was collected
    ''' so far.
    ''' </summary>
    Private Function ReadAllSN(ByRef arrAll() As String, ByRef listSN As Collections.Generic.List(Of String)) As Boolean

        Try
            For i As Integer = 0 To arrAll.Count() - 1
                Dim str As String = arrAll.GetValue(i)
                Dim arrAllVal() As String = Split(str, ",")
                Dim chargerSN As String = arrAllVal.GetValue(0)
                Dim bDupe As Boolean = False
                For j As Integer = 0 To listSN.Count - 1
                    If (chargerSN = listSN(j)) Then
                        bDupe = True
                        Exit For
                    End If
                Next

                If (bDupe = False) Then
                    listSN.Add(chargerSN)
                End If
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
            Return False
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Merges serials from the charge table and then the system table into one list without
    ''' repeats. OrElse skips the system scan when the charge scan fails, and bOK is then False; the
    ''' list gathered so far is returned either way.
    ''' </summary>
    Public Function ReadAllChargerSN(ByRef bOK As Boolean) As System.Collections.Generic.List(Of String)
        Dim chargeEventRecords() As String = ReadAllEventRecords(QuiQClubRecordType.Charge)
        Dim systemEventRecords() As String = ReadAllEventRecords(QuiQClubRecordType.System)

        Dim listSN As New Collections.Generic.List(Of String)

        If (Not ReadAllSN(chargeEventRecords, listSN) OrElse Not ReadAllSN(systemEventRecords, listSN)) Then
            bOK = False
            Return listSN
        End If

        bOK = True
        Return listSN

    End Function

    ''' <summary>
    ''' Returns the raw comma-joined rows of one serial from the chosen table as ReadAllRecords
    ''' gives them, header included.
    ''' </summary>
    Public Function ReadSNEventRecords(ByVal strSN As String, ByVal rType As QuiQClubRecordType) As String()
        Dim tc As DataBaseTableConfiguration = GetTable(rType)
        Dim SNVar As String = ""  'what the SN column is called

        If (rType = QuiQClubRecordType.System) Then
            SNVar = "ChargerSNSys"
        Else
            SNVar = "ChargerSN"
        End If

        Return ReadAllRecords("SELECT * FROM " & tc.TableName() & " WHERE " & SNVar & "='" & SqlText(strSN) & "'")
    End Function

    ''' <summary>
    ''' Reads the rows for one serial and event number. Index 0 is the header, so an upper bound
    ''' above 0 means at least one data row, and only row 1 is parsed.
    ''' </summary>
    Public Function GetChargeEventRecordStruct(ByVal strSN As String, ByVal nEventID As Integer) As ChargeEventStruct

        Dim tc As DataBaseTableConfiguration = GetTable(QuiQClubRecordType.Charge)
        Dim SNVar As String = "ChargerSN"  'what the SN column is called
        Dim EventNumVar As String = "EventNumber" 'what the event Num column is called

        Dim strRecord As String() = ReadAllRecords("SELECT * FROM " & tc.TableName() & " WHERE " & SNVar & "='" & SqlText(strSN) & "' AND " & EventNumVar & "=" & nEventID.ToString)


        Dim strValue As String = ""

        If (strRecord.GetUpperBound(0) > 0) Then
            Dim vals() As String = CStr(strRecord.GetValue(1)).Split(",")
            Dim chargeEvent As ChargeEventStruct = New ChargeEventStruct
            If (ParseChargeEvents(chargeEvent, vals)) Then

                Return chargeEvent
            End If

        End If

        ' With no matching row or a parse failure this gives a default structure: zero numbers and
        ' Nothing strings.
        Return Nothing

    End Function

    ''' <summary>
    ''' Same lookup as GetChargeEventRecordStruct, but it returns only the lifetime amp-hour figure
    ''' as text.
    ''' </summary>
    Public Function GetChargeEventRecord(ByVal strSN As String, ByVal nEventID As Integer) As String

        Dim tc As DataBaseTableConfiguration = GetTable(QuiQClubRecordType.Charge)
        Dim SNVar As String = "ChargerSN"  'what the SN column is called
        Dim EventNumVar As String = "EventNumber" 'what the event Num column is called

        Dim strRecord As String() = ReadAllRecords("SELECT * FROM " & tc.TableName() & " WHERE " & SNVar & "='" & SqlText(strSN) & "' AND " & EventNumVar & "=" & nEventID.ToString)


        Dim strValue As String = ""

        If (strRecord.GetUpperBound(0) > 0) Then
            Dim vals() As String = CStr(strRecord.GetValue(1)).Split(",")
            Dim chargeEvent As New ChargeEventStruct
            If (ParseChargeEvents(chargeEvent, vals)) Then
                ' The lifetime amp-hours are passed through TorvaNo.Utilities.Q2 and formatted
                ' with two decimals. The result stays "" when no row parses.
                strValue = String.Format("{0:F2}", TorvaNo.Utilities.Q2(chargeEvent.nTotChgAH))
            End If

        End If

        Return strValue

    End Function

    ''' <summary>
    ''' All system rows sorted by serial, download time and event number. CacheSystemEventTable
    ''' relies on this order, so that for a repeated serial and number the latest download
    ''' overwrites the earlier ones.
    ''' </summary>
    Public Function GetAllSystemEventsSorted() As String()
        Dim tc As DataBaseTableConfiguration = GetTable(QuiQClubRecordType.System)

        Dim strOrderSpec As String = " ORDER BY " & "ChargerSNSys" & ", " & "DownloadTime" & ", " & "EventNumberSys"

        Return ReadAllRecords("SELECT * FROM " & tc.TableName() & strOrderSpec)
    End Function

    ''' <summary>
    ''' Charge rows in the same order, used the same way by CacheChargeEventTable.
    ''' </summary>
    Public Function GetAllChargeEventsSorted() As String()
        Dim tc As DataBaseTableConfiguration = GetTable(QuiQClubRecordType.Charge)

        Dim strOrderSpec As String = " ORDER BY " & "ChargerSN" & ", " & "DownloadTime" & ", " & "EventNumber"

        Return ReadAllRecords("SELECT * FROM " & tc.TableName() & strOrderSpec)

    End Function

    ''' <summary>
    ''' Program rows, with the charge event number as a fourth sort key.
    ''' </summary>
    Public Function GetAllProgramEventsSorted() As String()
        Dim tc As DataBaseTableConfiguration = GetTable(QuiQClubRecordType.Program)

        Dim strOrderSpec As String = " ORDER BY " & "ChargerSN" & ", " & "DownloadTime" & ", " & "ProgEventNum" & ", " & "ChargeEventNum"

        Return ReadAllRecords("SELECT * FROM " & tc.TableName() & strOrderSpec)

    End Function

    ''' <summary>
    ''' Every row of the chosen table, unsorted, header first.
    ''' </summary>
    Public Function ReadAllEventRecords(ByVal rType As QuiQClubRecordType) As String()
        Dim tc As DataBaseTableConfiguration = GetTable(rType)
        Return ReadAllRecords("SELECT * FROM " & tc.TableName())
    End Function

    ''' <summary>
    ''' Selects only the event number column for the serial, so each element is a bare number, or
    ''' the column name in the header, which is skipped. It keeps the largest value above 0 and
    ''' returns that element's text: "3", "9" and "5" give "9". With no rows, or only zero or
    ''' negative numbers, it returns "". Elements that fail to convert are traced and skipped.
    ''' </summary>
    Public Function GetLatestRecord(ByVal chargerSN As String, ByVal rType As QuiQClubRecordType) As String
        Dim tc As DataBaseTableConfiguration = GetTable(rType)
        Dim arrAll() As String = Nothing
        If rType = QuiQClubRecordType.System Then
            arrAll = ReadAllRecords("SELECT EventNumberSys FROM " & tc.TableName() & " WHERE ChargerSNSys='" & SqlText(chargerSN) & "'")
        Else
            arrAll = ReadAllRecords("SELECT EventNumber FROM " & tc.TableName() & " WHERE ChargerSN='" & SqlText(chargerSN) & "'")
        End If

        Dim nAll As Integer = arrAll.Count()

        'loop through all sn to find highest event number record for designated charger
        Dim nMaxEventNum As Integer = 0
        Dim nMaxEventNumIdx As Integer = -1
        For i As Integer = 0 To nAll - 1
            Dim str As String = arrAll.GetValue(i)
            Try
                If (str = "EventNumber" OrElse str = "EventNumberSys") Then
                    Continue For
                End If

                Dim nEventNum As Integer = Convert.ToInt32(str)
                If (nEventNum > nMaxEventNum) Then
                    nMaxEventNum = nEventNum
                    nMaxEventNumIdx = i
                End If
            Catch ex As Exception
                Trace.WriteLine("GetLatestRecord call threw exception")
            End Try


        Next

        Dim ret As String = ""
        If (nMaxEventNumIdx > -1) Then
            ret = arrAll.GetValue(nMaxEventNumIdx)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Appends each charge row that parses to listChargeEvents, starting at index 1 to pass the
    ''' header. One structure variable is reused: ParseChargeEvents resets it each time and List.Add
    ''' stores a copy of the value, so earlier entries do not change. Rows that fail to parse are
    ''' dropped, and the result is True regardless.
    ''' </summary>
    Public Function GetAllChargeEvents(ByVal listChargeEvents As List(Of ChargeEventStruct)) As Boolean
        Dim arrAll() As String = ReadAllEventRecords(QuiQClubRecordType.Charge)

        'to extract data
        Dim chgEvent As New ChargeEventStruct
        For i As Integer = 1 To arrAll.GetUpperBound(0)
            Dim str As String = arrAll.GetValue(i)
            Dim arrAllVal() As String = str.Split(",")

            If (ParseChargeEvents(chgEvent, arrAllVal)) Then
                listChargeEvents.Add(chgEvent)
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Builds ORDER BY from the grid's sort list in list order, mapping each nIndex through
    ''' strNames, whose valid range is 0 to 38. For example, {1 ascending, 2 descending} gives "
    ''' ORDER BY EventNumber ASC,DownloadTime DESC". An nIndex outside that range throws on the
    ''' array access. Parsed rows are appended as in GetAllChargeEvents.
    ''' </summary>
    Public Function GetAllChargeEventsSorted(ByVal listChargeEvents As List(Of ChargeEventStruct), ByRef sortDescription As List(Of DataGridComparer.SortOrderDescStruct)) As Boolean
        Dim strNames() As String = {"ChargerSN", "EventNumber", "DownloadTime", "ChargeAH", "TotAH_Low", "AlgID", "ChargeStatusFinal", "ChargeStatusCumulative", "ChargeFaultsFinal", "ChargeFaultsCumulative", "ChargeExceptionsFinal", "ChargeExceptionsCumulative", "TerminationReason", "BatteryVoltageFinal", "InternalTempFinal", "BatteryTempFinal", "ChargeDurationSec", "TotChargeDurat10_Low", "TotNumCharges", "TotCompleteCharges", "TotCompleteEqCharges", "TotTerminatedAlgDisable", "TotTerminatedACFail", "TotTerminatedExtDisable", "TotTerminatedDCOutOfRange", "TotMaintenanceCycle", "TotExceptionACBrownout", "TotExceptionACOutOfRange", "TotExceptionUnderTemp", "TotExceptionThermalCutback", "TotExceptionThermalShutdown", "TotFaultLowBatteryVoltage", "TotFaultHighBatteryVoltage", "TotFaultChargeTimeout", "TotFaultOverTemp", "TotFaultBatteryDefective", "TotFaultQuiQInternal", "TotFaultBatteryTemperature", "EventType"}

        Dim strOrderSpec As String = " ORDER BY "
        For i As Integer = 0 To sortDescription.Count - 1
            Dim sdo As DataGridComparer.SortOrderDescStruct = sortDescription.Item(i)
            If (sdo.bAscending) Then
                strOrderSpec = strOrderSpec & strNames(sdo.nIndex) & " ASC,"
            Else
                strOrderSpec = strOrderSpec & strNames(sdo.nIndex) & " DESC,"
            End If
        Next

        ' Drops the trailing comma. With an empty list this cuts " ORDER BY " to " ORDER BY",
        ' which the next check replaces with an empty string.
        strOrderSpec = strOrderSpec.Substring(0, strOrderSpec.Length - 1)

        If (sortDescription.Count = 0) Then
            strOrderSpec = ""
        End If

        Dim arrAll() As String = ReadAllRecords("SELECT * FROM ChargeEventTable" & strOrderSpec)

        'to extract data
        Dim chgEvent As New ChargeEventStruct
        For i As Integer = 1 To arrAll.GetUpperBound(0)
            Dim str As String = arrAll.GetValue(i)
            Dim arrAllVal() As String = str.Split(",")

            If (ParseChargeEvents(chgEvent, arrAllVal)) Then
                listChargeEvents.Add(chgEvent)
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Program counterpart of GetAllChargeEvents: rows from index 1 that parse are appended, and
    ''' the result is True regardless.
    ''' </summary>
    Public Function GetAllProgramEvents(ByVal listProgEvents As List(Of ProgramEventStruct)) As Boolean
        Dim arrAll() As String = ReadAllEventRecords(QuiQClubRecordType.Program)

        'to extract data
        Dim progEvent As New ProgramEventStruct
        For i As Integer = 1 To arrAll.GetUpperBound(0)
            Dim str As String = arrAll.GetValue(i)
            Dim arrAllVal() As String = str.Split(",")

            If (ParseProgramEvents(progEvent, arrAllVal)) Then
                listProgEvents.Add(progEvent)
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Formats one fixed DateTime with the current culture's short date pattern and looks at the
    ''' first two characters. "11" selects MonthDayYear and "22" selects DayMonthYear; any other
    ''' start keeps the default, DayMonthYear.
    ''' </summary>
    Private Function DetermineDMY() As InternalTimeFormat
        DetermineDMY = InternalTimeFormat.DayMonthYear

        Dim myDateTime As New DateTime(633629088000000000)
        Dim dtfi As System.Globalization.DateTimeFormatInfo = My.Application.Culture.DateTimeFormat
        Dim strDate As String = myDateTime.ToString("d", dtfi)
        Dim strDateVal As String = Left(strDate, 2)

        If (strDateVal = "11") Then
            DetermineDMY = InternalTimeFormat.MonthDayYear
        ElseIf (strDateVal = "22") Then
            DetermineDMY = InternalTimeFormat.DayMonthYear
        End If

    End Function

    ''' <summary>
    ''' Reads an upload time back into dt: the GetTimeString form "yyyy-MM-dd HH.mm.ss" of the
    ''' structures filled by ConvertTo...Struct, or the text ReadAllRecords makes of a DownloadTime
    ''' value, which is the date in the current culture (the date alone at midnight). Returns False
    ''' and leaves dt as it was when strTime is neither.
    ''' </summary>
    Public Shared Function ExtractTime(ByRef dt As DateTime, ByVal strTime As String) As Boolean
        Dim parsed As DateTime
        If DateTime.TryParseExact(strTime, "yyyy-MM-dd HH.mm.ss", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, parsed) _
            OrElse DateTime.TryParse(strTime, Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None, parsed) Then
            dt = parsed
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' True when the latest AddEvents call recorded this serial and event number. The key is built
    ''' as it is there, so the serial given here must match the charger's SerialNumber text. Any
    ''' exception gives False.
    ''' </summary>
    Public Function GetIsConnectedChargeEvent(ByRef chgEvent As ChargeEventStruct) As Boolean

        Try

            Dim strKey As String = chgEvent.strChargerSN & chgEvent.nEventNum
            Dim existingChargeEvent As ChargeEventStruct
            Return m_listConnectedChargeEvents.TryGetValue(strKey, existingChargeEvent)

        Catch ex As Exception

            Return False

        End Try
    End Function

    ''' <summary>
    ''' System counterpart of GetIsConnectedChargeEvent, looking in the system dictionary with the
    ''' same key form.
    ''' </summary>
    Public Function GetIsConnectedSystemEvent(ByRef sysEvent As SystemEventStruct) As Boolean
        Try

            Dim strKey As String = sysEvent.strChargerSN & sysEvent.nEventNum
            Dim existingSysEvent As SystemEventStruct
            Return m_listConnectedSystemEvents.TryGetValue(strKey, existingSysEvent)

        Catch ex As Exception

            Return False

        End Try
    End Function

    ''' <summary>
    ''' Stores each system, charge and program event of the charger that is not yet present. The
    ''' three caches are filled first and are not refreshed by the loops, so the duplicate test sees
    ''' the tables as they were when the call began. For each event that converts, a
    ''' serial-and-number key already in the cache means the event is skipped. Otherwise any stored
    ''' row with that number is deleted and the new row inserted. The call returns False when no
    ''' system or charge event was added.
    ''' </summary>
    Public Function AddEvents(ByRef qc As TorvaNo.Communications.QuiqCharger, ByVal uploadTime As DateTime, ByVal strSN As String, ByVal strAppVer As String, ByRef bAddedSystemEvents As Boolean, ByRef bAddedChargeEvents As Boolean, ByRef bAddedProgramEvents As Boolean) As Boolean
        Dim listSys As List(Of TorvaNo.Communications.QuiqCharger.RawGeneralSystemEvent) = qc.SystemEvents

        Dim listChgEvents As List(Of TorvaNo.Communications.QuiqCharger.RawChargeEvent) = qc.ChargeEvents

        Dim listProgEvents As List(Of TorvaNo.Communications.QuiqCharger.RawProgramEvent) = qc.ProgramEvents

        'Precache all three tables to speed doubles scan for loop
        CacheChargeEventTable()
        CacheSystemEventTable()
        CacheProgramEventTable()

        ' Only system and charge events are tracked as connected; program events are not.
        m_listConnectedSystemEvents.Clear()
        m_listConnectedChargeEvents.Clear()

        ' Each flag becomes True only through an insert made in this call.
        bAddedSystemEvents = False
        bAddedChargeEvents = False
        bAddedProgramEvents = False

        Dim sysEvent As New SystemEventStruct
        Dim chgEvent As New ChargeEventStruct
        Dim progEvent As New ProgramEventStruct

        Dim nMaxSysEvent As Integer = 0
        Dim nMaxChgEvent As Integer = 0
        Dim nMaxProgEvent As Integer = 0

        'update all records
        For i As Integer = 0 To listSys.Count - 1
            If (ConvertToSystemStruct(listSys(i), sysEvent, uploadTime, strSN, strAppVer)) Then
                If Not IsSystemEventDuplicateCached(sysEvent) Then
                    ' Deleting first keeps one row per serial and event number when the insert
                    ' follows.
                    RemoveSystemEvent(sysEvent.nEventNum, strSN)
                    AddSystemEvent(sysEvent)
                    bAddedSystemEvents = True
                End If
                If (sysEvent.nEventNum > nMaxSysEvent) Then
                    nMaxSysEvent = sysEvent.nEventNum
                End If
            End If

            ' The event is recorded whether or not conversion succeeded, under qc.SerialNumber()
            ' rather than strSN. When a key repeats within one upload, the first event recorded
            ' stays.
            Dim dictStr As String = qc.SerialNumber() & sysEvent.nEventNum
            Dim existingSysEvent As SystemEventStruct
            If (Not m_listConnectedSystemEvents.TryGetValue(dictStr, existingSysEvent)) Then
                m_listConnectedSystemEvents.Add(dictStr, sysEvent)
            End If
        Next

        For i As Integer = 0 To listChgEvents.Count - 1
            If (ConvertToChargeStruct(listChgEvents(i), chgEvent, uploadTime, strSN, strAppVer)) Then
                If Not IsChargeEventDuplicateCached(chgEvent) Then
                    RemoveChargeEvent(chgEvent.nEventNum, strSN)
                    AddChargeEvent(chgEvent)
                    bAddedChargeEvents = True
                End If
                If (chgEvent.nEventNum > nMaxChgEvent) Then
                    nMaxChgEvent = chgEvent.nEventNum
                End If
            End If

            Dim dictStr As String = qc.SerialNumber() & chgEvent.nEventNum
            Dim existingChargeEvent As ChargeEventStruct
            If (Not m_listConnectedChargeEvents.TryGetValue(dictStr, existingChargeEvent)) Then
                m_listConnectedChargeEvents.Add(dictStr, chgEvent)
            End If
        Next

        'update all program events
        For i As Integer = 0 To listProgEvents.Count - 1
            ' Program events are stored the same way, but they are not recorded as connected and
            ' do not affect the return value.
            If (ConvertToProgramStruct(listProgEvents(i), progEvent, uploadTime, strSN, strAppVer)) Then
                If Not IsProgramEventDuplicateCached(progEvent) Then
                    RemoveProgramEvent(progEvent.nProgEventNum, strSN)
                    AddProgramEvent(progEvent)
                    bAddedProgramEvents = True
                End If
                If (progEvent.nProgEventNum > nMaxProgEvent) Then
                    nMaxProgEvent = progEvent.nProgEventNum
                End If
            End If
        Next

        If (Not bAddedSystemEvents AndAlso Not bAddedChargeEvents) Then
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Deletes the serial's system events numbered above nSysEventUpper: 100 removes 101 and up and
    ''' keeps 100. Errors from Command are traced and give False.
    ''' </summary>
    Public Function LimitSystemEventsInDB(ByVal nSysEventUpper As Integer, ByVal strSN As String) As Boolean
        Dim bOK As Boolean = False
        Try
            Command("DELETE * FROM SystemEventTable WHERE ChargerSNSys='" & SqlText(strSN) & "' AND EventNumberSys>" & nSysEventUpper.ToString())
            bOK = True

        Catch ex As Exception
            Trace.WriteLine(ex.Message())
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Deletes the stored system event with this serial and number, so AddEvents can insert the new
    ''' copy without two rows sharing the key.
    ''' </summary>
    Private Function RemoveSystemEvent(ByVal nEventNum As Integer, ByVal strSN As String) As Boolean
        Dim bOK As Boolean = False
        Try
            Command("DELETE * FROM SystemEventTable WHERE ChargerSNSys='" & SqlText(strSN) & "' AND EventNumberSys=" & nEventNum.ToString())
            bOK = True

        Catch ex As Exception
            Trace.WriteLine(ex.Message())
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Charge counterpart of LimitSystemEventsInDB: rows numbered above nChgEventUpper for the
    ''' serial are deleted.
    ''' </summary>
    Public Function LimitChargeEventsInDB(ByVal nChgEventUpper As Integer, ByVal strSN As String) As Boolean
        Dim bOK As Boolean = False
        Try
            Command("DELETE * FROM ChargeEventTable WHERE ChargerSN='" & SqlText(strSN) & "' AND EventNumber>" & nChgEventUpper.ToString())
            bOK = True

        Catch ex As Exception
            Trace.WriteLine(ex.Message())
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Deletes the one stored charge event with this serial and number before AddEvents inserts its
    ''' replacement.
    ''' </summary>
    Private Function RemoveChargeEvent(ByVal nEventNum As Integer, ByVal strSN As String) As Boolean
        Dim bOK As Boolean = False
        Try
            Command("DELETE * FROM ChargeEventTable WHERE ChargerSN='" & SqlText(strSN) & "' AND EventNumber=" & nEventNum.ToString())
            bOK = True

        Catch ex As Exception
            Trace.WriteLine(ex.Message())
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Deletes by serial and program event number only, so every program row sharing these goes,
    ''' whatever its charge event number.
    ''' </summary>
    Private Function RemoveProgramEvent(ByVal nEventNum As Integer, ByVal strSN As String) As Boolean
        Dim bOK As Boolean = False
        Try
            Command("DELETE * FROM ProgramEventTable WHERE ChargerSN='" & SqlText(strSN) & "' AND ProgEventNum=" & nEventNum.ToString())
            bOK = True

        Catch ex As Exception
            Trace.WriteLine(ex.Message())
        End Try

        Return bOK

    End Function


    ''' <summary>
    ''' Copies a raw system event into sysEvent, which is reset first, and stamps it with the given
    ''' serial, upload time text and application version. An exception is traced and returns False
    ''' with sysEvent partly filled.
    ''' </summary>
    Public Function ConvertToSystemStruct(ByVal input As TorvaNo.Communications.QuiqCharger.RawGeneralSystemEvent, ByRef sysEvent As SystemEventStruct, ByVal uploadTime As DateTime, ByVal strSN As String, ByVal strAppVer As String) As Boolean

        sysEvent = New SystemEventStruct
        Dim ret As Boolean = False

        Try
            sysEvent.strChargerSN = strSN
            sysEvent.nEventNum = input.nEventNumber
            sysEvent.nEventType = input.nEventType    'may not be good to equate these two things!
            sysEvent.timeUpload = GetTimeString(uploadTime)
            sysEvent.nDateStamp = input.nDateStamp
            sysEvent.nTimeStamp = input.nTimeStamp
            sysEvent.nChgEventNum = input.nLastChgEventNumber
            sysEvent.nAlgID = input.nAlgID
            ' Packs the version as major * 256 + minor, e.g. 2 and 3 give 515, the form used by
            ' OutString and the AlgVersion column.
            sysEvent.nAlgVer = input.nAlgVerMajor * 256 + input.nAlgVerMinor
            sysEvent.strBattCode = input.strBatteryCode
            sysEvent.strAppVer = strAppVer

            ret = True

        Catch ex As Exception
            Trace.WriteLine("Failed on ConvertToSystemStruct")
            Trace.WriteLine(ex.Message())
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Charge counterpart of ConvertToSystemStruct; the duration counts arrive in tens of seconds
    ''' and are scaled to seconds here.
    ''' </summary>
    Public Function ConvertToChargeStruct(ByVal input As TorvaNo.Communications.QuiqCharger.RawChargeEvent, ByRef chgEvent As ChargeEventStruct, ByVal uploadTime As DateTime, ByVal strSN As String, ByVal strAppVer As String) As Boolean

        chgEvent = New ChargeEventStruct
        Dim ret As Boolean = False
        Try
            chgEvent.strChargerSN = strSN
            chgEvent.nEventNum = input.nEventNumber
            chgEvent.nEventType = input.nEventType
            chgEvent.nAlgID = input.nAlgID
            chgEvent.nAlgVer = input.nAlgVerMajor * 256 + input.nAlgVerMinor
            chgEvent.nChgStatusFinal = input.nChgStatusFinal
            chgEvent.nChgStatusCumulative = input.nChgStatusCumulative
            chgEvent.nChgFaultsFinal = input.nChgFaultsFinal
            chgEvent.nChgFaultsCumulative = input.nChgFaultsCumulative
            chgEvent.nChgExceptionsFinal = input.nChgExceptionsFinal
            chgEvent.nChgExceptionsCumulative = input.nChgExceptionsCumulative
            chgEvent.nTerminationReason = input.nTerminationReason
            chgEvent.nBatteryVoltageFinal = input.nBatteryVoltageFinal
            chgEvent.nInternalTempFinal = input.nInternalTemperatureFinal
            chgEvent.nBatteryTempFinalRaw = input.nBatteryTemperatureFinal
            ' For example, 36 tens become 360 seconds.
            chgEvent.nChgDurationSec = input.nChgDurSecTens * 10
            chgEvent.nChgAH = input.nAmpHours
            ' 10L makes the product Long, matching the field. AddChargeEvent later divides it back
            ' into tens for storage.
            chgEvent.nTotChgDurationSec = input.nTotChargeDurSecTens * 10L
            chgEvent.nTotChgAH = input.nTotAmpHours
            chgEvent.nTotCharges = input.nTotCharges
            chgEvent.nTotCompleteCharges = input.nTotCompleteCharges
            chgEvent.nTotCompleteEqCharges = input.nTotCompleteEqCharges
            chgEvent.nTotTerminatedAlgDisable = input.nTotTermAlgDisable
            chgEvent.nTotTerminatedACFail = input.nTotTermACFail
            chgEvent.nTotTerminatedExtDisable = input.nTotTermExtDisable
            chgEvent.nTotTerminatedDCOutOfRange = input.nTotTermDCOutOfRange
            chgEvent.nTotMaintenanceCycles = input.nTotMaintCycle
            chgEvent.nTotExceptionACBrownout = input.nTotACBrownOuts
            chgEvent.nTotExceptionACOutOfRange = input.nTotACOutOfRange
            chgEvent.nTotExceptionACUnderTemp = input.nTotACUnderTemperature
            chgEvent.nTotExceptionThermalCutback = input.nTotThermalCutbacks
            chgEvent.nTotExceptionThermalShutdown = input.nTotThermalShutdowns
            chgEvent.nTotFaultLowBatteryVoltage = input.nTotLowBattVoltage
            chgEvent.nTotFaultHighBatteryVoltage = input.nTotHighBattVoltage
            chgEvent.nTotFaultChgTimeout = input.nTotFaultChgTimeout
            chgEvent.nTotFaultOverTemp = input.nTotFaultOverTemp
            chgEvent.nTotFaultBatteryDefective = input.nTotFaultBattDefective
            chgEvent.nTotFaultQuiQInternal = input.nTotFaultQuiQInternal
            chgEvent.nTotFaultBatteryTemp = input.nTotFaultBattTemp
            chgEvent.nPerCellFactor = input.nPerCellFactor
            chgEvent.strAppVer = strAppVer
            chgEvent.timeUpload = GetTimeString(uploadTime)

            ret = True
        Catch ex As Exception
            Trace.WriteLine(ex.Message())
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Program counterpart: the structure is reset, stamped with the serial, upload time and
    ''' version, and False is returned if any assignment throws.
    ''' </summary>
    Public Function ConvertToProgramStruct(ByVal input As TorvaNo.Communications.QuiqCharger.RawProgramEvent, ByRef progEvent As ProgramEventStruct, ByVal uploadTime As DateTime, ByVal strSN As String, ByVal strAppVer As String) As Boolean

        progEvent = New ProgramEventStruct
        Dim ret As Boolean = False
        Try
            progEvent.strChargerSN = strSN
            progEvent.nProgEventNum = input.nProgEventNumber
            progEvent.nProgEventType = input.nProgEventType
            progEvent.nProgEventSize = input.nProgEventSize
            progEvent.nChgEventNum = input.nChgEventNum
            progEvent.timeUpload = GetTimeString(uploadTime)
            progEvent.nAlgID = input.nAlgID
            progEvent.nAlgVer = input.nAlgVerMajor * 256 + input.nAlgVerMinor
            ' The parser version becomes text: "v", the major number, a dot and a two-digit minor,
            ' so 1 and 5 give "v1.05".
            progEvent.strParserVer = String.Format("v{0:D}.{1:D2}", input.nParserVerMajor, input.nParserVerMinor)
            progEvent.nChargeDurationSec = input.nChgDuration * 10
            progEvent.nAlgState = input.nAlgState
            progEvent.nProgEventCode = input.nProgEventCode
            progEvent.nCounter = input.nCounter

            ret = True
        Catch ex As Exception
            Trace.WriteLine(ex.Message())
        End Try

        Return ret
    End Function

    'not sure what to do with system event null values.
    Public Function IsSystemEventDuplicate(ByVal se As SystemEventStruct) As Boolean
        ' Looks for a stored system event that matches in serial, number, date and time stamps,
        ' type, charge event number, algorithm ID and version, and battery code; download time and
        ' application version play no part. The query narrows the rows, and the loop compares
        ' again after trimming both battery codes.
        Dim bDupe As Boolean = False

        Dim strBattCode As String = ""
        Dim strAppVer As String = ""
        Try
            ' ToString on a Nothing code throws and is caught, which leaves "" so the query tests
            ' BattCode=''.
            strBattCode = se.strBattCode.ToString
        Catch ex As Exception
            Trace.WriteLine(ex.Message())
        End Try
        Try
            strAppVer = se.strAppVer.ToString
        Catch ex As Exception
            Trace.WriteLine(ex.Message())
        End Try

        Dim arrSE() As String = ReadAllRecords("SELECT * FROM " & m_systemEvents.TableName() & " WHERE ChargerSNSys='" & SqlText(se.strChargerSN) & "' AND EventNumberSys=" & se.nEventNum.ToString() & " AND TmStampSysDate=" & se.nDateStamp.ToString() & " AND TmStampSysTime=" & se.nTimeStamp.ToString() & " AND EventTypeSys=" & se.nEventType.ToString() & " AND ChgEventNumberSys=" & se.nChgEventNum.ToString() & " AND AlgID=" & se.nAlgID.ToString() & " AND AlgVersion=" & se.nAlgVer.ToString() & " AND BattCode='" & SqlText(strBattCode) & "'")

        Dim sysEvent As New SystemEventStruct

        ' Starts at 0 and relies on IsDBHeader to pass over the header row.
        For i As Integer = 0 To arrSE.GetUpperBound(0)
            Dim str As String = arrSE.GetValue(i)
            Dim arrAllVal() As String = str.Split(",")
            If (IsDBHeader(arrAllVal)) Then
                Continue For
            End If

            If (ParseSystemEvents(sysEvent, arrAllVal)) Then


                ' se is a copy of the caller's value (ByVal structure), so normalizing its code
                ' here does not reach the caller.
                If (IsNothing(se.strBattCode)) Then
                    se.strBattCode = ""
                End If

                If (IsNothing(sysEvent.strBattCode)) Then
                    sysEvent.strBattCode = ""
                End If

                se.strBattCode = se.strBattCode.Trim()
                sysEvent.strBattCode = sysEvent.strBattCode.Trim()
                If (se.nEventType = sysEvent.nEventType AndAlso se.nAlgID = sysEvent.nAlgID AndAlso se.nAlgVer = sysEvent.nAlgVer AndAlso se.nDateStamp = sysEvent.nDateStamp AndAlso se.nTimeStamp = sysEvent.nTimeStamp AndAlso se.nChgEventNum = sysEvent.nChgEventNum AndAlso se.strBattCode = sysEvent.strBattCode) Then
                    bDupe = True
                    Exit For
                End If

            End If
        Next

        Return bDupe

    End Function

    ''' <summary>
    ''' Key-only check against the cache built by CacheSystemEventTable: any stored event with the
    ''' same serial and number counts, even if its other fields differ. The cache must be filled
    ''' first, as AddEvents does.
    ''' </summary>
    Public Function IsSystemEventDuplicateCached(ByVal se As SystemEventStruct) As Boolean
        Dim strCachedRow As String = ""
        Return m_cachedSystemTableRow.TryGetValue(se.strChargerSN & se.nEventNum.ToString, strCachedRow)
    End Function


    ''' <summary>
    ''' Fetches rows by serial and number and compares every field except upload time and
    ''' application version. A stored event with the same number but any differing counter is not a
    ''' duplicate. AddDatabase uses this test when merging.
    ''' </summary>
    Public Function IsChargeEventDuplicate(ByVal ce As ChargeEventStruct) As Boolean
        Dim bDupe As Boolean = False

        Dim arrCE() As String = ReadAllRecords("SELECT * FROM " & m_chargeEvents.TableName & " WHERE ChargerSN='" & SqlText(ce.strChargerSN) & "' AND EventNumber=" & ce.nEventNum)


        Dim chargeEvent As New ChargeEventStruct

        For i As Integer = 0 To arrCE.GetUpperBound(0)
            Dim str As String = arrCE.GetValue(i)
            Dim arrAllVal() As String = str.Split(",")
            If (IsDBHeader(arrAllVal)) Then
                Continue For
            End If

            If (ParseChargeEvents(chargeEvent, arrAllVal)) Then

                If (ce.nEventType = chargeEvent.nEventType AndAlso ce.nAlgID = chargeEvent.nAlgID AndAlso ce.nAlgVer = chargeEvent.nAlgVer AndAlso ce.nChgStatusFinal = chargeEvent.nChgStatusFinal AndAlso ce.nChgStatusCumulative = chargeEvent.nChgStatusCumulative AndAlso ce.nChgFaultsFinal = chargeEvent.nChgFaultsFinal AndAlso ce.nChgFaultsCumulative = chargeEvent.nChgFaultsCumulative AndAlso ce.nChgExceptionsFinal = chargeEvent.nChgExceptionsFinal AndAlso ce.nChgExceptionsCumulative = chargeEvent.nChgExceptionsCumulative AndAlso ce.nTerminationReason = chargeEvent.nTerminationReason AndAlso ce.nBatteryVoltageFinal = chargeEvent.nBatteryVoltageFinal AndAlso ce.nInternalTempFinal = chargeEvent.nInternalTempFinal AndAlso ce.nBatteryTempFinalRaw = chargeEvent.nBatteryTempFinalRaw AndAlso ce.nChgDurationSec = chargeEvent.nChgDurationSec AndAlso ce.nChgAH = chargeEvent.nChgAH AndAlso ce.nTotChgDurationSec = chargeEvent.nTotChgDurationSec AndAlso ce.nTotChgAH = chargeEvent.nTotChgAH AndAlso ce.nTotCharges = chargeEvent.nTotCharges AndAlso ce.nTotCompleteCharges = chargeEvent.nTotCompleteCharges AndAlso ce.nTotCompleteEqCharges = chargeEvent.nTotCompleteEqCharges AndAlso ce.nTotTerminatedAlgDisable = chargeEvent.nTotTerminatedAlgDisable AndAlso ce.nTotTerminatedACFail = chargeEvent.nTotTerminatedACFail AndAlso ce.nTotTerminatedExtDisable = chargeEvent.nTotTerminatedExtDisable AndAlso ce.nTotTerminatedDCOutOfRange = chargeEvent.nTotTerminatedDCOutOfRange AndAlso ce.nTotMaintenanceCycles = chargeEvent.nTotMaintenanceCycles AndAlso ce.nTotExceptionACBrownout = chargeEvent.nTotExceptionACBrownout AndAlso ce.nTotExceptionACOutOfRange = chargeEvent.nTotExceptionACOutOfRange AndAlso ce.nTotExceptionACUnderTemp = chargeEvent.nTotExceptionACUnderTemp AndAlso ce.nTotExceptionThermalCutback = chargeEvent.nTotExceptionThermalCutback AndAlso ce.nTotExceptionThermalShutdown = chargeEvent.nTotExceptionThermalShutdown AndAlso ce.nTotFaultLowBatteryVoltage = chargeEvent.nTotFaultLowBatteryVoltage AndAlso ce.nTotFaultHighBatteryVoltage = chargeEvent.nTotFaultHighBatteryVoltage AndAlso ce.nTotFaultChgTimeout = chargeEvent.nTotFaultChgTimeout AndAlso ce.nTotFaultOverTemp = chargeEvent.nTotFaultOverTemp AndAlso ce.nTotFaultBatteryDefective = chargeEvent.nTotFaultBatteryDefective AndAlso ce.nTotFaultQuiQInternal = chargeEvent.nTotFaultQuiQInternal AndAlso ce.nTotFaultBatteryTemp = chargeEvent.nTotFaultBatteryTemp AndAlso ce.nPerCellFactor = chargeEvent.nPerCellFactor) Then
                    bDupe = True
                    Exit For
                End If


            End If

        Next

        Return bDupe

    End Function

    ''' <summary>
    ''' Key-only check against the cache built by CacheChargeEventTable; the cache must be filled
    ''' first.
    ''' </summary>
    Public Function IsChargeEventDuplicateCached(ByVal ce As ChargeEventStruct) As Boolean
        Dim strCachedRow As String = ""
        Return m_cachedChargeTableRow.TryGetValue(ce.strChargerSN & ce.nEventNum.ToString, strCachedRow)
    End Function

    ''' <summary>
    ''' Compares type, size, algorithm ID and version, parser version, duration, state and code of
    ''' rows with the same serial and program number. The charge event number, counter and upload
    ''' time are not compared.
    ''' </summary>
    Public Function IsProgramEventDuplicate(ByVal pe As ProgramEventStruct) As Boolean

        Dim bDupe As Boolean = False
        Dim arrPE() As String = ReadAllRecords("SELECT * FROM " & m_programEvents.TableName & " WHERE ChargerSN='" & SqlText(pe.strChargerSN) & "' AND ProgEventNum=" & pe.nProgEventNum)


        Dim progEvent As New ProgramEventStruct

        For i As Integer = 0 To arrPE.GetUpperBound(0)
            Dim str As String = arrPE.GetValue(i)
            Dim arrAllVal() As String = str.Split(",")
            If (IsDBHeader(arrAllVal)) Then
                Continue For
            End If

            If (ParseProgramEvents(progEvent, arrAllVal)) Then

                If (pe.nProgEventType = progEvent.nProgEventType AndAlso pe.nProgEventSize = progEvent.nProgEventSize AndAlso pe.nAlgID = progEvent.nAlgID AndAlso pe.nAlgVer = progEvent.nAlgVer AndAlso pe.strParserVer = progEvent.strParserVer AndAlso pe.nChargeDurationSec = progEvent.nChargeDurationSec AndAlso pe.nAlgState = progEvent.nAlgState AndAlso pe.nProgEventCode = progEvent.nProgEventCode) Then
                    bDupe = True
                    Exit For
                End If
            End If
        Next

        Return bDupe

    End Function

    ''' <summary>
    ''' Key-only check against the cache built by CacheProgramEventTable, keyed by serial and
    ''' program event number.
    ''' </summary>
    Public Function IsProgramEventDuplicateCached(ByVal pe As ProgramEventStruct) As Boolean
        Dim strCachedRow As String = ""
        Return m_cachedProgramTableRow.TryGetValue(pe.strChargerSN & pe.nProgEventNum.ToString, strCachedRow)
    End Function

    ''' <summary>
    ''' Serializes the structure in CHARGE_EVENT_COLUMNS order and inserts it through
    ''' AddEventRecord. It returns False only when the insert failed; a duplicate is traced and
    ''' still returns True. Field text must not contain commas, since ParseChargeEvents splits on
    ''' them and accepts exactly 44 fields.
    ''' </summary>
    Public Function AddChargeEvent(ByVal ce As ChargeEventStruct) As Boolean

        Dim record As String
        record = ce.strChargerSN & ","
        record = record & ce.nEventNum.ToString & ","
        record = record & ce.nEventType.ToString & ","
        record = record & ce.timeUpload & ","
        record = record & ce.nAlgID.ToString & ","
        record = record & ce.nAlgVer.ToString & ","
        record = record & ce.nChgStatusFinal.ToString & ","
        record = record & ce.nChgStatusCumulative.ToString & ","
        record = record & ce.nChgFaultsFinal.ToString & ","
        record = record & ce.nChgFaultsCumulative.ToString & ","
        record = record & ce.nChgExceptionsFinal.ToString & ","
        record = record & ce.nChgExceptionsCumulative.ToString & ","
        record = record & ce.nTerminationReason.ToString & ","
        record = record & ce.nBatteryVoltageFinal.ToString & ","
        record = record & ce.nInternalTempFinal.ToString & ","
        record = record & ce.nBatteryTempFinalRaw.ToString & ","
        record = record & ce.nChgDurationSec.ToString & ","
        record = record & ce.nChgAH.ToString & ","

        Dim nLowWord As Long
        Dim nHighWord As Long

        ' Stored in tens of seconds; integer division drops the remainder, so 1005 seconds become
        ' 100 and read back as 1000.
        Dim nTotDurat10 As Long = (ce.nTotChgDurationSec \ 10)

        ' Low 16 bits and the next 16 bits: 100000 tens give low 34464 and high 1, since 1 * 65536
        ' + 34464 = 100000. The mask drops bits above 32.
        nLowWord = nTotDurat10 And &HFFFF
        nHighWord = (nTotDurat10 \ &H10000) And &HFFFF

        record = record & nLowWord.ToString & ","
        record = record & nHighWord.ToString & ","

        ' Same split for amp-hours: 70000 gives low 4464 and high 1.
        nLowWord = ce.nTotChgAH And &HFFFF
        nHighWord = (ce.nTotChgAH \ &H10000) And &HFFFF

        record = record & nLowWord.ToString & ","
        record = record & nHighWord.ToString & ","

        record = record & ce.nTotCharges.ToString & ","
        record = record & ce.nTotCompleteCharges.ToString & ","
        record = record & ce.nTotCompleteEqCharges.ToString & ","
        record = record & ce.nTotTerminatedAlgDisable.ToString & ","
        record = record & ce.nTotTerminatedACFail.ToString & ","
        record = record & ce.nTotTerminatedExtDisable.ToString & ","
        record = record & ce.nTotTerminatedDCOutOfRange.ToString & ","
        record = record & ce.nTotMaintenanceCycles.ToString & ","
        record = record & ce.nTotExceptionACBrownout.ToString & ","
        record = record & ce.nTotExceptionACOutOfRange.ToString & ","
        record = record & ce.nTotExceptionACUnderTemp.ToString & ","
        record = record & ce.nTotExceptionThermalCutback.ToString & ","
        record = record & ce.nTotExceptionThermalShutdown.ToString & ","
        record = record & ce.nTotFaultLowBatteryVoltage.ToString & ","
        record = record & ce.nTotFaultHighBatteryVoltage.ToString & ","
        record = record & ce.nTotFaultChgTimeout.ToString & ","
        record = record & ce.nTotFaultOverTemp.ToString & ","
        record = record & ce.nTotFaultBatteryDefective.ToString & ","
        record = record & ce.nTotFaultQuiQInternal.ToString & ","
        record = record & ce.nTotFaultBatteryTemp.ToString & ","
        record = record & ce.nPerCellFactor.ToString & ","

        ' A Nothing application version makes ToString throw; the catch keeps "-", so the row
        ' still has its last field.
        Dim str As String = "-"

        Try
            str = ce.strAppVer.ToString
        Catch ex As Exception
            Trace.WriteLine(ex.Message())
        End Try

        record = record & str

        Dim result As AddRecordResult = AddEventRecord(record, QuiQClubRecordType.Charge)
        If (result = AddRecordResult.Failed) Then
            Trace.WriteLine("Failed to add charge event row")
            Return False
        ElseIf (result = AddRecordResult.DuplicateRecordFound) Then
            Trace.WriteLine("Duplicate Record in charge event row")
        End If

        Return True

    End Function

    ''' <summary>
    ''' Formats the 11 system fields in column order and inserts them through AddEventRecord, which
    ''' runs the IsSystemEventDuplicate test. It returns False only on a Failed result; an exception
    ''' is traced and still returns True. A Nothing battery code or version formats as empty text.
    ''' </summary>
    Public Function AddSystemEvent(ByVal se As SystemEventStruct) As Boolean
        Dim result As AddRecordResult
        Dim strRecord As String

        Try
            ': as a second piece will probably cause function to not load database!
            strRecord = String.Format("{0},{1:D},{2:D},{3},{4},{5},{6:D},{7:D},{8:D},{9},{10}", se.strChargerSN, se.nEventNum, se.nEventType, se.timeUpload, se.nDateStamp, se.nTimeStamp, se.nChgEventNum, se.nAlgID, se.nAlgVer, se.strBattCode, se.strAppVer)
            result = AddEventRecord(strRecord, QuiQClubRecordType.System)
            If (result = AddRecordResult.Failed) Then
                Trace.WriteLine("Failed to add system event row")
                Return False
            End If
        Catch ex As Exception
            Trace.WriteLine("Failed AddSystemEvent - " & ex.Message())
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Serializes the 13 program fields in column order. IsDuplicateRow returns False for program
    ''' rows, so AddEventRecord hands every one of them to AddRow, and False here means AddRow
    ''' failed.
    ''' </summary>
    Public Function AddProgramEvent(ByVal pe As ProgramEventStruct) As Boolean

        Dim record As String
        record = pe.strChargerSN & ","
        record = record & pe.nProgEventNum.ToString & ","
        record = record & pe.nProgEventType.ToString & ","
        record = record & pe.nProgEventSize.ToString & ","
        record = record & pe.nChgEventNum.ToString & ","
        record = record & pe.timeUpload & ","
        record = record & pe.nAlgID.ToString & ","
        record = record & pe.nAlgVer.ToString & ","
        record = record & pe.strParserVer & ","
        record = record & pe.nChargeDurationSec.ToString & ","
        record = record & pe.nAlgState.ToString & ","
        record = record & pe.nProgEventCode.ToString & ","
        record = record & pe.nCounter.ToString

        Dim result As AddRecordResult = AddEventRecord(record, QuiQClubRecordType.Program)
        If (result = AddRecordResult.Failed) Then
            Trace.WriteLine("Failed to add program event row")
            Return False
        ElseIf (result = AddRecordResult.DuplicateRecordFound) Then
            Trace.WriteLine("Duplicate Record in program event row")
        End If

        Return True

    End Function


    ''' <summary>
    ''' Reads the system table directly and keeps each row that parses, skipping index 0 as the
    ''' header.
    ''' </summary>
    Public Function GetAllSystemEvents(ByVal listSystemEvents As List(Of SystemEventStruct)) As Boolean
        Dim arrAll() As String = ReadAllRecords("SELECT * FROM SystemEventTable")

        'to extract data
        Dim sysEvent As New SystemEventStruct
        For i As Integer = 1 To arrAll.GetUpperBound(0)
            Dim str As String = arrAll.GetValue(i)
            Dim arrAllVal() As String = str.Split(",")

            If (ParseSystemEvents(sysEvent, arrAllVal)) Then
                listSystemEvents.Add(sysEvent)
            End If
        Next

        Return True
    End Function


    ''' <summary>
    ''' Builds ORDER BY like the charge version, mapping nIndex 0 to 8 through strNames, but entries
    ''' with nIndex 3 add nothing. If every entry is skipped, the text trims to " ORDER BY" and is
    ''' cleared, so the rows come back unsorted. For example, {0 ascending, 3 descending} gives "
    ''' ORDER BY ChargerSNSys ASC".
    ''' </summary>
    Public Function GetAllSystemEventsSorted(ByVal listSystemEvents As List(Of SystemEventStruct), ByRef sortDescription As List(Of DataGridComparer.SortOrderDescStruct)) As Boolean

        Dim strNames() As String = {"ChargerSNSys", "EventNumberSys", "DownloadTime", "EventTypeSys", "AlgID", "TmStampSysDate", "ChgEventNumberSys", "BattCode", "EventTypeSys"}

        Dim strOrderSpec As String = " ORDER BY "
        For i As Integer = 0 To sortDescription.Count - 1
            Dim sdo As DataGridComparer.SortOrderDescStruct = sortDescription.Item(i)
            If (sdo.nIndex <> 3) Then
                If (sortDescription.Item(i).bAscending) Then
                    strOrderSpec = strOrderSpec & strNames(sdo.nIndex) & " ASC,"
                Else
                    strOrderSpec = strOrderSpec & strNames(sdo.nIndex) & " DESC,"
                End If
            Else

            End If

        Next

        strOrderSpec = strOrderSpec.Substring(0, strOrderSpec.Length - 1)

        If (sortDescription.Count = 0 OrElse strOrderSpec = " ORDER BY") Then
            strOrderSpec = ""
        End If


        Dim arrAll() As String = ReadAllRecords("SELECT * FROM SystemEventTable" & strOrderSpec)

        'to extract data
        Dim sysEvent As New SystemEventStruct
        For i As Integer = 1 To arrAll.GetUpperBound(0)
            Dim str As String = arrAll.GetValue(i)
            Dim arrAllVal() As String = str.Split(",")

            If (ParseSystemEvents(sysEvent, arrAllVal)) Then
                listSystemEvents.Add(sysEvent)
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Merges another file into this one. A second instance opens strFilePath and all of its charge
    ''' and system events are read. Each event this database does not already hold, by the
    ''' full-field duplicate tests, is then added. Program events are not merged, and opening the
    ''' other file also resets the shared date flag.
    ''' </summary>
    Public Sub AddDatabase(ByVal strFilePath As String)

        Dim bgw As New System.ComponentModel.BackgroundWorker
        Dim qcdb As New QuiQClubDataBase(strFilePath, bgw)
        Dim listChargeEvents As New List(Of ChargeEventStruct)
        Dim listSystemEvents As New List(Of SystemEventStruct)

        qcdb.GetAllChargeEvents(listChargeEvents)
        qcdb.GetAllSystemEvents(listSystemEvents)

        Dim sysEvent As New SystemEventStruct
        Dim chgEvent As New ChargeEventStruct
        For i As Integer = 0 To listSystemEvents.Count - 1
            sysEvent = listSystemEvents(i)

            ' IsSystemEventDuplicate is run here and again inside AddSystemEvent through
            ' AddEventRecord.
            If Not IsSystemEventDuplicate(sysEvent) Then
                AddSystemEvent(sysEvent)
            End If
        Next

        For i As Integer = 0 To listChargeEvents.Count - 1
            chgEvent = listChargeEvents(i)
            If Not IsChargeEventDuplicate(chgEvent) Then
                AddChargeEvent(chgEvent)
            End If
        Next
    End Sub

    ''' <summary>
    ''' One entry per serial number and event number: of rows that repeat one (an import can bring
    ''' the same event read at another time), the last one read stays. The key is the serial
    ''' followed directly by the event number, e.g. "AB12" and 7 give "AB127". The loop starts at
    ''' 1 to skip the header line returned first.
    ''' </summary>
    Public Sub CacheChargeEventTable()
        m_cachedChargeTableRow.Clear()
        Dim strList() As String = GetAllChargeEventsSorted()
        For i As Integer = 1 To strList.Length - 1
            Dim arrStr() As String = Split(CStr(strList.GetValue(i)), ",")
            m_cachedChargeTableRow(arrStr(0) & arrStr(1)) = CStr(strList.GetValue(i))
        Next
    End Sub

    ''' <summary>
    ''' Same as CacheChargeEventTable for system rows; the key joins the ChargerSNSys and
    ''' EventNumberSys text.
    ''' </summary>
    Public Sub CacheSystemEventTable()
        m_cachedSystemTableRow.Clear()
        Dim strList() As String = GetAllSystemEventsSorted()
        For i As Integer = 1 To strList.Length - 1
            Dim arrStr() As String = Split(CStr(strList.GetValue(i)), ",")
            m_cachedSystemTableRow(arrStr(0) & arrStr(1)) = CStr(strList.GetValue(i))
        Next
    End Sub

    ''' <summary>
    ''' Program rows keyed by serial and ProgEventNum. Rows that share both but differ in charge
    ''' event number collapse to the last one in sorted order.
    ''' </summary>
    Public Sub CacheProgramEventTable()
        m_cachedProgramTableRow.Clear()
        Dim strList() As String = GetAllProgramEventsSorted()
        For i As Integer = 1 To strList.Length - 1
            Dim arrStr() As String = Split(CStr(strList.GetValue(i)), ",")
            m_cachedProgramTableRow(arrStr(0) & arrStr(1)) = CStr(strList.GetValue(i))
        Next
    End Sub

    ''' <summary>
    ''' Charge is the starting value, so any rType other than System or Program maps to the charge
    ''' table.
    ''' </summary>
    Private Function GetTable(ByVal rType As QuiQClubRecordType) As DataBaseTableConfiguration
        GetTable = m_chargeEvents
        If (rType = QuiQClubRecordType.System) Then
            GetTable = m_systemEvents
        ElseIf (rType = QuiQClubRecordType.Program) Then
            GetTable = m_programEvents
        End If
    End Function

    ''' <summary>
    ''' Doubles single quotes for use inside a quoted SQL literal, so O'Neil becomes O''Neil.
    ''' Nothing is returned as Nothing, which the callers' &amp; concatenation turns into an empty
    ''' literal.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return value
        End If

        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Rebuilds a charge structure from one split row. ce is reset first, so a rejected row leaves
    ''' a default value. A row whose upper bound is not 43 is refused without an exception. A field
    ''' that does not convert, such as an empty string, throws inside the Try, is traced, and
    ''' returns False.
    ''' </summary>
    Public Function ParseChargeEvents(ByRef ce As ChargeEventStruct, ByVal vals() As String) As Boolean
        Dim result As Boolean = False

        ce = New ChargeEventStruct

        If vals.GetUpperBound(0) <> UPPERBOUND_CHARGE_EVENT_DB Then
            Return result
        End If

        Try

            ce.strChargerSN = CStr(vals.GetValue(0))
            ce.nEventNum = Convert.ToInt32(CStr(vals.GetValue(1)))
            ce.nEventType = Convert.ToInt32(CStr(vals.GetValue(2)))
            ce.timeUpload = CStr(vals.GetValue(3))
            ce.nAlgID = Convert.ToInt32(CStr(vals.GetValue(4)))
            ce.nAlgVer = Convert.ToInt32(CStr(vals.GetValue(5)))
            ce.nChgStatusFinal = Convert.ToInt32(CStr(vals.GetValue(6)))
            ce.nChgStatusCumulative = Convert.ToInt32(CStr(vals.GetValue(7)))
            ce.nChgFaultsFinal = Convert.ToInt32(CStr(vals.GetValue(8)))
            ce.nChgFaultsCumulative = Convert.ToInt32(CStr(vals.GetValue(9)))
            ce.nChgExceptionsFinal = Convert.ToInt32(CStr(vals.GetValue(10)))
            ce.nChgExceptionsCumulative = Convert.ToInt32(CStr(vals.GetValue(11)))
            ce.nTerminationReason = Convert.ToInt32(CStr(vals.GetValue(12)))
            ce.nBatteryVoltageFinal = Convert.ToInt32(CStr(vals.GetValue(13)))
            ce.nInternalTempFinal = Convert.ToInt32(CStr(vals.GetValue(14)))
            ce.nBatteryTempFinalRaw = Convert.ToInt32(CStr(vals.GetValue(15)))
            ce.nChgDurationSec = Convert.ToInt32(CStr(vals.GetValue(16)))
            ce.nChgAH = Convert.ToInt32(CStr(vals.GetValue(17)))

            Dim nLowWord, nHighWord As Long
            nLowWord = CLng(CStr(vals.GetValue(18)))
            nHighWord = CLng(CStr(vals.GetValue(19)))
            ' Joins the two words and scales the tens back to seconds: low 34464 and high 1 give
            ' 10 * 100000 = 1000000.
            ce.nTotChgDurationSec = 10 * ((nHighWord * 65536) + nLowWord)

            nLowWord = CLng(CStr(vals.GetValue(20)))
            nHighWord = CLng(CStr(vals.GetValue(21)))
            ' Amp-hours need no scaling: low 4464 and high 1 give 70000.
            ce.nTotChgAH = (nHighWord * 65536) + nLowWord

            ce.nTotCharges = Convert.ToInt32(CStr(vals.GetValue(22)))
            ce.nTotCompleteCharges = Convert.ToInt32(CStr(vals.GetValue(23)))
            ce.nTotCompleteEqCharges = Convert.ToInt32(CStr(vals.GetValue(24)))
            ce.nTotTerminatedAlgDisable = Convert.ToInt32(CStr(vals.GetValue(25)))
            ce.nTotTerminatedACFail = Convert.ToInt32(CStr(vals.GetValue(26)))
            ce.nTotTerminatedExtDisable = Convert.ToInt32(CStr(vals.GetValue(27)))
            ce.nTotTerminatedDCOutOfRange = Convert.ToInt32(CStr(vals.GetValue(28)))
            ce.nTotMaintenanceCycles = Convert.ToInt32(CStr(vals.GetValue(29)))
            ce.nTotExceptionACBrownout = Convert.ToInt32(CStr(vals.GetValue(30)))
            ce.nTotExceptionACOutOfRange = Convert.ToInt32(CStr(vals.GetValue(31)))
            ce.nTotExceptionACUnderTemp = Convert.ToInt32(CStr(vals.GetValue(32)))
            ce.nTotExceptionThermalCutback = Convert.ToInt32(CStr(vals.GetValue(33)))
            ce.nTotExceptionThermalShutdown = Convert.ToInt32(CStr(vals.GetValue(34)))
            ce.nTotFaultLowBatteryVoltage = Convert.ToInt32(CStr(vals.GetValue(35)))
            ce.nTotFaultHighBatteryVoltage = Convert.ToInt32(CStr(vals.GetValue(36)))
            ce.nTotFaultChgTimeout = Convert.ToInt32(CStr(vals.GetValue(37)))
            ce.nTotFaultOverTemp = Convert.ToInt32(CStr(vals.GetValue(38)))
            ce.nTotFaultBatteryDefective = Convert.ToInt32(CStr(vals.GetValue(39)))
            ce.nTotFaultQuiQInternal = Convert.ToInt32(CStr(vals.GetValue(40)))
            ce.nTotFaultBatteryTemp = Convert.ToInt32(CStr(vals.GetValue(41)))
            ce.nPerCellFactor = Convert.ToInt32(CStr(vals.GetValue(42)))
            ce.strAppVer = CStr(vals.GetValue(43))

            result = True

        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

        Return result
    End Function


    ''' <summary>
    ''' System counterpart: it accepts exactly 11 fields. The battery code and version stay as text,
    ''' so empty fields give empty strings rather than a failure.
    ''' </summary>
    Public Function ParseSystemEvents(ByRef se As SystemEventStruct, ByVal vals() As String) As Boolean
        Dim result As Boolean = False

        se = New SystemEventStruct

        If vals.GetUpperBound(0) <> UPPERBOUND_SYSTEM_EVENT_DB Then
            Return result
        End If

        Try

            se.strChargerSN = CStr(vals.GetValue(0))
            se.nEventNum = Convert.ToInt32(CStr(vals.GetValue(1)))
            se.nEventType = Convert.ToInt32(CStr(vals.GetValue(2)))
            se.timeUpload = CStr(vals.GetValue(3))
            se.nDateStamp = Convert.ToInt32(CStr(vals.GetValue(4)))
            se.nTimeStamp = Convert.ToInt32(CStr(vals.GetValue(5)))
            se.nChgEventNum = Convert.ToInt32(CStr(vals.GetValue(6)))
            se.nAlgID = Convert.ToInt32(CStr(vals.GetValue(7)))
            se.nAlgVer = Convert.ToInt32(CStr(vals.GetValue(8)))
            se.strBattCode = CStr(vals.GetValue(9))
            se.strAppVer = CStr(vals.GetValue(10))

            result = True

        Catch ex As Exception
            Trace.WriteLine("Failed on ParseSystemEvents")
            Trace.WriteLine(ex.Message)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Program counterpart: it accepts exactly 13 fields, and the parser version is kept as text.
    ''' </summary>
    Public Function ParseProgramEvents(ByRef pe As ProgramEventStruct, ByVal vals() As String) As Boolean
        Dim result As Boolean = False

        pe = New ProgramEventStruct

        If vals.GetUpperBound(0) <> UPPERBOUND_PROGRAM_EVENT_DB Then
            Return result
        End If

        Try

            pe.strChargerSN = CStr(vals.GetValue(0))
            pe.nProgEventNum = Convert.ToInt32(CStr(vals.GetValue(1)))
            pe.nProgEventType = Convert.ToInt32(CStr(vals.GetValue(2)))
            pe.nProgEventSize = Convert.ToInt32(CStr(vals.GetValue(3)))
            pe.nChgEventNum = Convert.ToInt32(CStr(vals.GetValue(4)))
            pe.timeUpload = CStr(vals.GetValue(5))
            pe.nAlgID = Convert.ToInt32(CStr(vals.GetValue(6)))
            pe.nAlgVer = Convert.ToInt32(CStr(vals.GetValue(7)))
            pe.strParserVer = CStr(vals.GetValue(8))
            pe.nChargeDurationSec = Convert.ToInt32(CStr(vals.GetValue(9)))
            pe.nAlgState = Convert.ToInt32(CStr(vals.GetValue(10)))
            pe.nProgEventCode = Convert.ToInt32(CStr(vals.GetValue(11)))
            pe.nCounter = Convert.ToInt32(CStr(vals.GetValue(12)))

            result = True

        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Treats a row as the header when it has fewer than two fields or its first field contains
    ''' CHARGER in any case. A data row whose serial contains that text is therefore skipped as
    ''' well.
    ''' </summary>
    Private Function IsDBHeader(ByVal parseVals() As String) As Boolean
        If (parseVals.GetUpperBound(0) < 1 OrElse InStr(parseVals(0).ToUpper(), "CHARGER") > 0) Then

            Return True

        End If

        Return False
    End Function

    ''' <summary>
    ''' Copies each listed serial's charge and system rows from this database into strFileName,
    ''' which is opened as a second instance. The rows go through AddEventRecords, so the target
    ''' does no duplicate check and passes over the header line. Program events are not copied.
    ''' </summary>
    Public Function WriteToFileDB(ByVal strFileName As String, ByRef arrSN As Collections.Generic.List(Of String)) As Boolean
        Dim bOK As Boolean = True
        Dim bgw As New System.ComponentModel.BackgroundWorker

        Dim qcdb As New QuiQClubDataBase(strFileName, bgw)
        Try
            For Each sn As String In arrSN
                Dim arrRecord() As String = ReadSNEventRecords(sn, QuiQClubRecordType.Charge)
                Dim arrRecordSys() As String = ReadSNEventRecords(sn, QuiQClubRecordType.System)

                If (qcdb.AddEventRecords(arrRecord, QuiQClubRecordType.Charge) = AddRecordResult.Failed) Then
                    bOK = False
                    ' Exit Try leaves the loop and the Try at once, so later serials are not
                    ' copied and False is returned.
                    Exit Try
                End If

                If (qcdb.AddEventRecords(arrRecordSys, QuiQClubRecordType.System) = AddRecordResult.Failed) Then
                    bOK = False
                    Exit Try
                End If

            Next
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Reverse of WriteToFileDB: reads each serial's rows from strFileName and adds them to this
    ''' database, stopping at the first Failed result.
    ''' </summary>
    Public Function GetRecords(ByVal strFileName As String, ByRef arrSN As Collections.Generic.List(Of String)) As Boolean
        Dim bOK As Boolean = True
        Dim bgw As New System.ComponentModel.BackgroundWorker

        Dim qcdb As New QuiQClubDataBase(strFileName, bgw)
        Try
            For Each sn As String In arrSN
                Dim arrRecord() As String = qcdb.ReadSNEventRecords(sn, QuiQClubRecordType.Charge)
                Dim arrRecordSys() As String = qcdb.ReadSNEventRecords(sn, QuiQClubRecordType.System)

                If (AddEventRecords(arrRecord, QuiQClubRecordType.Charge) = AddRecordResult.Failed) Then
                    bOK = False
                    Exit Try
                End If

                If (AddEventRecords(arrRecordSys, QuiQClubRecordType.System) = AddRecordResult.Failed) Then
                    bOK = False
                    Exit Try
                End If

            Next
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Deletes all charge and system rows of each listed serial; program rows stay. An exception
    ''' stops the loop, is traced and returns False, and serials already processed remain deleted.
    ''' </summary>
    Public Function ClearFromDB(ByRef arrSN As Collections.Generic.List(Of String)) As Boolean
        Dim bOK As Boolean = False

        Try
            For Each sn As String In arrSN

                Dim strCmd As String = "DELETE * FROM ChargeEventTable WHERE ChargerSN='" & SqlText(sn) & "'"
                Command(strCmd)

                Dim strCmdSys As String = "DELETE * FROM SystemEventTable WHERE ChargerSNSys='" & SqlText(sn) & "'"
                Command(strCmdSys)

            Next

            bOK = True

        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

        Return bOK
    End Function

    ''' <summary>
    ''' Empties all three tables through RemoveAll.
    ''' </summary>
    Public Function ClearDB() As Boolean

        RemoveAll()

    End Function

    ''' <summary>
    ''' Proposes a file name, shows a save dialog and copies the working file there through
    ''' FileOverwrite. It returns False when the dialog is cancelled or the copy fails, and shows a
    ''' message box in the latter case.
    ''' </summary>
    Public Function SaveDatabase(ByVal strSN As String) As Boolean
        Dim bOK As Boolean = False

        Dim dtNow As DateTime = DateTime.Now
        ' Default name from the current time: SavedDatabase-yyyy-MM-dd HHmmss.mdb, with every part
        ' zero-padded.
        Dim strFile As String = String.Format("SavedDatabase-{0:D4}-{1:D2}-{2:D2} {3:D2}{4:D2}{5:D2}.mdb", dtNow.Year, dtNow.Month, dtNow.Day, dtNow.Hour, dtNow.Minute, dtNow.Second)

        ' A non-blank serial replaces the default, trimmed and upper-cased, so " ab12 " becomes
        ' AB12.mdb.
        If (strSN.Trim() <> "") Then
            strFile = String.Format("{0}.mdb", strSN.ToUpper().Trim())
        End If

        Dim osfd As New SaveFileDialog
        With osfd
            .FileName = strFile
            .Filter = "Access Database files (*.mdb)|*.mdb|All files|*.*"
        End With

        bOK = False

        Dim response As Windows.Forms.DialogResult = osfd.ShowDialog
        If (response = Windows.Forms.DialogResult.OK) Then
            Try

                bOK = FileOverwrite(osfd.FileName)
                If Not bOK Then
                    MsgBox("Unable to save file (read-only permissions?), Aborting.", vbCritical Or vbExclamation, "Cannot save file")
                End If
            Catch ex As Exception
                Trace.WriteLine(ex.Message())
            End Try
        End If

        Return bOK
    End Function

    ''' <summary>
    ''' Deletes an existing target, then copies the file named by GetFileName over it. An access
    ''' error while deleting is traced and the copy is still tried. Any error from the copy is
    ''' traced and gives False.
    ''' </summary>
    Protected Function FileOverwrite(ByVal strFileName As String) As Boolean

        Dim bOK As Boolean = False
        Try

            If (My.Computer.FileSystem.FileExists(strFileName)) Then
                Try
                    My.Computer.FileSystem.DeleteFile(strFileName)
                Catch ex As UnauthorizedAccessException
                    Trace.WriteLine(ex.Message())
                End Try

            End If

            FileSystem.FileCopy(GetFileName, strFileName)
            bOK = True
        Catch ex As Exception
            Trace.WriteLine(ex.Message())
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Parses one serial's system rows into a new list, using IsDBHeader to pass the header and
    ''' dropping rows that do not parse.
    ''' </summary>
    Public Function GetSNSystemEvents(ByVal strSN As String) As System.Collections.Generic.List(Of SystemEventStruct)

        Dim arrAll() As String = ReadSNEventRecords(strSN, QuiQClubRecordType.System)
        Dim list As New Collections.Generic.List(Of SystemEventStruct)()

        'to extract data
        Dim record As New SystemEventStruct
        For i As Integer = 0 To arrAll.GetUpperBound(0)
            Dim str As String = arrAll.GetValue(i)
            Dim arrAllVal() As String = str.Split(",")
            If (IsDBHeader(arrAllVal)) Then
                Continue For
            End If

            If (ParseSystemEvents(record, arrAllVal)) Then


                list.Add(record)

            End If
        Next

        Return list
    End Function

    ''' <summary>
    ''' Charge counterpart of GetSNSystemEvents; rows must have exactly 44 fields to be kept.
    ''' </summary>
    Public Function GetSNChargeEvents(ByVal strSN As String) As System.Collections.Generic.List(Of ChargeEventStruct)

        Dim arrAll() As String = ReadSNEventRecords(strSN, QuiQClubRecordType.Charge)
        Dim list As New Collections.Generic.List(Of ChargeEventStruct)()

        'to extract data
        Dim record As New ChargeEventStruct
        For i As Integer = 0 To arrAll.GetUpperBound(0)
            Dim str As String = arrAll.GetValue(i)
            Dim arrAllVal() As String = str.Split(",")
            If (IsDBHeader(arrAllVal)) Then
                Continue For
            End If

            If (ParseChargeEvents(record, arrAllVal)) Then


                list.Add(record)

            End If
        Next

        Return list

    End Function

End Class
