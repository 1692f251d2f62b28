' Shows stored charge events in a sortable grid, one page at a time. Init builds the 39 columns,
' sets a three-column default sort, passes the database and charger to the base class and draws
' the first page. Each reload runs GetFromDB, then ClearAll, then Display. The database returns
' the events already ordered by SortOrderDescription. Display turns the From/To boxes into a list
' range, adds a row per event through CreateChargeRow and marks each charger's latest lifetime
' amp-hours. Header clicks change the sort columns and run the same reload.
Imports TorvaNo
Imports TorvaNo.Charging
Imports TorvaNo.Utilities
Imports TorvaNo.Communications
Imports TorvaNo.Communications.AbstractCharger
Imports TelneRio.QuiQClubDataBase

''' <summary>
''' Charge events shown one page at a time. The page is a 1-based, inclusive row range read from
''' fromField and toField. Sorting uses up to three columns chosen through the header and is done
''' by the database load, as in QCSystemGridView.
''' </summary>
<CLSCompliant(False)>
Public Class QCChargeGridView : Inherits SortedDataGridView
    Protected m_sorter As GridChargeSort = Nothing
    ''' <summary>
    ''' Optional; when set, Display writes into it the count of every loaded event, not just the
    ''' rows on the page.
    ''' </summary>
    Public numlabel As Label = Nothing
    ''' <summary>
    ''' Must be assigned before Init, because Display reads its Text without a null check; Display
    ''' also rewrites it whenever the text is not a usable number.
    ''' </summary>
    Public fromField As TextBox = Nothing
    ''' <summary>
    ''' Must also be assigned before Init; Display replaces its text with From + 30 when it is
    ''' unusable or below From.
    ''' </summary>
    Public toField As TextBox = Nothing

    Public Sub New()
        ' The base class receives the charge-only list type, which selects how its comparer treats
        ' these columns.
        MyBase.New(DataGridComparer.LVType.ChargeOnly)
    End Sub

    ' Enum numbers for columns in ChargeData Dgv. The order must match the column-name array of
    ' QuiQClubDataBase.GetAllChargeEventsSorted, which turns a column index into ORDER BY.
    Public Enum EnChargeEventHeaderName
        ''' <summary>
        ''' The explicit 0 and the implicit steps of one give the values 0 to 38, so each member is
        ''' a valid column index and a valid slot in CreateChargeRow's 39-element array.
        ''' </summary>
        HDCOL_CHRG_SN = 0
        HDCOL_EVENT_NUM
        HDCOL_TIMEDOWNLOAD
        HDCOL_CHARGE_AH
        HDCOL_TOT_AH
        HDCOL_ALG_IDVER
        HDCOL_CHG_STATUSFINAL
        HDCOL_CHG_STATUSCUMULATIVE
        HDCOL_CHG_FAULTSFINAL
        HDCOL_CHG_FAULTSCUMULATIVE
        HDCOL_CHG_EXCEPTIONSFINAL
        HDCOL_CHG_EXCEPTIONSCUMULATIVE
        HDCOL_TERMINATION_REASON
        HDCOL_BATTVOLT_FINAL
        HDCOL_INTTEMP_FINAL
        HDCOL_BATTTEMP_FINAL
        HDCOL_CHARGEDURSEC
        HDCOL_TOT_CHARGEDURSEC
        HDCOL_TOT_CHARGES
        HDCOL_TOT_COMPLETE_CHARGES
        HDCOL_TOT_COMPLETE_EQCHARGES
        HDCOL_TOT_TERMALG_DISABLE
        HDCOL_TOT_TERMAC_FAIL
        HDCOL_TOT_TERMEXT_DISABLE
        HDCOL_TOT_TERMDC_OUTOFRANGE
        HDCOL_TOT_MAINT_CYCLE
        HDCOL_TOT_EXCEP_ACBROWNOUT
        HDCOL_TOT_EXCEP_ACOUTOFRANGE
        HDCOL_TOT_EXCEP_ACUNDERTEMP
        HDCOL_TOT_EXCEP_THERMCUTBACK
        HDCOL_TOT_EXCEP_THERMSHUTDOWN
        HDCOL_TOT_FAULT_LOWBATTVOLT
        HDCOL_TOT_FAULT_HIGHBATTVOLT
        HDCOL_TOT_FAULT_CHARGETIMEOUT
        HDCOL_TOT_FAULT_OVERTEMP
        HDCOL_TOT_FAULT_BATTERYDEFECTIVE
        HDCOL_TOT_FAULT_QUIQINTERNAL
        HDCOL_TOT_FAULT_BATTERYTEMP
        HDCOL_EVENT_TYPE
    End Enum

    ''' <summary>
    ''' Must equal the number of EnChargeEventHeaderName members, which index both the columns
    ''' and the row arrays.
    ''' </summary>
    Public Const NumChargeEventColumns As Integer = 39

    ' Overrides Init(). Sets up the DataGridView.
    Public Overrides Sub Init(ByRef db As QuiQClubDataBase, ByRef charger As AbstractCharger)
        ' Columns must exist before DefaultSort names them and before Display adds rows, so setup
        ' comes first.
        SetupDataGridView()
        DefaultSort()
        MyBase.Init(db, charger)
        ' Three matches the three columns DefaultSort sets and the three the Ctrl-click path
        ' allows.
        MaxSortColumns = 3
        Display()
    End Sub

    Public Overrides Sub DefaultSort()
        ' Upload time is the first key, with serial number and event number breaking ties, in that
        ' order.
        SetSortColumns(New Integer() {EnChargeEventHeaderName.HDCOL_TIMEDOWNLOAD, EnChargeEventHeaderName.HDCOL_CHRG_SN, EnChargeEventHeaderName.HDCOL_EVENT_NUM}, True)
    End Sub

    Public Overrides Sub SetupDataGridView()
        ' Creating all columns here is what lets LoadHeaders and the width setting below index
        ' them by enum value.
        ColumnCount = NumChargeEventColumns
        With ColumnHeadersDefaultCellStyle
            .BackColor = Color.DarkOrange
            .ForeColor = Color.White
            .Font = New Font(Font, FontStyle.Bold)
        End With

        With Me
            .Name = "ChargeDataGridView"
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .CellBorderStyle = DataGridViewCellBorderStyle.Single
            .GridColor = Color.Black
            .RowHeadersVisible = False
            ' LoadHeaders must run after ColumnCount is set, or Columns(CInt(col)) would be out of
            ' range.
            LoadHeaders()
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .Dock = DockStyle.Fill

            ' Only the serial number column gets a fixed width; all other columns keep the
            ' default.
            .Columns(CInt(EnChargeEventHeaderName.HDCOL_CHRG_SN)).Width = CWIDTH_SERIALNUM
        End With
    End Sub

    ''' <summary>
    ''' The lookup keys spell the enum member names, as in QCGridAllView.
    ''' </summary>
    Public Sub LoadHeaders()
        Dim ls As New LangString
        ' GetValues yields every member, and CInt(col) works as an index only because the values
        ' run 0 to NumChargeEventColumns - 1 without gaps.
        For Each col As EnChargeEventHeaderName In [Enum].GetValues(GetType(EnChargeEventHeaderName))
            Columns(CInt(col)).Name = ls.GetString(col.ToString())
        Next
    End Sub

    ''' <summary>
    ''' An invalid From falls back to 1; a missing, unconvertible or smaller To becomes From +
    ''' 30. Rows are appended, so callers clear the grid first.
    ''' </summary>
    Public Overrides Sub Display()
        Dim i As Integer
        Dim n As Integer = 0
        Dim nFrom As Integer = 1
        Dim nTo As Integer
        'Set to known values
        If Not IsNumeric(fromField.Text) Then
            fromField.Text = CStr(nFrom)
        Else
            Try
                nFrom = CInt(fromField.Text)
            Catch ex As Exception
                fromField.Text = CStr(nFrom)
            End Try
        End If
        ' Default page length: From 1 gives To 31. If From is "10" and To is "5", To becomes 40.
        nTo = nFrom + 30
        If Not IsNumeric(toField.Text) Then
            toField.Text = CStr(nTo)
        Else
            Try
                If CInt(toField.Text) < nFrom Then
                    toField.Text = CStr(nTo)
                Else
                    nTo = CInt(toField.Text)
                End If
            Catch ex As Exception
                toField.Text = CStr(nTo)
            End Try
        End If

        If Not IsNothing(m_listChargeEvents) Then
            ' The whole list is walked even past the page, so n ends as the total event count. For
            ' example, From 10 and To 40 add list indexes 9 to 39, which is 31 rows, or fewer when
            ' the list is shorter.
            For i = 0 To m_listChargeEvents.Count - 1
                ' Converts the 1-based inclusive range to list indexes.
                If (i >= nFrom - 1) AndAlso (i <= nTo - 1) Then
                    Dim chargeEvent As ChargeEventStruct = m_listChargeEvents(i)
                    Dim newRow() As Object = CreateChargeRow(chargeEvent)
                    Dim nRow As Integer = Rows.Add(newRow)

                    ' Events of the charger read last get white text, others black, both on
                    ' dark gray.
                    Dim celStyleChgEvent As New DataGridViewCellStyle
                    If m_db.GetIsConnectedChargeEvent(chargeEvent) Then
                        celStyleChgEvent.ForeColor = Color.White
                        celStyleChgEvent.BackColor = Color.DarkGray
                    Else
                        celStyleChgEvent.ForeColor = Color.Black
                        celStyleChgEvent.BackColor = Color.DarkGray
                    End If
                    For nCol As Integer = 0 To NumChargeEventColumns - 1
                        Rows(nRow).Cells(nCol).Style = celStyleChgEvent
                    Next
                End If
                n = n + 1
            Next
            ' Runs after all page rows exist, so each charger's group holds every row it has on
            ' this page.
            HighlightMaxTotalAH()
            Refresh()
        End If
        If Not IsNothing(numlabel) Then
            ' With no list loaded n stays 0, so the label reads zero events.
            numlabel.Text = "of      " & CStr(n) & "   Charge Events"
        End If
        'Set the arrows on the headers
        Dim sortOrders As List(Of DataGridComparer.SortOrderDescStruct) = SortOrderDescription
        ' Every glyph is cleared and then rebuilt from the sorter's state, so the arrows always
        ' reflect SortOrderDescription and not earlier clicks.
        For Each c As DataGridViewColumn In Columns
            c.HeaderCell.SortGlyphDirection = SortOrder.None
        Next
        For Each sorter As DataGridComparer.SortOrderDescStruct In sortOrders
            If sorter.bAscending Then
                Columns(sorter.nIndex).HeaderCell.SortGlyphDirection = SortOrder.Ascending
            Else
                Columns(sorter.nIndex).HeaderCell.SortGlyphDirection = SortOrder.Descending
            End If
        Next sorter
    End Sub

    ''' <summary>
    ''' Marks, for each charger on the page, the total amp-hours of its latest row (latest upload
    ''' time, then highest event number), which holds the charger's highest lifetime total.
    ''' </summary>
    Public Overrides Sub HighlightMaxTotalAH()
        Dim dictSN As New Dictionary(Of String, List(Of HighlightMax))
        For Each row As DataGridViewRow In Rows
            ' Rows are grouped by the serial number text, so two rows go into one group only when
            ' those strings are equal.
            Dim strSN As String = CStr(row.Cells(CInt(EnChargeEventHeaderName.HDCOL_CHRG_SN)).Value)
            If Not dictSN.ContainsKey(strSN) Then
                dictSN.Add(strSN, New List(Of HighlightMax))
            End If
            ' The values are read back from the grid cells, so the total amp-hours is compared in
            ' its formatted "F2" text form.
            dictSN(strSN).Add(New HighlightMax(row.Index,
                                              CInt(row.Cells(CInt(EnChargeEventHeaderName.HDCOL_EVENT_NUM)).Value),
                                              CStr(row.Cells(CInt(EnChargeEventHeaderName.HDCOL_TIMEDOWNLOAD)).Value),
                                              CStr(row.Cells(CInt(EnChargeEventHeaderName.HDCOL_TOT_AH)).Value)))
        Next
        For Each listRows As List(Of HighlightMax) In dictSN.Values
            listRows.Sort(New HighlightMaxComparer)
            ' A negative result means the group yielded no row to mark, and that group is skipped.
            Dim nRow As Integer = HighlightMax.GetMaxCell(listRows)
            If nRow >= 0 Then
                ' A new style, so the row's other cells keep the one they share.
                Dim cell As DataGridViewCell = Rows(nRow).Cells(CInt(EnChargeEventHeaderName.HDCOL_TOT_AH))
                Dim celStyleMax As New DataGridViewCellStyle(cell.Style)
                celStyleMax.BackColor = Color.DarkOrange
                celStyleMax.Font = New Font(Font, FontStyle.Bold)
                cell.Style = celStyleMax
            End If
        Next
    End Sub

    Public Overrides Sub RefreshChargeEventEntries()
        ' Reload happens before clearing and redrawing; the default sort takes effect at the
        ' next load, as in QCSystemGridView.
        GetFromDB()
        ClearAll()
        Display()
        DefaultSort()
    End Sub

    ''' <summary>
    ''' Creates a Column List of the given charge event, formatted as QCGridAllView does
    ''' </summary>
    Public Function CreateChargeRow(ByVal chargeEvent As ChargeEventStruct) As Object()
        ' Each value is placed by its enum index, so the order of the SetValue calls does not
        ' matter; only the enum order does.
        Dim newRow(NumChargeEventColumns - 1) As Object
        Dim sts As StatusStrings = StatusStrings.GetSingleton()
        newRow.SetValue(chargeEvent.strChargerSN, EnChargeEventHeaderName.HDCOL_CHRG_SN)
        newRow.SetValue(chargeEvent.nEventNum, EnChargeEventHeaderName.HDCOL_EVENT_NUM)
        newRow.SetValue(chargeEvent.timeUpload, EnChargeEventHeaderName.HDCOL_TIMEDOWNLOAD)
        ' Amp-hours go through Q2 and are shown with two decimals, the same as the total below and
        ' on the summary form.
        newRow.SetValue(String.Format("{0:F2}", TorvaNo.Utilities.Q2(chargeEvent.nChgAH)), EnChargeEventHeaderName.HDCOL_CHARGE_AH)
        newRow.SetValue(String.Format("{0:F2}", TorvaNo.Utilities.Q2(chargeEvent.nTotChgAH)), EnChargeEventHeaderName.HDCOL_TOT_AH)
        newRow.SetValue(GetAlgIDVerString(chargeEvent.nAlgID, chargeEvent.nAlgVer), EnChargeEventHeaderName.HDCOL_ALG_IDVER)

        newRow.SetValue(sts.GetChargeStatusString(CType(chargeEvent.nChgStatusFinal, QuiqCharger.ChargeStatus)), EnChargeEventHeaderName.HDCOL_CHG_STATUSFINAL)
        newRow.SetValue(sts.GetChargeStatusString(CType(chargeEvent.nChgStatusCumulative, QuiqCharger.ChargeStatus)), EnChargeEventHeaderName.HDCOL_CHG_STATUSCUMULATIVE)
        newRow.SetValue(sts.GetChargeFaultString(CType(chargeEvent.nChgFaultsFinal, QuiqCharger.ChargeFaults)), EnChargeEventHeaderName.HDCOL_CHG_FAULTSFINAL)
        newRow.SetValue(sts.GetChargeFaultString(CType(chargeEvent.nChgFaultsCumulative, QuiqCharger.ChargeFaults)), EnChargeEventHeaderName.HDCOL_CHG_FAULTSCUMULATIVE)
        newRow.SetValue(sts.GetChargeExceptionString(CType(chargeEvent.nChgExceptionsFinal, QuiqCharger.ChargeExceptions)), EnChargeEventHeaderName.HDCOL_CHG_EXCEPTIONSFINAL)
        newRow.SetValue(sts.GetChargeExceptionString(CType(chargeEvent.nChgExceptionsCumulative, QuiqCharger.ChargeExceptions)), EnChargeEventHeaderName.HDCOL_CHG_EXCEPTIONSCUMULATIVE)
        newRow.SetValue(sts.GetTerminationReason(chargeEvent.nTerminationReason), EnChargeEventHeaderName.HDCOL_TERMINATION_REASON)

        ' Per-cell voltage: raw / 1024 over the 16.16 per-cell factor; 0.0 when there is none.
        Dim fltBattVoltage As Double = 0.0
        If (chargeEvent.nPerCellFactor <> 0) Then
            ' For example, raw 24576 with factor 393216 gives 24576 / 1024 = 24.0 and 393216 /
            ' 65536 = 6.0, so the cell shows 4.0. A factor of 0 skips the division and shows 0.0.
            fltBattVoltage = chargeEvent.nBatteryVoltageFinal / 1024.0 / (chargeEvent.nPerCellFactor / 65536.0)
        End If
        newRow.SetValue(String.Format("{0:F1}", fltBattVoltage), EnChargeEventHeaderName.HDCOL_BATTVOLT_FINAL)
        newRow.SetValue(String.Format("{0:F1}", TorvaNo.Utilities.SignedQ5(chargeEvent.nInternalTempFinal)), EnChargeEventHeaderName.HDCOL_INTTEMP_FINAL)
        ' Sensor state text if any, else the raw value converted.
        Dim strThermoValue As String = sts.GetBatteryTempString(chargeEvent.nBatteryTempFinalRaw)
        If (strThermoValue = "") Then
            strThermoValue = String.Format("{0:F1}", TorvaNo.Utilities.SignedQ5(chargeEvent.nBatteryTempFinalRaw))
        End If
        newRow.SetValue(strThermoValue, EnChargeEventHeaderName.HDCOL_BATTTEMP_FINAL)

        ' Duration in hours to five decimals, lifetime duration in days to six.
        newRow.SetValue(String.Format("{0:F5}", chargeEvent.nChgDurationSec / NUMSECSINHOUR), EnChargeEventHeaderName.HDCOL_CHARGEDURSEC)
        newRow.SetValue(String.Format("{0:F6}", chargeEvent.nTotChgDurationSec / NUMSECSINDAY), EnChargeEventHeaderName.HDCOL_TOT_CHARGEDURSEC)

        ' Counters are stored as numbers, while the columns above are stored as formatted text.
        newRow.SetValue(chargeEvent.nTotCharges, EnChargeEventHeaderName.HDCOL_TOT_CHARGES)
        newRow.SetValue(chargeEvent.nTotCompleteCharges, EnChargeEventHeaderName.HDCOL_TOT_COMPLETE_CHARGES)
        newRow.SetValue(chargeEvent.nTotCompleteEqCharges, EnChargeEventHeaderName.HDCOL_TOT_COMPLETE_EQCHARGES)
        newRow.SetValue(chargeEvent.nTotTerminatedAlgDisable, EnChargeEventHeaderName.HDCOL_TOT_TERMALG_DISABLE)
        newRow.SetValue(chargeEvent.nTotTerminatedACFail, EnChargeEventHeaderName.HDCOL_TOT_TERMAC_FAIL)
        newRow.SetValue(chargeEvent.nTotTerminatedExtDisable, EnChargeEventHeaderName.HDCOL_TOT_TERMEXT_DISABLE)
        newRow.SetValue(chargeEvent.nTotTerminatedDCOutOfRange, EnChargeEventHeaderName.HDCOL_TOT_TERMDC_OUTOFRANGE)
        newRow.SetValue(chargeEvent.nTotMaintenanceCycles, EnChargeEventHeaderName.HDCOL_TOT_MAINT_CYCLE)
        newRow.SetValue(chargeEvent.nTotExceptionACBrownout, EnChargeEventHeaderName.HDCOL_TOT_EXCEP_ACBROWNOUT)
        newRow.SetValue(chargeEvent.nTotExceptionACOutOfRange, EnChargeEventHeaderName.HDCOL_TOT_EXCEP_ACOUTOFRANGE)
        newRow.SetValue(chargeEvent.nTotExceptionACUnderTemp, EnChargeEventHeaderName.HDCOL_TOT_EXCEP_ACUNDERTEMP)
        newRow.SetValue(chargeEvent.nTotExceptionThermalCutback, EnChargeEventHeaderName.HDCOL_TOT_EXCEP_THERMCUTBACK)
        newRow.SetValue(chargeEvent.nTotExceptionThermalShutdown, EnChargeEventHeaderName.HDCOL_TOT_EXCEP_THERMSHUTDOWN)
        newRow.SetValue(chargeEvent.nTotFaultLowBatteryVoltage, EnChargeEventHeaderName.HDCOL_TOT_FAULT_LOWBATTVOLT)
        newRow.SetValue(chargeEvent.nTotFaultHighBatteryVoltage, EnChargeEventHeaderName.HDCOL_TOT_FAULT_HIGHBATTVOLT)
        newRow.SetValue(chargeEvent.nTotFaultChgTimeout, EnChargeEventHeaderName.HDCOL_TOT_FAULT_CHARGETIMEOUT)
        newRow.SetValue(chargeEvent.nTotFaultOverTemp, EnChargeEventHeaderName.HDCOL_TOT_FAULT_OVERTEMP)
        newRow.SetValue(chargeEvent.nTotFaultBatteryDefective, EnChargeEventHeaderName.HDCOL_TOT_FAULT_BATTERYDEFECTIVE)
        newRow.SetValue(chargeEvent.nTotFaultQuiQInternal, EnChargeEventHeaderName.HDCOL_TOT_FAULT_QUIQINTERNAL)
        newRow.SetValue(chargeEvent.nTotFaultBatteryTemp, EnChargeEventHeaderName.HDCOL_TOT_FAULT_BATTERYTEMP)
        newRow.SetValue(chargeEvent.nEventType, EnChargeEventHeaderName.HDCOL_EVENT_TYPE)
        Return newRow
    End Function

    Public Overrides Function GetFromDB() As Boolean
        ' A fresh list each time means no events from a previous sort order remain. The database
        ' fills it already ordered, which is why Display does no sorting of its own.
        m_listChargeEvents = New List(Of ChargeEventStruct)
        m_db.GetAllChargeEventsSorted(m_listChargeEvents, SortOrderDescription)
        ' The result is always True, so callers cannot detect a failed load from it.
        Return True
    End Function

    Protected Overrides Sub OnColumnHeaderMouseClick(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        Cursor = Cursors.WaitCursor

        ' The current direction is read before the glyphs can be cleared, so a plain click still
        ' toggles this column. A column showing Ascending turns Descending; a column showing None
        ' or Descending turns Ascending.
        Dim currSortOrder =
            Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection
        ' Without Ctrl the clicked column alone sorts; with Ctrl it joins up to three.
        If (Control.ModifierKeys And Keys.Control) <> Keys.Control Then
            _columnSorter.SetSortColumns(1)
            For Each col As DataGridViewColumn In Columns
                col.HeaderCell.SortGlyphDirection = SortOrder.None
            Next
        Else
            ' With Ctrl held, the earlier glyphs are kept and up to three sort columns remain.
            _columnSorter.SetSortColumns(3)
        End If
        If currSortOrder = SortOrder.Ascending Then
            Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection =
                SortOrder.Descending
        Else
            Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection =
                SortOrder.Ascending
        End If
        ' The modifier keys are passed on so the sorter can tell a Ctrl click from a plain one.
        _columnSorter.SetSortColumn(e.ColumnIndex, Control.ModifierKeys)
        ' Reloading, clearing and redrawing in this order applies the new sort, and Display then
        ' redraws all glyphs from the sorter's state.
        GetFromDB()
        ClearAll()
        Display()

        Cursor = Cursors.Default
    End Sub
End Class
