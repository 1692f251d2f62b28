' Shows charge events and system events from the database in one 43-column grid, one row per
' event, with "-" in every column that does not apply to that kind of row. Init lays out the
' columns and headers, then calls Display, which rebuilds the grid through SortAll;
' RefreshAllEventEntries first reloads m_listChargeEvents and m_listSystemEvents through
' GetFromDB. SortAll has GetAllUniqueSerialNumbers group events by charger serial number and
' upload time, has GenerateOrderedRows flatten each group through ExtractItems, and then adds the
' rows forward or reversed, coloured by whether the database reports each event as connected. A
' header click either rebuilds through SortAll or sorts with GridAllSort, and a double-click opens
' a charger summary for the row's serial number.
Imports System.Data.Common
Imports System.Diagnostics
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO
Imports System.Convert
Imports System.Windows.Forms
Imports TorvaNo
Imports TorvaNo.Charging
Imports TelneRio.QuiQClubDataBase
Imports TorvaNo.Utilities
Imports TorvaNo.Communications
Imports TorvaNo.Communications.AbstractCharger

''' <summary>
''' Rows are Object arrays indexed by EnAllEventHeaderName, and the kind of a row is later told only
''' from its cells: a "-" in HDCOL_CHARGE_AH marks a system row, and a "-" in HDSYS_CHGEVENT_NUM
''' marks a charge row.
''' </summary>
<CLSCompliant(False)> _
Public Class QCGridAllView
    Inherits QCGridView

    ''' <summary>
    ''' Column indexes count from 0 in declaration order, so inserting a member shifts every later
    ''' column. NumBothEventColumns, LoadHeaders and the For ranges in SetSortColumns,
    ''' CreateSystemRow and SortAll all depend on this order and on HDCOL_EVENT_TYPE staying last at
    ''' 42.
    ''' </summary>
    Public Enum EnAllEventHeaderName
        HDCOL_CHRG_SN = 0
        HDCOL_EVENT_NUM                 ' 1 events from each have event numbers
        HDSYS_TIMEDOWNLOAD              ' 2 time last event received at software
        HDCOL_CHARGE_AH                 ' 3 affects [batt summary]
        HDCOL_TOT_AH                    ' 4 affects [batt summary]
        HDCOL_ALG_IDVER                 ' 5 affects [batt summary]
        HDSYS_SYSTIMESTAMP              ' 6 sys ts cumulative
        HDSYS_CHGEVENT_NUM              ' 7 sys event csn
        HDSYS_BATTCODE                  ' 8 affects [batt summary]
        HDSYS_SYSDESCRIPT               ' 9 verbose description
        HDCOL_CHG_STATUSFINAL           '10 charge
        HDCOL_CHG_STATUSCUMULATIVE      '11 charge event ts cumulative
        HDCOL_CHG_FAULTSFINAL           '12 charge
        HDCOL_CHG_FAULTSCUMULATIVE      '13 charge
        HDCOL_CHG_EXCEPTIONSFINAL       '14 charge
        HDCOL_CHG_EXCEPTIONSCUMULATIVE  '15 charge
        HDCOL_TERMINATION_REASON        '16 charge
        HDCOL_BATTVOLT_FINAL            '17 charge
        HDCOL_INTTEMP_FINAL             '18 charge
        HDCOL_BATTTEMP_FINAL            '19 charge

        HDCOL_CHARGEDURSEC              '20
        HDCOL_TOT_CHARGEDURSEC          '21
        HDCOL_TOT_CHARGES               '22
        HDCOL_TOT_COMPLETE_CHARGES      '23
        HDCOL_TOT_COMPLETE_EQCHARGES    '24
        HDCOL_TOT_TERMALG_DISABLE       '25
        HDCOL_TOT_TERMAC_FAIL           '26
        HDCOL_TOT_TERMEXT_DISABLE       '27
        HDCOL_TOT_TERMDC_OUTOFRANGE     '28
        HDCOL_TOT_MAINT_CYCLE           '29
        HDCOL_TOT_EXCEP_ACBROWNOUT      '30
        HDCOL_TOT_EXCEP_ACOUTOFRANGE    '31
        HDCOL_TOT_EXCEP_ACUNDERTEMP     '32
        HDCOL_TOT_EXCEP_THERMCUTBACK    '33
        HDCOL_TOT_EXCEP_THERMSHUTDOWN   '34
        HDCOL_TOT_FAULT_LOWBATTVOLT     '35
        HDCOL_TOT_FAULT_HIGHBATTVOLT    '36
        HDCOL_TOT_FAULT_CHARGETIMEOUT   '37
        HDCOL_TOT_FAULT_OVERTEMP        '38
        HDCOL_TOT_FAULT_BATTERYDEFECTIVE '39
        HDCOL_TOT_FAULT_QUIQINTERNAL    '40
        HDCOL_TOT_FAULT_BATTERYTEMP     '41

        ''' <summary>
        ''' Kept last so that 0 to HDCOL_EVENT_TYPE covers every column in the styling loops. It is
        ''' filled for both kinds of row, and InsertItem reads it back to find new-battery rows.
        ''' </summary>
        HDCOL_EVENT_TYPE                '42
    End Enum

    ''' <summary>
    ''' Comparer that Me.Sort uses for every header except download time. It is recreated on each
    ''' header click with the clicked column and sOrder.
    ''' </summary>
    Protected m_sorter As GridAllSort = Nothing
    ''' <summary>
    ''' Direction for the next header click. It flips after each click whether or not the sort
    ''' succeeded, so the first click sorts descending and the second ascending.
    ''' </summary>
    Protected sOrder As SortOrder = Windows.Forms.SortOrder.Descending

    ''' <summary>
    ''' Length of each row array and the grid's ColumnCount. It must equal the number of
    ''' EnAllEventHeaderName members, indexes 0 to 42.
    ''' </summary>
    Public Const NumBothEventColumns As Integer = 43

    Public Sub New()
        MyBase.new()
    End Sub

    ''' <summary>
    ''' Order matters here: the columns must exist before Display adds 43-cell rows, and
    ''' SetSortColumns indexes Columns 6 to 42. Display reads m_listSystemEvents and
    ''' m_listChargeEvents, which this method does not load; RefreshAllEventEntries loads them
    ''' through GetFromDB.
    ''' </summary>
    Public Overrides Sub Init(ByRef db As QuiQClubDataBase, ByRef charger As AbstractCharger)
        MyBase.Init(db, charger)
        ' Starts on column 0, descending. The header click handler replaces it.
        m_sorter = New GridAllSort(0, SortOrder.Descending, False)
        Me.SetupDataGridView()
        Me.Display()
        SetSortColumns()
    End Sub

    ''' <summary>
    ''' Setting ColumnCount creates the 43 columns before LoadHeaders names them. LoadHeaders
    ''' indexes Columns directly and would fail on a grid with fewer columns.
    ''' </summary>
    Public Overrides Sub SetupDataGridView()
        Me.ColumnCount = NumBothEventColumns
        With Me.ColumnHeadersDefaultCellStyle
            .BackColor = Color.DarkOrange
            .ForeColor = Color.White
            .Font = New Font(Me.Font, FontStyle.Bold)
        End With
        With Me
            .Name = "AllDataGridView"
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .CellBorderStyle = DataGridViewCellBorderStyle.Single
            .GridColor = Color.Black
            .RowHeadersVisible = False
            ' Called inside the With block, but it works on Me and needs the ColumnCount set
            ' above.
            LoadHeaders()
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .Dock = DockStyle.Fill
            ' Only the serial number column gets a fixed width; the others keep their default.
            .Columns(CInt(EnAllEventHeaderName.HDCOL_CHRG_SN)).Width = CWIDTH_SERIALNUM
        End With
    End Sub

    ''' <summary>
    ''' Columns 6 to 42 get Programmatic sort mode, so the grid does not reorder them by itself on a
    ''' header click and GridAllView_ColumnHeaderMouseClick decides the order. Columns 0 to 5 keep
    ''' the mode they were created with.
    ''' </summary>
    Protected Sub SetSortColumns()
        For I As Integer = CInt(EnAllEventHeaderName.HDSYS_SYSTIMESTAMP) To CInt(EnAllEventHeaderName.HDCOL_EVENT_TYPE)
            Me.Columns(I).SortMode = DataGridViewColumnSortMode.Programmatic
        Next
    End Sub

    ''' <summary>
    ''' Each column's Name comes from LangString, using a key spelled exactly like its enum member,
    ''' so renaming a member needs a matching string key. A new LangString is made on every call.
    ''' </summary>
    Public Sub LoadHeaders()
        Dim ls As New LangString
        With Me
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_CHRG_SN)).Name = ls.GetString("HDCOL_CHRG_SN")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_EVENT_NUM)).Name = ls.GetString("HDCOL_EVENT_NUM")
            .Columns.Item(CInt(EnAllEventHeaderName.HDSYS_TIMEDOWNLOAD)).Name = ls.GetString("HDSYS_TIMEDOWNLOAD")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_CHARGE_AH)).Name = ls.GetString("HDCOL_CHARGE_AH")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_AH)).Name = ls.GetString("HDCOL_TOT_AH")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_ALG_IDVER)).Name = ls.GetString("HDCOL_ALG_IDVER")
            .Columns.Item(CInt(EnAllEventHeaderName.HDSYS_SYSTIMESTAMP)).Name = ls.GetString("HDSYS_SYSTIMESTAMP")
            .Columns.Item(CInt(EnAllEventHeaderName.HDSYS_CHGEVENT_NUM)).Name = ls.GetString("HDSYS_CHGEVENT_NUM")
            .Columns.Item(CInt(EnAllEventHeaderName.HDSYS_BATTCODE)).Name = ls.GetString("HDSYS_BATTCODE")
            .Columns.Item(CInt(EnAllEventHeaderName.HDSYS_SYSDESCRIPT)).Name = ls.GetString("HDSYS_SYSDESCRIPT")

            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_CHG_STATUSFINAL)).Name = ls.GetString("HDCOL_CHG_STATUSFINAL")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_CHG_STATUSCUMULATIVE)).Name = ls.GetString("HDCOL_CHG_STATUSCUMULATIVE")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_CHG_FAULTSFINAL)).Name = ls.GetString("HDCOL_CHG_FAULTSFINAL")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_CHG_FAULTSCUMULATIVE)).Name = ls.GetString("HDCOL_CHG_FAULTSCUMULATIVE")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_CHG_EXCEPTIONSFINAL)).Name = ls.GetString("HDCOL_CHG_EXCEPTIONSFINAL")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_CHG_EXCEPTIONSCUMULATIVE)).Name = ls.GetString("HDCOL_CHG_EXCEPTIONSCUMULATIVE")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TERMINATION_REASON)).Name = ls.GetString("HDCOL_TERMINATION_REASON")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_BATTVOLT_FINAL)).Name = ls.GetString("HDCOL_BATTVOLT_FINAL")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_INTTEMP_FINAL)).Name = ls.GetString("HDCOL_INTTEMP_FINAL")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_BATTTEMP_FINAL)).Name = ls.GetString("HDCOL_BATTTEMP_FINAL")

            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_CHARGEDURSEC)).Name = ls.GetString("HDCOL_CHARGEDURSEC")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_CHARGEDURSEC)).Name = ls.GetString("HDCOL_TOT_CHARGEDURSEC")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_CHARGES)).Name = ls.GetString("HDCOL_TOT_CHARGES")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_COMPLETE_CHARGES)).Name = ls.GetString("HDCOL_TOT_COMPLETE_CHARGES")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_COMPLETE_EQCHARGES)).Name = ls.GetString("HDCOL_TOT_COMPLETE_EQCHARGES")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_TERMALG_DISABLE)).Name = ls.GetString("HDCOL_TOT_TERMALG_DISABLE")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_TERMAC_FAIL)).Name = ls.GetString("HDCOL_TOT_TERMAC_FAIL")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_TERMEXT_DISABLE)).Name = ls.GetString("HDCOL_TOT_TERMEXT_DISABLE")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_TERMDC_OUTOFRANGE)).Name = ls.GetString("HDCOL_TOT_TERMDC_OUTOFRANGE")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_MAINT_CYCLE)).Name = ls.GetString("HDCOL_TOT_MAINT_CYCLE")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_EXCEP_ACBROWNOUT)).Name = ls.GetString("HDCOL_TOT_EXCEP_ACBROWNOUT")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_EXCEP_ACOUTOFRANGE)).Name = ls.GetString("HDCOL_TOT_EXCEP_ACOUTOFRANGE")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_EXCEP_ACUNDERTEMP)).Name = ls.GetString("HDCOL_TOT_EXCEP_ACUNDERTEMP")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_EXCEP_THERMCUTBACK)).Name = ls.GetString("HDCOL_TOT_EXCEP_THERMCUTBACK")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_EXCEP_THERMSHUTDOWN)).Name = ls.GetString("HDCOL_TOT_EXCEP_THERMSHUTDOWN")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_FAULT_LOWBATTVOLT)).Name = ls.GetString("HDCOL_TOT_FAULT_LOWBATTVOLT")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_FAULT_HIGHBATTVOLT)).Name = ls.GetString("HDCOL_TOT_FAULT_HIGHBATTVOLT")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_FAULT_CHARGETIMEOUT)).Name = ls.GetString("HDCOL_TOT_FAULT_CHARGETIMEOUT")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_FAULT_OVERTEMP)).Name = ls.GetString("HDCOL_TOT_FAULT_OVERTEMP")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_FAULT_BATTERYDEFECTIVE)).Name = ls.GetString("HDCOL_TOT_FAULT_BATTERYDEFECTIVE")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_FAULT_QUIQINTERNAL)).Name = ls.GetString("HDCOL_TOT_FAULT_QUIQINTERNAL")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_TOT_FAULT_BATTERYTEMP)).Name = ls.GetString("HDCOL_TOT_FAULT_BATTERYTEMP")
            .Columns.Item(CInt(EnAllEventHeaderName.HDCOL_EVENT_TYPE)).Name = ls.GetString("HDCOL_EVENT_TYPE")
        End With
    End Sub

    ''' <summary>
    ''' Always rebuilds in descending order, whatever sOrder holds, from the event lists already
    ''' loaded.
    ''' </summary>
    Public Overrides Sub Display()
        SortAll(SortOrder.Descending)
    End Sub

    ''' <summary>
    ''' Builds the 43-cell row for a system event. SortAll tests the literal "-" in HDCOL_CHARGE_AH
    ''' to tell this row from a charge row, and InsertItem reads the charge event number stored in
    ''' HDSYS_CHGEVENT_NUM.
    ''' </summary>
    Private Function CreateSystemRow(ByVal systemEvent As QuiQClubDataBase.SystemEventStruct) As Object()
        ' VB array bounds are inclusive, so NumBothEventColumns - 1 gives exactly 43 slots,
        ' indexes 0 to 42.
        Dim thisRow(NumBothEventColumns - 1) As Object
        thisRow.SetValue(systemEvent.strChargerSN, CInt(EnAllEventHeaderName.HDCOL_CHRG_SN))
        thisRow.SetValue(systemEvent.nEventNum, CInt(EnAllEventHeaderName.HDCOL_EVENT_NUM))
        ' timeUpload is stored unchanged. GetAllUniqueSerialNumbers groups rows by the time
        ' ExtractTime derives from this same field.
        thisRow.SetValue(systemEvent.timeUpload, CInt(EnAllEventHeaderName.HDSYS_TIMEDOWNLOAD))

        ' CHG_AH
        ' cannot display for system
        thisRow.SetValue("-", CInt(EnAllEventHeaderName.HDCOL_CHARGE_AH))

        ' TOT_AH = 4
        ' cannot display for system
        thisRow.SetValue("-", CInt(EnAllEventHeaderName.HDCOL_TOT_AH))

        ' GetAlgIDVerString combines the algorithm ID and version into one text cell, built the
        ' same way for charge rows.
        Dim strAlgVer As String = GetAlgIDVerString(systemEvent.nAlgID, systemEvent.nAlgVer)
        thisRow.SetValue(strAlgVer, CInt(EnAllEventHeaderName.HDCOL_ALG_IDVER))
        ' The date stamp and time stamp are combined into one DateTime. When its year is not above
        ' EARLIEST_YEAR the cell shows "-" rather than that date.
        Dim TS As DateTime = TorvaNo.Utilities.GetDateTime(systemEvent.nDateStamp, systemEvent.nTimeStamp)
        If (TS.Year > EARLIEST_YEAR) Then
            thisRow.SetValue(TS, CInt(EnAllEventHeaderName.HDSYS_SYSTIMESTAMP))
        Else
            thisRow.SetValue("-", CInt(EnAllEventHeaderName.HDSYS_SYSTIMESTAMP))
        End If
        thisRow.SetValue(systemEvent.nChgEventNum, CInt(EnAllEventHeaderName.HDSYS_CHGEVENT_NUM))
        thisRow.SetValue(systemEvent.strBattCode, CInt(EnAllEventHeaderName.HDSYS_BATTCODE))

        ' Descriptions come from the shared StatusStrings instance, looked up by the numeric event
        ' type. The raw type is also kept in HDCOL_EVENT_TYPE for InsertItem.
        Dim statusString As StatusStrings = StatusStrings.GetSingleton()
        Dim sysDescript As String = statusString.GetSystemEventDescription(systemEvent.nEventType)
        thisRow.SetValue(sysDescript, CInt(EnAllEventHeaderName.HDSYS_SYSDESCRIPT))
        thisRow.SetValue(systemEvent.nEventType, CInt(EnAllEventHeaderName.HDCOL_EVENT_TYPE))
        ' Columns 10 to 41 hold charge-only data, so every one of them is "-" on a system row.
        For col As Integer = CInt(EnAllEventHeaderName.HDCOL_CHG_STATUSFINAL) To CInt(EnAllEventHeaderName.HDCOL_TOT_FAULT_BATTERYTEMP)
            thisRow.SetValue("-", col)
        Next
        Return (thisRow)
    End Function

    ' *****************************************************
    '  Output:
    '   thisRow - new array of items to be added to grid view
    ' *****************************************************
    Public Function CreateChargeRow(ByVal chargeEvent As QuiQClubDataBase.ChargeEventStruct) As Object()
        ' If anything in the Try block throws, the message is traced and the array is returned as
        ' filled so far, with the unreached cells left Nothing. Callers still add that array as a
        ' row.
        Dim thisRow(NumBothEventColumns - 1) As Object
        Try
            thisRow.SetValue(chargeEvent.strChargerSN, CInt(EnAllEventHeaderName.HDCOL_CHRG_SN))
            thisRow.SetValue(chargeEvent.nEventNum, CInt(EnAllEventHeaderName.HDCOL_EVENT_NUM))
            thisRow.SetValue(chargeEvent.timeUpload, CInt(EnAllEventHeaderName.HDSYS_TIMEDOWNLOAD))

            ' CHG_AH
            Dim nChgAH As Double = TorvaNo.Utilities.Q2(chargeEvent.nChgAH)
            ' The value is stored as text with two decimals, for example 3.5 becomes "3.50".
            ' Because it is a new string and never the literal "-", SortAll treats the row as a
            ' charge row.
            Dim strChgAh As String = String.Format("{0:F2}", nChgAH)
            thisRow.SetValue(strChgAh, CInt(EnAllEventHeaderName.HDCOL_CHARGE_AH))

            ' TOT_AH = 4
            Dim nTotChgAH As Double = TorvaNo.Utilities.Q2(chargeEvent.nTotChgAH)
            strChgAh = String.Format("{0:F2}", nTotChgAH)
            thisRow.SetValue(strChgAh, CInt(EnAllEventHeaderName.HDCOL_TOT_AH))

            Dim strAlgVer As String = GetAlgIDVerString(chargeEvent.nAlgID, chargeEvent.nAlgVer)
            thisRow.SetValue(strAlgVer, CInt(EnAllEventHeaderName.HDCOL_ALG_IDVER))

            ' ' System Columns
            thisRow.SetValue("-", CInt(EnAllEventHeaderName.HDSYS_SYSTIMESTAMP))
            thisRow.SetValue("-", CInt(EnAllEventHeaderName.HDSYS_CHGEVENT_NUM))
            thisRow.SetValue("-", CInt(EnAllEventHeaderName.HDSYS_BATTCODE))
            thisRow.SetValue("-", CInt(EnAllEventHeaderName.HDSYS_SYSDESCRIPT))

            ' CHG_STATUSFINAL
            ' CHG_STATUSCUMULATIVE
            ' CHG_FAULTSFINAL
            ' CHG_FAULTSCUMULATIVE
            ' CHG_EXCEPTIONSFINAL
            ' CHG_EXCEPTIONSCUMULATIVE

            Dim statusString As StatusStrings = StatusStrings.GetSingleton()
            ' Final and cumulative status, faults and exceptions are cast to the QuiqCharger enums
            ' and turned into text by StatusStrings. The raw numbers are not kept in the row.
            Dim strChgStatusFinal As String = statusString.GetChargeStatusString(CType(chargeEvent.nChgStatusFinal, QuiqCharger.ChargeStatus))
            thisRow.SetValue(strChgStatusFinal, CInt(EnAllEventHeaderName.HDCOL_CHG_STATUSFINAL))

            Dim strChgStatusCumulative As String = statusString.GetChargeStatusString(CType(chargeEvent.nChgStatusCumulative, QuiqCharger.ChargeStatus))
            thisRow.SetValue(strChgStatusCumulative, CInt(EnAllEventHeaderName.HDCOL_CHG_STATUSCUMULATIVE))

            Dim strChgFaultsFinal As String = statusString.GetChargeFaultString(CType(chargeEvent.nChgFaultsFinal, QuiqCharger.ChargeFaults))
            thisRow.SetValue(strChgFaultsFinal, CInt(EnAllEventHeaderName.HDCOL_CHG_FAULTSFINAL))

            Dim strChgFaultsCumulative As String = statusString.GetChargeFaultString(CType(chargeEvent.nChgFaultsCumulative, QuiqCharger.ChargeFaults))
            thisRow.SetValue(strChgFaultsCumulative, CInt(EnAllEventHeaderName.HDCOL_CHG_FAULTSCUMULATIVE))

            Dim strChgExceptionsFinal As String = statusString.GetChargeExceptionString(CType(chargeEvent.nChgExceptionsFinal, QuiqCharger.ChargeExceptions))
            thisRow.SetValue(strChgExceptionsFinal, CInt(EnAllEventHeaderName.HDCOL_CHG_EXCEPTIONSFINAL))

            Dim strChgExceptionsCumulative As String = statusString.GetChargeExceptionString(CType(chargeEvent.nChgExceptionsCumulative, QuiqCharger.ChargeExceptions))
            thisRow.SetValue(strChgExceptionsCumulative, CInt(EnAllEventHeaderName.HDCOL_CHG_EXCEPTIONSCUMULATIVE))

            thisRow.SetValue(statusString.GetTerminationReason(chargeEvent.nTerminationReason), CInt(EnAllEventHeaderName.HDCOL_TERMINATION_REASON))

            ' Batt Volts Final
            Dim fltBattVoltage As Double = 0.0
            ' A zero factor leaves the voltage at 0.0 instead of dividing by zero. Otherwise the
            ' factor is divided by 65536 and the raw voltage by 1024. For example, factor 131072
            ' gives 2.0 and voltage 24576 gives 24.0, and 24.0 / 2.0 is shown as "12.0".
            If (chargeEvent.nPerCellFactor <> 0) Then
                Dim nPerCellFactor As Double = chargeEvent.nPerCellFactor / 65536.0
                fltBattVoltage = chargeEvent.nBatteryVoltageFinal / 1024.0 / nPerCellFactor
            End If
            Dim strBattVoltage As String = String.Format("{0:F1}", fltBattVoltage)
            thisRow.SetValue(strBattVoltage, CInt(EnAllEventHeaderName.HDCOL_BATTVOLT_FINAL))
            ' Internal Temp Final
            Dim nIntTemp As Double = TorvaNo.Utilities.SignedQ5(chargeEvent.nInternalTempFinal)
            Dim strIntTemp As String = String.Format("{0:F1}", nIntTemp)
            thisRow.SetValue(strIntTemp, CInt(EnAllEventHeaderName.HDCOL_INTTEMP_FINAL))
            ' Batt Temp Final: temperature string if any, else the raw value converted
            Dim strThermoValue As String = statusString.GetBatteryTempString(chargeEvent.nBatteryTempFinalRaw)
            Dim strTemp As String = ""
            If (strThermoValue <> "") Then
                strTemp = String.Format("{0}", strThermoValue)
            Else
                strTemp = String.Format("{0:F1}", TorvaNo.Utilities.SignedQ5(chargeEvent.nBatteryTempFinalRaw))
            End If

            thisRow.SetValue(strTemp, CInt(EnAllEventHeaderName.HDCOL_BATTTEMP_FINAL))

            ' CHG_DUR_SECONDS
            Dim strChgDuration As String = String.Format("{0:F5}", chargeEvent.nChgDurationSec / NUMSECSINHOUR)
            thisRow.SetValue(strChgDuration, CInt(EnAllEventHeaderName.HDCOL_CHARGEDURSEC))

            Dim strTotChgDuration As String = String.Format("{0:F6}", chargeEvent.nTotChgDurationSec / NUMSECSINDAY)
            thisRow.SetValue(strTotChgDuration, CInt(EnAllEventHeaderName.HDCOL_TOT_CHARGEDURSEC))

            ' The running totals are stored as the raw field values, not as formatted text.
            thisRow.SetValue(chargeEvent.nTotCharges, CInt(EnAllEventHeaderName.HDCOL_TOT_CHARGES))
            thisRow.SetValue(chargeEvent.nTotCompleteCharges, CInt(EnAllEventHeaderName.HDCOL_TOT_COMPLETE_CHARGES))
            thisRow.SetValue(chargeEvent.nTotCompleteEqCharges, CInt(EnAllEventHeaderName.HDCOL_TOT_COMPLETE_EQCHARGES))
            thisRow.SetValue(chargeEvent.nTotTerminatedAlgDisable, CInt(EnAllEventHeaderName.HDCOL_TOT_TERMALG_DISABLE))
            thisRow.SetValue(chargeEvent.nTotTerminatedACFail, CInt(EnAllEventHeaderName.HDCOL_TOT_TERMAC_FAIL))
            thisRow.SetValue(chargeEvent.nTotTerminatedExtDisable, CInt(EnAllEventHeaderName.HDCOL_TOT_TERMEXT_DISABLE))
            thisRow.SetValue(chargeEvent.nTotTerminatedDCOutOfRange, CInt(EnAllEventHeaderName.HDCOL_TOT_TERMDC_OUTOFRANGE))
            thisRow.SetValue(chargeEvent.nTotMaintenanceCycles, CInt(EnAllEventHeaderName.HDCOL_TOT_MAINT_CYCLE))

            thisRow.SetValue(chargeEvent.nTotExceptionACBrownout, CInt(EnAllEventHeaderName.HDCOL_TOT_EXCEP_ACBROWNOUT))
            thisRow.SetValue(chargeEvent.nTotExceptionACOutOfRange, CInt(EnAllEventHeaderName.HDCOL_TOT_EXCEP_ACOUTOFRANGE))
            thisRow.SetValue(chargeEvent.nTotExceptionACUnderTemp, CInt(EnAllEventHeaderName.HDCOL_TOT_EXCEP_ACUNDERTEMP))
            thisRow.SetValue(chargeEvent.nTotExceptionThermalCutback, CInt(EnAllEventHeaderName.HDCOL_TOT_EXCEP_THERMCUTBACK))
            thisRow.SetValue(chargeEvent.nTotExceptionThermalShutdown, CInt(EnAllEventHeaderName.HDCOL_TOT_EXCEP_THERMSHUTDOWN))

            thisRow.SetValue(chargeEvent.nTotFaultLowBatteryVoltage, CInt(EnAllEventHeaderName.HDCOL_TOT_FAULT_LOWBATTVOLT))
            thisRow.SetValue(chargeEvent.nTotFaultHighBatteryVoltage, CInt(EnAllEventHeaderName.HDCOL_TOT_FAULT_HIGHBATTVOLT))
            thisRow.SetValue(chargeEvent.nTotFaultChgTimeout, CInt(EnAllEventHeaderName.HDCOL_TOT_FAULT_CHARGETIMEOUT))
            thisRow.SetValue(chargeEvent.nTotFaultOverTemp, CInt(EnAllEventHeaderName.HDCOL_TOT_FAULT_OVERTEMP))
            thisRow.SetValue(chargeEvent.nTotFaultBatteryDefective, CInt(EnAllEventHeaderName.HDCOL_TOT_FAULT_BATTERYDEFECTIVE))
            thisRow.SetValue(chargeEvent.nTotFaultQuiQInternal, CInt(EnAllEventHeaderName.HDCOL_TOT_FAULT_QUIQINTERNAL))
            thisRow.SetValue(chargeEvent.nTotFaultBatteryTemp, CInt(EnAllEventHeaderName.HDCOL_TOT_FAULT_BATTERYTEMP))

            ' Set last, so if any earlier step throws this cell stays Nothing.
            thisRow.SetValue(chargeEvent.nEventType, CInt(EnAllEventHeaderName.HDCOL_EVENT_TYPE))

        Catch excpt As Exception
            Trace.WriteLine(excpt.Message)
        End Try
        Return (thisRow)
    End Function

    ''' <summary>
    ''' Replaces m_listSystemEvents with a new list filled from the database, so events from an
    ''' earlier load are dropped rather than added to.
    ''' </summary>
    Public Sub GetFromSystemDB()
        m_listSystemEvents = New List(Of SystemEventStruct)()
        m_db.GetAllSystemEvents(m_listSystemEvents)
    End Sub

    ''' <summary>
    ''' Replaces m_listChargeEvents with a new list, in the same way as GetFromSystemDB.
    ''' </summary>
    Public Sub GetFromChargeDB()
        m_listChargeEvents = New List(Of ChargeEventStruct)
        m_db.GetAllChargeEvents(m_listChargeEvents)
    End Sub

    ''' <summary>
    ''' Loads charges first, then system events. It returns True in every case, so a failed load is
    ''' not reported through this result.
    ''' </summary>
    Public Overrides Function GetFromDB() As Boolean
        Me.GetFromChargeDB()
        Me.GetFromSystemDB()
        Return (True)
    End Function

    ''' <summary>
    ''' Reloads both lists, empties the grid, then rebuilds it in descending order through Display.
    ''' </summary>
    Public Overrides Sub RefreshAllEventEntries()
        GetFromDB()
        ClearAll()
        Display()
    End Sub

    ''' <summary>
    ''' One upload-time bucket for one serial number. Either list stays Nothing when no event of
    ''' that kind has that upload time. Because this is a Structure, a copy read from a dictionary
    ''' shares the lists but not later changes to its fields, which is why GetAllUniqueSerialNumbers
    ''' writes changed entries back.
    ''' </summary>
    Public Structure PairedListings
        Public dt As DateTime
        Public system As List(Of SystemEventStruct)
        Public charge As List(Of ChargeEventStruct)
    End Structure
    ''' <summary>
    ''' Rebuilds the whole grid from the loaded lists, with the grid disabled meanwhile and enabled
    ''' again at the end. Descending walks the ordered rows from the end, so serial numbers and
    ''' upload times come out in reverse, and the charge and system order inside each bucket is
    ''' reversed too. Ascending keeps the order GenerateOrderedRows produced.
    ''' </summary>
    Private Sub SortAll(ByVal order As SortOrder)
        Me.Enabled = False
        Dim allObjRows As List(Of Object()) = Nothing
        Dim aSysEvent As New SystemEventStruct
        Dim aChgEvent As New ChargeEventStruct

        ' topmost sort is by serial number, so create a SortedDictionary that maps serial numbers.
        ' each sn has a dictionary sorted in ascending time sequence (oldest to most-recent), whose keys are the upload times of the sn's events
        ' the two lists (List<SystemEventStruct> and List<ChargeEventStruct>) mapped by DateTime in the dictionary tell us which events
        ' were uploaded at that time; the system events are interlaced into the charge event records and Sort() organizes the lists

        Dim dictList As New SortedDictionary(Of String, SortedDictionary(Of DateTime, PairedListings))
        Dim dictListSerialNums As SortedDictionary(Of String, String) = Nothing
        Try
            ' If grouping throws, for example because a list is still Nothing, the message is
            ' traced and shown. dictList then keeps whatever was grouped before the failure, and
            ' the grid is still rebuilt from it.
            dictListSerialNums = GetAllUniqueSerialNumbers(m_listSystemEvents, m_listChargeEvents, dictList)
        Catch excpt As Exception
            System.Diagnostics.Trace.WriteLine(excpt.Message)
            MessageBox.Show("Failed in SortAll call during GetAllUniqueSerialNumbers", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        allObjRows = GenerateOrderedRows(dictList)
        ' The old rows are removed only after the new row arrays are ready.
        ClearAll()

        If (order = SortOrder.Descending) Then
            For I As Integer = allObjRows.Count - 1 To 0 Step -1
                Try
                    Me.Rows.Add(allObjRows(I))
                    ' IsNot compares references. A system row holds the literal "-" from
                    ' CreateSystemRow, the same interned string as the literal here, while a
                    ' charge row holds a freshly formatted string, so this branch takes charge
                    ' rows.
                    If (allObjRows(I)(CInt(EnAllEventHeaderName.HDCOL_CHARGE_AH)) IsNot "-") Then
                        ' Only the serial number and event number are set on the reused struct.
                        ' The database lookup is keyed on these two fields, and the others are not
                        ' refreshed between rows.
                        aChgEvent.strChargerSN = CStr(allObjRows(I)(CInt(EnAllEventHeaderName.HDCOL_CHRG_SN)))
                        aChgEvent.nEventNum = CInt(allObjRows(I)(CInt(EnAllEventHeaderName.HDCOL_EVENT_NUM)))
                        ' Every row gets a dark gray background. Only the text colour differs:
                        ' white when the database reports the event as connected, black otherwise.
                        Dim connectedCellStyle As DataGridViewCellStyle = New DataGridViewCellStyle
                        If (m_db.GetIsConnectedChargeEvent(aChgEvent)) Then
                            connectedCellStyle.ForeColor = Color.White
                            connectedCellStyle.BackColor = Color.DarkGray
                        Else
                            connectedCellStyle.ForeColor = Color.Black
                            connectedCellStyle.BackColor = Color.DarkGray
                        End If
                        For col As Integer = CInt(EnAllEventHeaderName.HDCOL_CHRG_SN) To CInt(EnAllEventHeaderName.HDCOL_EVENT_TYPE)
                            ' The last row is the one just appended by Rows.Add. Each row gets its
                            ' own style object.
                            Me.Rows(Rows.Count - 1).Cells(col).Style = connectedCellStyle
                        Next
                    Else
                        ' System rows follow the same pattern, checked with
                        ' GetIsConnectedSystemEvent.
                        aSysEvent.strChargerSN = CStr(allObjRows(I)(CInt(EnAllEventHeaderName.HDCOL_CHRG_SN)))
                        aSysEvent.nEventNum = CInt(allObjRows(I)(CInt(EnAllEventHeaderName.HDCOL_EVENT_NUM)))
                        Dim connectedCellStyle As DataGridViewCellStyle = New DataGridViewCellStyle
                        If (m_db.GetIsConnectedSystemEvent(aSysEvent)) Then
                            connectedCellStyle.ForeColor = Color.White
                            connectedCellStyle.BackColor = Color.DarkGray
                        Else
                            connectedCellStyle.ForeColor = Color.Black
                            connectedCellStyle.BackColor = Color.DarkGray
                        End If
                        For col As Integer = CInt(EnAllEventHeaderName.HDCOL_CHRG_SN) To CInt(EnAllEventHeaderName.HDCOL_EVENT_TYPE)
                            Me.Rows(Rows.Count - 1).Cells(col).Style = connectedCellStyle
                        Next
                    End If
                Catch excpt As Exception
                    System.Diagnostics.Trace.WriteLine(excpt.Message)
                End Try
            Next
        Else
            ' Ascending adds the rows exactly in the order GenerateOrderedRows built them, with
            ' the same styling as above.
            For I As Integer = 0 To allObjRows.Count - 1
                Try
                    Me.Rows.Add(allObjRows(I))
                    If (allObjRows(I)(CInt(EnAllEventHeaderName.HDCOL_CHARGE_AH)) IsNot "-") Then
                        aChgEvent.strChargerSN = CStr(allObjRows(I)(CInt(EnAllEventHeaderName.HDCOL_CHRG_SN)))
                        aChgEvent.nEventNum = CInt(allObjRows(I)(CInt(EnAllEventHeaderName.HDCOL_EVENT_NUM)))
                        Dim connectedCellStyle As DataGridViewCellStyle = New DataGridViewCellStyle
                        If (m_db.GetIsConnectedChargeEvent(aChgEvent)) Then
                            connectedCellStyle.ForeColor = Color.White
                            connectedCellStyle.BackColor = Color.DarkGray
                        Else
                            connectedCellStyle.ForeColor = Color.Black
                            connectedCellStyle.BackColor = Color.DarkGray
                        End If
                        For col As Integer = CInt(EnAllEventHeaderName.HDCOL_CHRG_SN) To CInt(EnAllEventHeaderName.HDCOL_EVENT_TYPE)
                            Me.Rows(Rows.Count - 1).Cells(col).Style = connectedCellStyle
                        Next
                    Else
                        aSysEvent.strChargerSN = CStr(allObjRows(I)(CInt(EnAllEventHeaderName.HDCOL_CHRG_SN)))
                        aSysEvent.nEventNum = CInt(allObjRows(I)(CInt(EnAllEventHeaderName.HDCOL_EVENT_NUM)))
                        Dim connectedCellStyle As DataGridViewCellStyle = New DataGridViewCellStyle
                        If (m_db.GetIsConnectedSystemEvent(aSysEvent)) Then
                            connectedCellStyle.ForeColor = Color.White
                            connectedCellStyle.BackColor = Color.DarkGray
                        Else
                            connectedCellStyle.ForeColor = Color.Black
                            connectedCellStyle.BackColor = Color.DarkGray
                        End If
                        For col As Integer = CInt(EnAllEventHeaderName.HDCOL_CHRG_SN) To CInt(EnAllEventHeaderName.HDCOL_EVENT_TYPE)
                            Me.Rows(Rows.Count - 1).Cells(col).Style = connectedCellStyle
                        Next
                    End If
                Catch excpt As Exception
                    System.Diagnostics.Trace.WriteLine(excpt.Message)
                End Try
            Next
        End If
        ' The thermal cutback total column is hidden again after every rebuild.
        Me.Columns(CInt(EnAllEventHeaderName.HDCOL_TOT_EXCEP_THERMCUTBACK)).Visible = False
        ' Repaints once after all rows are in, before the grid is enabled again.
        Me.Refresh()
        Me.Enabled = True
        Return
    End Sub

    ''' <summary>
    ''' Flattens the nested dictionary into row arrays: serial numbers in key order, then upload
    ''' times oldest first. Each bucket's two lists are sorted by the event structures' default
    ''' comparison, then expanded by ExtractItems.
    ''' </summary>
    Private Function GenerateOrderedRows(ByRef dictList As SortedDictionary(Of String, SortedDictionary(Of DateTime, PairedListings))) As List(Of Object())
        Dim allObjRows As New List(Of Object())
        For Each serialNumKeyValuePair As KeyValuePair(Of String, SortedDictionary(Of DateTime, PairedListings)) In dictList
            Dim serialNum As String = serialNumKeyValuePair.Key
            For Each timeStampKeyValuePair As KeyValuePair(Of DateTime, PairedListings) In serialNumKeyValuePair.Value
                Dim timeStamp As DateTime = timeStampKeyValuePair.Key
                ' listings is a copy of the structure, but its lists are the same objects, so Sort
                ' also reorders the lists held in dictList.
                Dim listings As PairedListings = timeStampKeyValuePair.Value
                If (Not (IsNothing(listings.system)) AndAlso listings.system.Count > 0) Then
                    listings.system.Sort()
                End If
                If (Not IsNothing(listings.charge) AndAlso listings.charge.Count > 0) Then
                    listings.charge.Sort()
                End If
                Dim tmpObjRows As List(Of Object()) = New List(Of Object())
                ' Each bucket is built in its own list, so InsertItem's scans for new-battery and
                ' charge rows stay inside this serial number and upload time.
                ExtractItems(tmpObjRows, listings.system, listings.charge)
                Trace.WriteLine("After ExtractItems, adding " + tmpObjRows.Count.ToString + " items.")
                For oindex As Integer = 0 To tmpObjRows.Count - 1
                    allObjRows.Add(tmpObjRows(oindex))
                Next
            Next
        Next
        Trace.WriteLine("Returning allObjRows with " + allObjRows.Count.ToString + " items.")
        Return allObjRows
    End Function

    ''' <summary>
    ''' Builds the rows for one bucket. Either list may be Nothing, and each helper skips it. The
    ''' first two loops only trace the events.
    ''' </summary>
    Private Sub ExtractItems(ByRef partObjRows As List(Of Object()), ByVal sysEventList As List(Of SystemEventStruct), ByVal chgEventList As List(Of ChargeEventStruct))
        If ((Not IsNothing(sysEventList))) Then
            For sysEventNum As Integer = 0 To sysEventList.Count - 1
                Trace.WriteLine(String.Format("Sys#{0:D} {1}", sysEventList(sysEventNum).nEventNum, sysEventList(sysEventNum).OutString))
            Next
        End If
        If ((Not IsNothing(chgEventList))) Then
            For chgEventNum As Integer = 0 To chgEventList.Count - 1
                Trace.WriteLine(String.Format("Chg#{0:D} {1}", chgEventList(chgEventNum).nEventNum, chgEventList(chgEventNum).OutString))
            Next
        End If
        ' AddNewBatteryItems sets this through ByRef to the event number of the last new-battery
        ' event, or leaves it at -1 when there is none. It is then passed on by value.
        Dim nLastBattSysEventID As Integer = -1
        AddNewBatteryItems(partObjRows, sysEventList, nLastBattSysEventID)
        AddChargeItems(partObjRows, chgEventList)
        ' Order matters. System events up to the last new-battery event come first, then
        ' charges are appended after them, and only then does InsertItem place each later system
        ' event that is not NEW_BATT_DETECTED among the charges by charge event number.
        IntersperseEventItems(partObjRows, sysEventList, nLastBattSysEventID)
    End Sub

    ''' <summary>
    ''' Adds the system events that AddNewBatteryItems did not. While bAddedByBattery is true,
    ''' events are skipped as already added; the test at the top runs before the flag clears, so the
    ''' last new-battery event itself is skipped too. After it, each event that is not
    ''' NEW_BATT_DETECTED goes through InsertItem. For example, events #1, #2 (new battery), #3, #4
    ''' (new battery), #5 give 4, skip #1 to #4 and insert #5. With no new-battery event, every
    ''' event is inserted.
    ''' </summary>
    Private Function IntersperseEventItems(ByRef partObjRows As List(Of Object()), ByRef sysEventList As List(Of SystemEventStruct), ByVal nLastBattSysEventID As Integer) As Boolean
        Dim addedItems As Boolean = False
        ' AddNewBatteryItems already added the events up to the last new-battery event.
        Dim bAddedByBattery As Boolean = (nLastBattSysEventID > -1)
        If ((Not IsNothing(sysEventList))) Then
            For curSysEventItem As Integer = 0 To sysEventList.Count - 1
                Dim afterSysEventItem As SystemEventStruct = sysEventList(curSysEventItem)
                If Not bAddedByBattery AndAlso Not (afterSysEventItem.nEventType = QuiqCharger.SystemEventType.NEW_BATT_DETECTED) Then
                    InsertItem(partObjRows, nLastBattSysEventID, afterSysEventItem)
                    addedItems = True
                End If
                If afterSysEventItem.nEventType = QuiqCharger.SystemEventType.NEW_BATT_DETECTED AndAlso afterSysEventItem.nEventNum = nLastBattSysEventID Then
                    bAddedByBattery = False
                End If
            Next
        End If
        Return (addedItems)
    End Function

    ''' <summary>
    ''' Places one system row among the bucket's rows in up to four passes: find the last
    ''' new-battery row, then insert before the first later charge with a higher event number, else
    ''' after the last later charge, else at the end.
    ''' </summary>
    Private Function InsertItem(ByRef partObjRows As List(Of Object()), ByVal nLastBattSysEventID As Integer, ByVal sysEvent As SystemEventStruct) As Boolean
        ' given nLastBattSysEventID insert at event. if -1 not found then insert system at beginning
        Dim addedItem As Boolean = False
        Dim insertIndex As Integer = -1
        ' Runs only when there is a new-battery prefix. It scans every row and keeps the index of
        ' the last system row whose event type is NEW_BATT_DETECTED and whose charge event number
        ' is 0 or more. Charge rows are skipped by the "-" in HDSYS_CHGEVENT_NUM, and a value that
        ' fails to convert stays -1 and never matches.
        If (nLastBattSysEventID > -1) Then
            For currIndex As Integer = 0 To partObjRows.Count - 1
                Dim currObjRow As Object() = partObjRows.Item(currIndex)
                Dim currEventNum As String = CStr(currObjRow.GetValue(CInt(EnAllEventHeaderName.HDCOL_EVENT_NUM)))
                Dim currCSN As String = CStr(currObjRow.GetValue(CInt(EnAllEventHeaderName.HDSYS_CHGEVENT_NUM)))
                Dim strEventType As String = CStr(currObjRow.GetValue(CInt(EnAllEventHeaderName.HDCOL_EVENT_TYPE)))
                Dim eventType As Integer = -1
                Dim csn As Integer = -1
                If Not (currCSN = "-") Then
                    Try
                        eventType = Convert.ToInt32(strEventType)
                        csn = Convert.ToInt32(currCSN)
                    Catch excpt As Exception
                        Trace.WriteLine(excpt.Message)
                    End Try

                    If (eventType = QuiqCharger.SystemEventType.NEW_BATT_DETECTED) Then
                        If (csn > -1) Then
                            insertIndex = currIndex
                        End If
                    End If
                End If
            Next
        End If
        ' The scan starts just past the new-battery row, or at 0. The first charge row whose event
        ' number is greater than the system event's charge event number, or any charge row when
        ' that number is 0, gets the system row inserted in front of it. For example, charges #5,
        ' #6, #7 with nChgEventNum 6 put the row between #6 and #7. Rows inserted earlier before
        ' the same charge stay ahead of it.
        For currIndex As Integer = insertIndex + 1 To partObjRows.Count - 1
            Dim currObjRow As Object() = partObjRows.Item(currIndex)
            Dim currEventNum As String = CStr(currObjRow.GetValue(CInt(EnAllEventHeaderName.HDCOL_EVENT_NUM)))
            Dim currCSN As String = CStr(currObjRow.GetValue(CInt(EnAllEventHeaderName.HDSYS_CHGEVENT_NUM)))
            Dim strEventType As String = CStr(currObjRow.GetValue(CInt(EnAllEventHeaderName.HDCOL_EVENT_TYPE)))
            If (currCSN = "-") Then
                ' A charge event number that fails to convert stays -1, so that row is passed over
                ' unless nChgEventNum is 0 or below -1.
                Dim currEvNum As Integer = -1
                Try
                    currEvNum = Convert.ToInt32(currEventNum)
                Catch excpt As Exception
                    Trace.WriteLine(excpt.Message)
                End Try

                If ((sysEvent.nChgEventNum = 0) OrElse (sysEvent.nChgEventNum < currEvNum)) Then
                    Dim objEventRow As Object() = CreateSystemRow(sysEvent)
                    Trace.WriteLine("Inserted System Item:" + sysEvent.OutString())
                    partObjRows.Insert(currIndex, objEventRow)
                    addedItem = True
                    Exit For
                End If
            End If
        Next
        If (Not (addedItem)) Then
            ' no later charge found, so insert after the last charge item
            For currIndex As Integer = partObjRows.Count - 1 To insertIndex + 1 Step -1
                Dim currObjRow As Object() = partObjRows.Item(currIndex)
                Dim currEventNum As String = CStr(currObjRow.GetValue(CInt(EnAllEventHeaderName.HDCOL_EVENT_NUM)))
                Dim currCSN As String = CStr(currObjRow.GetValue(CInt(EnAllEventHeaderName.HDSYS_CHGEVENT_NUM)))
                Dim strEventType As String = CStr(currObjRow.GetValue(CInt(EnAllEventHeaderName.HDCOL_EVENT_TYPE)))
                If (currCSN = "-") Then
                    Dim objEventRow As Object() = CreateSystemRow(sysEvent)
                    partObjRows.Insert(currIndex + 1, objEventRow)
                    Trace.WriteLine("Ins/Sec System Item:" + sysEvent.OutString())
                    addedItem = True
                    Exit For
                End If
            Next
        End If
        ' Reached only when no charge row follows insertIndex, such as in a bucket with no
        ' charges.
        If Not (addedItem) Then
            ' couldn't find expected spot, insert at end
            Dim objEventRow As Object() = CreateSystemRow(sysEvent)
            Trace.WriteLine("Append System Item:" + sysEvent.OutString())
            partObjRows.Add(objEventRow)
            addedItem = True
        End If
        Return (addedItem)
    End Function

    ''' <summary>
    ''' Appends a row for every charge in list order, after any new-battery prefix already in
    ''' partObjRows. Returns True when the list had at least one charge.
    ''' </summary>
    Private Function AddChargeItems(ByRef partObjRows As List(Of Object()), ByRef chgEventList As List(Of ChargeEventStruct)) As Boolean
        Dim addedItem As Boolean = False
        If ((Not IsNothing(chgEventList))) Then
            For currChgEventItem As Integer = 0 To chgEventList.Count - 1
                Dim currChgEvent As ChargeEventStruct = chgEventList(currChgEventItem)
                AddItem(partObjRows, currChgEvent)
                Trace.WriteLine("Added Charge: " + currChgEvent.OutString())
                addedItem = True
            Next
        End If
        Return (addedItem)
    End Function

    ''' <summary>
    ''' Builds the row with CreateChargeRow and appends it at the end of partObjRows.
    ''' </summary>
    Private Sub AddItem(ByRef partObjRows As List(Of Object()), ByVal chgEvent As ChargeEventStruct)
        Dim objEventRow As Object() = CreateChargeRow(chgEvent)
        If IsNothing(objEventRow) Then
            MsgBox("Error in AddItem (charge event) call!")
        Else
            partObjRows.Add(objEventRow)
        End If
    End Sub

    ''' <summary>
    ''' Overload for system events, chosen by argument type. AddNewBatteryItems uses it to add the
    ''' prefix rows.
    ''' </summary>
    Private Sub AddItem(ByRef partObjRows As List(Of Object()), ByVal sysEvent As SystemEventStruct)
        Dim objEventRow As Object() = CreateSystemRow(sysEvent)
        If IsNothing(objEventRow) Then
            MsgBox("Error in AddItem (system event) call!")
        Else
            partObjRows.Add(objEventRow)
        End If
    End Sub

    ''' <summary>
    ''' Works in two passes. The first records the event number of the last NEW_BATT_DETECTED event
    ''' in list order, or -1 if there is none, in which case nothing is added and False is returned.
    ''' The second appends system rows from the start of the list up to and including the first
    ''' new-battery event with that number. For example, #1, #2 (new battery), #3, #4 (new battery),
    ''' #5 add rows #1 to #4 and leave #5 to IntersperseEventItems.
    ''' </summary>
    Private Function AddNewBatteryItems(ByRef partObjRows As List(Of Object()), ByRef sysEventList As List(Of SystemEventStruct), ByRef nLastBattSysEventID As Integer) As Boolean
        Dim addedItem As Boolean = False
        ' Reset here because the caller's variable is overwritten through ByRef even when the list
        ' is Nothing.
        nLastBattSysEventID = -1
        If (Not IsNothing(sysEventList)) Then
            For currSysEventItem As Integer = 0 To sysEventList.Count - 1
                Dim currSysEvent As SystemEventStruct = sysEventList(currSysEventItem)
                If (currSysEvent.nEventType = QuiqCharger.SystemEventType.NEW_BATT_DETECTED) Then
                    nLastBattSysEventID = currSysEvent.nEventNum
                    Trace.WriteLine("Found New Batt:" + currSysEvent.OutString())
                End If
            Next
        End If

        If (nLastBattSysEventID > -1) Then
            addedItem = True
            For currSysEventItem As Integer = 0 To sysEventList.Count - 1
                Dim currSysEvent As SystemEventStruct = sysEventList(currSysEventItem)
                AddItem(partObjRows, currSysEvent)
                Trace.WriteLine("Added New Batt:" + currSysEvent.OutString())
                If ((currSysEvent.nEventType = QuiqCharger.SystemEventType.NEW_BATT_DETECTED) AndAlso (nLastBattSysEventID = currSysEvent.nEventNum)) Then
                    Trace.WriteLine("Exiting from last New Batt.")
                    Exit For
                End If
            Next
        End If
        Return (addedItem)
    End Function

    ''' <summary>
    ''' Groups both lists into dictList, keyed first by serial number and then by the upload time
    ''' ExtractTime derives from timeUpload, with system events grouped before charges. It also
    ''' returns every distinct serial number mapped to itself. Events keep their list order inside a
    ''' bucket until GenerateOrderedRows sorts them.
    ''' </summary>
    Private Function GetAllUniqueSerialNumbers(ByRef listSystemEvents As List(Of SystemEventStruct), ByRef listChargeEvents As List(Of ChargeEventStruct), ByRef dictList As SortedDictionary(Of String, SortedDictionary(Of DateTime, PairedListings))) As SortedDictionary(Of String, String)
        Dim dictListSerialNums As New SortedDictionary(Of String, String)
        ' SORT SYSTEMS BY CS AND TIMESTAMP -----------------------------------------------------------------------------------------
        Dim prevSN As String = ""
        Dim currListSN As SortedDictionary(Of DateTime, PairedListings) = New SortedDictionary(Of DateTime, PairedListings)
        For I As Integer = 0 To listSystemEvents.Count - 1
            Dim sn As String = listSystemEvents.Item(I).strChargerSN
            ' TryGetValue is used only to test membership; prevSN receives the value but is not
            ' read.
            If (dictListSerialNums.TryGetValue(sn, prevSN) = False) Then
                dictListSerialNums.Add(sn, sn)
            End If
            ' TryGetValue replaces currListSN with this serial number's time dictionary, which the
            ' Else branch then adds to directly.
            If (dictList.TryGetValue(sn, currListSN) = False) Then
                Dim newList As SortedDictionary(Of DateTime, PairedListings) = New SortedDictionary(Of DateTime, PairedListings)()
                Dim newDateListPair As PairedListings = New PairedListings()
                ' If ExtractTime or an Add throws here, the event is traced and dropped, and the
                ' serial number stays out of dictList, so its next event starts the dictionary
                ' again. In the Else branch an exception is not caught here and ends the grouping
                ' back in SortAll.
                Try
                    QuiQClubDataBase.ExtractTime(newDateListPair.dt, listSystemEvents(I).timeUpload)
                    newDateListPair.system = New List(Of SystemEventStruct)()
                    newDateListPair.system.Add(listSystemEvents(I))
                    newList.Add(newDateListPair.dt, newDateListPair)
                    dictList.Add(sn, newList)
                Catch excpt As Exception
                    Trace.WriteLine(excpt.Message)
                End Try
            Else
                Dim currListSubDate As PairedListings = New PairedListings()
                Dim dt As DateTime = DateTime.Now
                QuiQClubDataBase.ExtractTime(dt, listSystemEvents(I).timeUpload)
                If (currListSN.TryGetValue(dt, currListSubDate) = False) Then
                    Dim newDateListPair As PairedListings = New PairedListings()
                    newDateListPair.dt = dt
                    newDateListPair.system = New List(Of SystemEventStruct)()
                    newDateListPair.system.Add(listSystemEvents(I))
                    currListSN.Add(dt, newDateListPair)
                Else
                    currListSubDate.system.Add(listSystemEvents(I))
                    ' PairedListings is a Structure, so currListSubDate is a copy. The shared
                    ' system list is already updated, and Remove then Add stores the copy back
                    ' under the same time.
                    currListSN.Remove(dt)
                    currListSN.Add(dt, currListSubDate)
                End If
            End If
        Next
        ' SORT CHARGES BY CS AND TIMESTAMP --------------------------------------------------------------------------------------------
        For I As Integer = 0 To listChargeEvents.Count - 1
            Dim sn As String = listChargeEvents.Item(I).strChargerSN
            If (dictListSerialNums.TryGetValue(sn, prevSN) = False) Then
                dictListSerialNums.Add(sn, sn)
            End If
            Dim chgEventList As New List(Of ChargeEventStruct)

            ' for each charge
            If (dictList.TryGetValue(sn, currListSN) = False) Then
                Dim newList As SortedDictionary(Of DateTime, PairedListings) = New SortedDictionary(Of DateTime, PairedListings)()
                Dim newDateListPair As PairedListings = New PairedListings()
                Try

                    QuiQClubDataBase.ExtractTime(newDateListPair.dt, listChargeEvents(I).timeUpload)
                    newDateListPair.charge = New List(Of ChargeEventStruct)()
                    newDateListPair.charge.Add(listChargeEvents(I))
                    newList.Add(newDateListPair.dt, newDateListPair)
                    dictList.Add(sn, newList)
                Catch excpt As Exception
                    Trace.WriteLine(excpt.Message)
                End Try
            Else
                Dim currListSubDate As PairedListings = New PairedListings
                Dim dt As DateTime = DateTime.Now
                QuiQClubDataBase.ExtractTime(dt, listChargeEvents.Item(I).timeUpload)
                If (currListSN.TryGetValue(dt, currListSubDate) = False) Then
                    Dim newDateListPair As PairedListings = New PairedListings()
                    newDateListPair.dt = dt
                    newDateListPair.charge = New List(Of ChargeEventStruct)()
                    newDateListPair.charge.Add(listChargeEvents(I))
                    currListSN.Add(dt, newDateListPair)
                Else
                    ' A bucket made by a system event has no charge list yet. The new list exists
                    ' only in the copy, so the Remove and Add below are needed to keep it.
                    If IsNothing(currListSubDate.charge) Then
                        currListSubDate.charge = New List(Of ChargeEventStruct)()
                    End If
                    currListSubDate.charge.Add(listChargeEvents(I))
                    currListSN.Remove(dt)
                    currListSN.Add(dt, currListSubDate)
                End If
            End If
        Next

        ' Only builds a trace dump of the grouping: each serial number, its upload times and their
        ' events.
        For Each serialNumKeyValuePair As KeyValuePair(Of String, SortedDictionary(Of DateTime, PairedListings)) In dictList
            Dim sn As String = serialNumKeyValuePair.Key
            Dim outRec As String = sn
            Dim serialNumDictInner As SortedDictionary(Of DateTime, PairedListings) = serialNumKeyValuePair.Value
            For Each timeStampKeyValuePair As KeyValuePair(Of DateTime, PairedListings) In serialNumDictInner
                Dim timeStamp As DateTime = timeStampKeyValuePair.Key
                Dim listings As PairedListings = timeStampKeyValuePair.Value
                outRec += vbCrLf & "   " + timeStamp.ToShortDateString + " " + timeStamp.ToShortTimeString
                If Not IsNothing(listings.system) Then
                    For element As Integer = 0 To listings.system.Count - 1
                        Dim systemEvent As SystemEventStruct = listings.system.Item(element)
                        outRec += vbCrLf + "   SYS:" + systemEvent.OutString
                    Next
                End If

                If Not IsNothing(listings.charge) Then
                    For element As Integer = 0 To listings.charge.Count - 1
                        Dim chargeEvent As ChargeEventStruct = listings.charge.Item(element)
                        outRec += vbCrLf + "   CHG:" + chargeEvent.OutString
                    Next
                End If
            Next
            Trace.WriteLine(outRec)
        Next
        Return (dictListSerialNums)
    End Function

    ''' <summary>
    ''' Resets every header's sort arrow, so only the column clicked next shows one.
    ''' </summary>
    Private Sub ClearGlyphs()
        For Each column As DataGridViewColumn In Me.Columns
            column.HeaderCell.SortGlyphDirection = SortOrder.None
        Next
    End Sub

    ' *******************************************************************************
    '   Handler for the CellDoubleClick event.
    '
    '  Input:
    '   ByVal sender As System.Object - cell grid object caller, not used here
    '   ByVal e As DataGridViewCellEventArgs
    '       where:
    '       e.RowIndex - row number where event occurred. Used to retrieve row.
    '  Output:
    '    None
    ' ******************************************************************************
    Private Sub EventCellGridContentClick(ByVal sender As System.Object, ByVal e As DataGridViewCellEventArgs) Handles Me.CellDoubleClick
        ' RowIndex is -1 for a double-click on the header, which is ignored.
        Dim rowClicked As Integer = e.RowIndex
        If (rowClicked >= 0) Then
            Dim csn As String = CType(Me.Rows(rowClicked).Cells(CInt(EnAllEventHeaderName.HDCOL_CHRG_SN)).Value, String)
            ' Only the row's serial number is used. The dialog shows the latest charge record for
            ' that charger, whichever row was double-clicked, including a system row.
            Dim eventNum As String = m_db.GetLatestRecord(csn, QuiQClubDataBase.QuiQClubRecordType.Charge)
            If (eventNum <> "") Then
                ' The returned record number is converted with CInt to look up that charge record.
                Dim chargeRec As QuiQClubDataBase.ChargeEventStruct = m_db.GetChargeEventRecordStruct(csn, CInt(eventNum))
                If (Not IsNothing(chargeRec)) Then
                    Dim chargerSummary As frmChargerSummary = New frmChargerSummary
                    chargerSummary.InitializeValue(csn, chargeRec)
                    ' Shown modally and disposed once it is closed.
                    chargerSummary.ShowDialog()
                    chargerSummary.Dispose()
                End If
            Else
                MsgBox("No Charge Summary to display.  Please select 'File/Receive Charge Event' to receive Charge Events from Charger", MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' m_nSortColumn and m_sorter are replaced on each click. The download time column is rebuilt
    ''' by SortAll, so its rows stay grouped by serial number and upload time; every other column is
    ''' sorted through Me.Sort with GridAllSort.
    ''' </summary>
    Private Sub GridAllView_ColumnHeaderMouseClick(ByVal sender As System.Object, ByVal e As DataGridViewCellMouseEventArgs) Handles Me.ColumnHeaderMouseClick

        Me.Cursor = Cursors.WaitCursor
        m_nSortColumn = e.ColumnIndex
        Trace.WriteLine("Col = " + m_nSortColumn.ToString)
        Dim col As DataGridViewColumn
        Try
            col = Me.Columns.Item(m_nSortColumn)
            ClearGlyphs()
            m_sorter = New GridAllSort(m_nSortColumn, sOrder, False)
            col.HeaderCell.SortGlyphDirection = sOrder
            If (m_nSortColumn = CInt(EnAllEventHeaderName.HDSYS_TIMEDOWNLOAD)) Then
                SortAll(sOrder)
            Else
                Me.Sort(m_sorter)
            End If
        Catch excpt As Exception
            System.Diagnostics.Trace.WriteLine(excpt.Message)
        End Try
        ' The direction flips after every click, including one whose sort threw, so the next click
        ' on any column uses the opposite order.
        If (sOrder = SortOrder.Descending) Then
            sOrder = SortOrder.Ascending
        Else
            sOrder = SortOrder.Descending
        End If
        ' Reached whether or not the sort threw, because the exception is caught above, so the
        ' wait cursor is always cleared.
        Me.Cursor = Cursors.Default
    End Sub

End Class
