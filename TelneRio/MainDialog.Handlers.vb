' Handlers and helpers for the main form turn timer ticks, list, grid and menu events into calls
' on the charger link (charger), two background workers (statusApp and programmerApp) and the
' local event database (m_db). Each action in this file that reads events from or programs the
' charger calls statusApp.StopWork first, then a programmerApp method. Progress comes back through
' ProgressReported into barProgress and UpdateStatus. The KeyDown and KeyUp handlers share Ctrl
' flags to give both algorithm-related list boxes Ctrl+A select-all. The download and upload
' preferences are stored as "True"/"False" strings under a LocalMachine registry key, one value
' per operator type, and lastStatus supplies the serial number and connection state most actions
' depend on.
Imports TorvaNo
Imports TorvaNo.Communications
Imports Microsoft.Win32

Partial Public Class MainDialog
    Inherits System.Windows.Forms.Form

#Region "Private New Timer Handlers"

    ''' <summary>
    ''' Each tick rescans algPath, so the file lists follow files that are added or removed outside
    ''' the program.
    ''' </summary>
    Private Sub timStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerStatus.Tick

        GetFileList(algPath)

    End Sub

#End Region

#Region "PrivateBackgroundWorkerMessageHandlers"


    ''' <summary>
    ''' programmerApp raises this event. barProgress.Value throws if percentComplete falls outside
    ''' the bar's Minimum..Maximum range. A Nothing status moves only the bar, which is how
    ''' UpdateDownloadQueue resets it with (0, Nothing).
    ''' </summary>
    Private Sub programmerApp_ProgressReported(ByVal percentComplete As Integer, ByVal status As Communications.ChargerStatus) Handles programmerApp.ProgressReported

        barProgress.Value = percentComplete
        If Not status Is Nothing Then
            UpdateStatus(status)
        End If
    End Sub

#End Region

#Region "Private Keyboard Handlers"

    ''' <summary>
    ''' Caps the selection at MAX_CHARGER_SLOTS. Once the count exceeds it by one, the item reported
    ''' by SelectedItem is dropped, which brings the count back to the cap and raises this event
    ''' once more, with no further change.
    ''' </summary>
    Private Sub lstAlgorithm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAlgorithm.SelectedIndexChanged

        Dim cnt As Integer
        cnt = lstAlgorithm.SelectedItems.Count
        If cnt > MAX_CHARGER_SLOTS Then
            lstAlgorithm.SelectedItems.Remove(lstAlgorithm.SelectedItem)
        End If


    End Sub

    Private Sub lstCharger_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstCharger.KeyDown

        ' KeyCode is tested because under Mono KeyValue also carries the modifier bits. Ctrl+A is
        ' noted on key down, and the list is selected on key up.
        If e.KeyCode = Keys.ControlKey Then
            m_bCtrlChargerDown = True
        End If
        ' The Ctrl flag stays set until Ctrl's KeyUp, so each press of A while Ctrl is held arms
        ' select-all again.
        If m_bCtrlChargerDown = True AndAlso e.KeyCode = Keys.A Then
            m_bChargerAll = True
        End If

    End Sub

    ''' <summary>
    ''' KeyUp does two things: it releases the Ctrl latch, and it performs any select-all that
    ''' KeyDown armed.
    ''' </summary>
    Private Sub lstCharger_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstCharger.KeyUp

        If m_bCtrlChargerDown = True AndAlso e.KeyValue = Keys.ControlKey Then
            m_bCtrlChargerDown = False
        End If
        ' Select-all runs when the key pressed after Ctrl+A is released, normally A itself. The
        ' flag is cleared first so the list is selected once per press.
        If m_bChargerAll = True Then
            m_bChargerAll = False
            ' The selection is cleared and then every index is set, so the result does not depend
            ' on the earlier selection. An empty list leaves the loop with nothing to do, because
            ' the upper bound is -1.
            lstCharger.SelectedItems.Clear()
            Dim cnt As Integer
            For cnt = 0 To lstCharger.Items.Count - 1
                lstCharger.SetSelected(cnt, True)
            Next
            lstCharger.Invalidate()

        End If

    End Sub

    Private Sub lstAlgorithm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstAlgorithm.KeyDown

        If e.KeyCode = Keys.ControlKey Then
            m_bCtrlAlgorithmDown = True
        End If
        If m_bCtrlAlgorithmDown = True AndAlso e.KeyCode = Keys.A Then
            m_bAlgorithmAll = True
        End If

    End Sub

    Private Sub lstAlgorithm_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstAlgorithm.KeyUp

        If m_bCtrlAlgorithmDown = True AndAlso e.KeyValue = Keys.ControlKey Then
            m_bCtrlAlgorithmDown = False
        End If
        ' Select-all for the algorithm list uses the same latch as the charger list.
        If m_bAlgorithmAll = True Then
            m_bAlgorithmAll = False
            lstAlgorithm.SelectedItems.Clear()
            Dim cnt As Integer
            ' Each SetSelected call raises SelectedIndexChanged, and
            ' lstAlgorithm_SelectedIndexChanged trims the selection whenever it passes
            ' MAX_CHARGER_SLOTS. Ctrl+A here therefore ends with at most that many files selected.
            For cnt = 0 To lstAlgorithm.Items.Count - 1
                lstAlgorithm.SetSelected(cnt, True)
            Next
            lstAlgorithm.Invalidate()

        End If

    End Sub


#End Region

#Region "Private Button Handlers"

    Private Sub btnTest1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


#End Region

#Region "Private Helper Functions"
    ''' <summary>
    ''' Both charts get their titles, colours, ranges and series names here, then are hidden. A
    ''' hidden chart cannot receive the double-clicks that open the large chart.
    ''' </summary>
    Private Sub InitCharts()

        chartAmps.Init("DC Current", "Time (seconds)", Color.Red, "Amps", 0, 40, "current", "curr-ref")
        chartVolts.Init("DC Voltage", "Time (seconds)", Color.Blue, "Volts", 0, 100, "volts", "volt-ref")
        chartAmps.Visible = False   ' THIS FUNCITONALITY TAKEN OUT FOR MOE2 BETA
        chartVolts.Visible = False   '   ""

    End Sub

    ''' <summary>
    ''' Reloads all three grids from m_db. It is called after any action that can change the stored
    ''' events, so the charge, system and combined views stay in step.
    ''' </summary>
    Private Sub RefreshGridViews()

        gridChargeView.RefreshChargeEventEntries()
        gridSystemView.RefreshSystemEventEntries()
        gridAllView.RefreshAllEventEntries()


    End Sub

    ''' <summary>
    ''' Returns True only when ClearDB ran without throwing. Cancel returns False with nothing
    ''' changed. Yes exports first and returns False without clearing if the export fails. No clears
    ''' without saving.
    ''' </summary>
    Private Function ClearAllData() As Boolean

        Try

            Dim strType As String
            Dim r As MsgBoxResult
            Dim msg As String = ""
            Dim caption As String = ""

            strType = "mdb"

            msg = "This will erase all database entries." & vbCrLf & "Do you want to save the database first before clearing it?"
            caption = "Clear Entire Database Request"

            r = MsgBox(msg, MsgBoxStyle.YesNoCancel, caption)
            If r = MsgBoxResult.Cancel Then
                Return False
            ElseIf r = MsgBoxResult.Yes Then
                If ExportExistingDatabase() = False Then
                    MsgBox("Error saving database file, aborting.  Database not cleared.", MsgBoxStyle.Critical, "Database Save Error")
                    Return False
                End If

            End If

            ' The wait cursor covers the clear and the grid reload. The Catch block restores the
            ' default cursor as well, so an exception does not leave the cursor stuck.
            Me.Cursor = Cursors.WaitCursor
            m_db.ClearDB()
            RefreshGridViews()
            Me.Cursor = Cursors.Default

        Catch ErrObj As Exception
            ' An exception is written to Trace and, like Cancel or a failed save, returns False.
            Trace.WriteLine(ErrObj.Message)
            Me.Cursor = Cursors.Default
            Return False
        Finally
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Runs only in auto-download mode. It starts an event read when the charger reports a nonzero
    ''' last event number that differs from the top number already known. For example,
    ''' m_nTopChargeEvent = 120 and nLastChargeEvent = 125 triggers a read, while a report of 0 does
    ''' not.
    ''' </summary>
    Private Sub UpdateDownloadQueue(ByVal lastStatus As Communications.ChargerStatus)

        'Count all events on a non-zero charger event
        'and then request read from charger
        If AutoDownloadToolStripMenuItem.Checked = True Then
            If (m_nTopChargeEvent <> lastStatus.nLastChargeEvent AndAlso _
                lastStatus.nLastChargeEvent > 0) OrElse _
                (m_nTopSystemEvent <> lastStatus.nLastSystemEvent AndAlso _
                 lastStatus.nLastSystemEvent > 0) Then
                ' Calls the Upload menu handler directly with throwaway arguments, so automatic
                ' and manual reads follow the same stop-then-read sequence.
                UploadToolStripMenuItem_Click(New Object, New System.EventArgs)
            End If
        Else
            ' In manual mode, only the progress bar is reset to 0. The Nothing status makes
            ' ProgressReported skip UpdateStatus.
            programmerApp_ProgressReported(0, Nothing)
        End If

    End Sub

    Private Function DetermineWindowsVersion(ByVal osInfo As System.OperatingSystem) As String

        Return ("Window 95")

    End Function

#End Region

#Region "Private File Menu Handlers"

    ''' <summary>
    ''' The Boolean result is discarded. ClearAllData has already shown the user any error or
    ''' cancellation.
    ''' </summary>
    Private Sub ClearAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAllToolStripMenuItem.Click

        ClearAllData()

    End Sub

    ''' <summary>
    ''' SerialSelectionDlg in DeleteDB mode performs the per-charger deletion. The grids refresh
    ''' whatever the dialog returns.
    ''' </summary>
    Private Sub ClearChargerRecordsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearChargerRecordsToolStripMenuItem.Click

        Dim frm As New SerialSelectionDlg(m_db, SerialSelectionDlg.DelImExType.DeleteDB)

        frm.ShowDialog()

        RefreshGridViews()

    End Sub

    Private Sub ClearToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' The chosen .mdb file is merged into m_db through AddDatabase. The grids refresh even when no
    ''' file was picked.
    ''' </summary>
    Private Sub AllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllToolStripMenuItem.Click

        ImportExistingDatabase()
        RefreshGridViews()

    End Sub

    ''' <summary>
    ''' Per-charger import refreshes the grids only when the dialog returns OK.
    ''' </summary>
    Private Sub ChargerRecordsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChargerRecordsToolStripMenuItem.Click

        Dim frm As New SerialSelectionDlg(m_db, SerialSelectionDlg.DelImExType.ImportDB)

        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            RefreshGridViews()
        End If

    End Sub

    Private Sub ConnectedChargerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub

    ''' <summary>
    ''' Exports the whole database under a timestamped name. The success flag is not checked here.
    ''' </summary>
    Private Sub AllToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllToolStripMenuItem2.Click


        ExportExistingDatabase()

    End Sub

    ''' <summary>
    ''' Export changes no stored data, so no grid refresh follows.
    ''' </summary>
    Private Sub ChargerRecordsToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChargerRecordsToolStripMenuItem2.Click

        Dim frm As New SerialSelectionDlg(m_db, SerialSelectionDlg.DelImExType.ExportDB)

        frm.ShowDialog()

    End Sub

    Private Sub ConnectedChargerToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub AllToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub

    Private Sub ChargerRecordsToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ConnectedChargerToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ClearToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearToolStripMenuItem.Click

    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click

    End Sub

#End Region

    ''' <summary>
    ''' Manual event read from the connected charger. Status polling is stopped before GetEvents is
    ''' called, the same order every charger action in this file uses. Any exception is traced,
    ''' shown to the user, and the cursor is restored.
    ''' </summary>
    Private Sub UploadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadToolStripMenuItem.Click

        Try

            Me.Cursor = Cursors.WaitCursor
            statusApp.StopWork()
            programmerApp.GetEvents()
            Me.Cursor = Cursors.Default

        Catch ErrObj As Exception
            Trace.WriteLine(ErrObj.Message)
            Me.Cursor = Cursors.Default
            MsgBox(ErrObj.Message, MsgBoxStyle.Exclamation)
        Finally
        End Try


    End Sub

    ''' <summary>
    ''' The state chosen in SetChargeStateDlg goes to SetNextRunningState. Any result other than
    ''' Complete produces a warning. Closing the dialog without OK sends nothing.
    ''' </summary>
    Private Sub StepChargingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StepChargingToolStripMenuItem.Click

        Dim frm As New SetChargeStateDlg()
        Dim rResult As System.Windows.Forms.DialogResult
        rResult = frm.ShowDialog()
        If rResult = Windows.Forms.DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            Dim res As ProgrammingResult
            Dim state As Integer = frm.State
            res = charger.SetNextRunningState(state)
            If (res <> ProgrammingResult.Complete) Then
                MessageBox.Show("Setting New State Failed.", "Failed Setting", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Me.Cursor = Cursors.Default
        End If

    End Sub

    Private Sub MonitorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        StartLargeChart()

    End Sub

    Private Sub DownloadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownloadToolStripMenuItem.Click


        ' The download dialog is tied to the serial number in lastStatus, the most recent status
        ' read.
        Dim upldg As New UploadCharger(m_db, charger, lastStatus.SerialNumber)
        upldg.ShowDialog()


    End Sub

    ''' <summary>
    ''' The COM settings dialog is built on the port of the charger's protocol object. Exceptions
    ''' from building or showing it go only to Trace.
    ''' </summary>
    Private Sub SetCOMPortToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetCOMPortToolStripMenuItem.Click
        Dim dlg As frmCOMSettings = Nothing
        Try
            dlg = New frmCOMSettings(charger.Protocol.Port)
            dlg.ShowDialog()
        Catch ErrObj As Exception
            Trace.WriteLine(ErrObj.Message)
        Finally
        End Try
    End Sub

    Private Sub SaveAsCSVToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsCSVToolStripMenuItem.Click

        ' The CSV dialog receives the database, the operator type and the bgwDatabase background
        ' worker.
        Dim frm As New GenerateCSVDlg(m_db, PassEncryption.OperatorType, bgwDatabase)
        frm.ShowDialog()

    End Sub

    ''' <summary>
    ''' Only Yes acts, so No and Cancel both leave the charger untouched. When the clear returns
    ''' Complete, polling stops and events are read again. The grids refresh either way.
    ''' </summary>
    Private Sub ClearSystemEvents_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearSystemEventsToolStrip.Click

        Dim res As ProgrammingResult
        Dim result As System.Windows.Forms.DialogResult
        Dim msg As String

        msg = String.Format("The QuiProgrammer CT is about to clear all system events in the {0} charger (S/N: {1}).  Events will still be kept in the local database.  Continue?", vbNewLine, lastStatus.SerialNumber)
        result = MessageBox.Show(msg, _
            "Clear System Event Queue for Charger", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
        If result = System.Windows.Forms.DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            res = charger.ClearSystemEvents()
            If res = ProgrammingResult.Complete Then
                statusApp.StopWork()
                programmerApp.GetEvents()
            End If

            RefreshGridViews()

            Me.Cursor = Cursors.Default
        End If

    End Sub

    Private Sub ClearChargeEventsToolStrip_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearChargeEventsToolStrip.Click

        Dim res As ProgrammingResult
        Dim result As System.Windows.Forms.DialogResult
        Dim msg As String

        ' Charge events follow the same sequence as system events: confirm, clear on the charger,
        ' read events again on Complete, then refresh.
        msg = String.Format("The QuiProgrammer CT is about to clear all charge events in the {0} charger (S/N: {1}).  Events will still be kept in the local database.  Continue?", vbNewLine, lastStatus.SerialNumber)
        result = MessageBox.Show(msg, _
            "Clear Charge Event Queue for Charger", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
        If result = System.Windows.Forms.DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            res = charger.ClearChargeEvents()
            If res = ProgrammingResult.Complete Then
                statusApp.StopWork()
                programmerApp.GetEvents()
            End If

            RefreshGridViews()

            Me.Cursor = Cursors.Default
        End If


    End Sub

    ''' <summary>
    ''' The battery code is sent only when the dialog returns OK and the code passes IsValidCode.
    ''' Any other outcome, including OK with an invalid code, shows the cancelled message.
    ''' </summary>
    Private Sub NewBatteryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewBatteryToolStripMenuItem.Click

        Dim frm As New BatteryCodeDlg
        Dim rResult As System.Windows.Forms.DialogResult
        rResult = frm.ShowDialog()
        If rResult = Windows.Forms.DialogResult.OK AndAlso frm.IsValidCode = True Then
            ' The timestamp sent with the new battery record comes from this PC's clock at the
            ' moment of the call.
            Dim tmDateTime As DateTime = System.DateTime.Now
            Me.Cursor = Cursors.WaitCursor
            Dim res As ProgrammingResult
            res = charger.NewBattery(tmDateTime, frm.BatteryCode)
            If res = ProgrammingResult.Complete Then
                statusApp.StopWork()
                programmerApp.GetEvents()
            End If
            Me.Cursor = Cursors.Default
        Else
            MessageBox.Show("New Battery call was cancelled.", "New Battery Call Failed.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        ' The cursor is reset on both branches, so the message path also ends with the default
        ' cursor.
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' The two voltage menu items behave as a pair in which checking one unchecks the other.
    ''' m_bVoltFiltered is passed by value when StartLargeChart builds a SuperSizeView, so a later
    ''' change is not passed to a view that is already open.
    ''' </summary>
    Private Sub FilteredVoltageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilteredVoltageToolStripMenuItem.Click

        FilteredVoltageToolStripMenuItem.CheckState = CheckState.Checked
        TemperatureCompensatedToolStripMenuItem.CheckState = CheckState.Unchecked
        m_bVoltFiltered = True

    End Sub

    ''' <summary>
    ''' Selecting temperature compensation clears the filtered flag used for the next large chart.
    ''' </summary>
    Private Sub TemperatureCompensatedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TemperatureCompensatedToolStripMenuItem.Click

        TemperatureCompensatedToolStripMenuItem.CheckState = CheckState.Checked
        FilteredVoltageToolStripMenuItem.CheckState = CheckState.Unchecked
        m_bVoltFiltered = False

    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click

        Me.Cursor = Cursors.WaitCursor
        Me.Close()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Decides which control sits in ChargeEventDatabaseSplitPanel: SplittViewLayoutPanel in
    ''' separate mode, gridAllView in combined mode. The Contains checks make repeated calls with
    ''' the same value harmless, with no duplicate adds or failed removes.
    ''' </summary>
    Private Sub SetSystemChargerViews(ByVal bSeparateViews As Boolean)

        If bSeparateViews = True Then

            If ChargeEventDatabaseSplitPanel.Controls.Contains(gridAllView) Then
                ChargeEventDatabaseSplitPanel.Controls.Remove(gridAllView)
            End If

            If Not ChargeEventDatabaseSplitPanel.Controls.Contains(SplittViewLayoutPanel) Then
                ChargeEventDatabaseSplitPanel.Controls.Add(SplittViewLayoutPanel)
                ' Moving the added control to index 0 puts it at the front of the z-order.
                ' WinForms docks the front control last, so it takes whatever space the panel's
                ' other children leave.
                ChargeEventDatabaseSplitPanel.Controls.SetChildIndex(SplittViewLayoutPanel, 0)
            End If

            SplittViewLayoutPanel.Visible = True
            gridAllView.Visible = False
            SplittViewLayoutPanel.Refresh()

        Else

            If ChargeEventDatabaseSplitPanel.Controls.Contains(SplittViewLayoutPanel) Then
                ChargeEventDatabaseSplitPanel.Controls.Remove(SplittViewLayoutPanel)
            End If

            If Not ChargeEventDatabaseSplitPanel.Controls.Contains(gridAllView) Then
                ChargeEventDatabaseSplitPanel.Controls.Add(gridAllView)
                ' gridAllView goes to the front of the z-order the same way when combined mode is
                ' restored.
                ChargeEventDatabaseSplitPanel.Controls.SetChildIndex(gridAllView, 0)
            End If

            gridAllView.Visible = True
            gridAllView.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Each tick only increments m_nCounter.
    ''' </summary>
    Private Sub timerDummy_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerDummy.Tick

        m_nCounter = m_nCounter + 1

    End Sub


    Private Sub chartAmps_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chartAmps.DoubleClick

        ' Originally charge tracker displayed full charge history graph in new window when user double clicked
        ' on curren graph.  Now it displays data history in a new window.
        StartLargeChart()

    End Sub

    Private Sub chartVolts_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chartVolts.DoubleClick

        ' Originally charge tracker displayed full charge history graph in new window when user double clicked
        ' on voltage graph.  Now it displays data history in a new window.
        StartLargeChart()

    End Sub

    ''' <summary>
    ''' Keeps one large view at a time. An existing view that has not been disposed only gets focus.
    ''' Once it is closed, it is disposed and a new one is built from m_binLog, the current serial
    ''' number and the voltage mode.
    ''' </summary>
    Private Sub StartLargeChart()

        Dim bFound As Boolean = False

        If Not IsNothing(m_largeDisplay) AndAlso Not m_largeDisplay.IsDisposed Then
            'Bring the large display into focus
            m_largeDisplay.Focus()
            bFound = True
        End If

        If bFound = False Then
            m_largeDisplay = New SuperSizeView(Me, m_binLog, lastStatus.SerialNumber, m_bVoltFiltered)
            m_largeDisplay.Show()
        End If



    End Sub


    ''' <summary>
    ''' Returns True once a file name has been handed to m_db.AddDatabase.
    ''' </summary>
    Private Function ImportExistingDatabase() As Boolean

        Dim dlg As New OpenFileDialog
        Dim res As DialogResult
        With dlg
            .FileName = ""
            .Filter = "Microsoft Access Database(*.mdb)|*.mdb|All files|*.*"
        End With

        res = dlg.ShowDialog
        Do
        Loop While res = Windows.Forms.DialogResult.OK AndAlso dlg.CheckFileExists = False

        ' FileName is set to the empty string before the dialog opens, so a cancelled dialog
        ' leaves it empty and the method returns False without touching m_db.
        If dlg.FileName = "" Then
            Return False
        End If
        Me.Cursor = Cursors.WaitCursor
        m_db.AddDatabase(dlg.FileName)
        Me.Cursor = Cursors.Default
        Return True

    End Function

    ''' <summary>
    ''' The export name is DBall-YYYYMMDD-HHMMSS with zero padding. For example, a time of 9:05:07
    ''' gives the suffix 090507, so exports made in different seconds get different names. The
    ''' Boolean result comes straight from SaveDatabase.
    ''' </summary>
    Private Function ExportExistingDatabase() As Boolean

        Dim strName As String = ""
        Dim dDateTime As Date = System.DateTime.Now
        Dim strNameExtension As String = String.Format("{0:D4}{1:D2}{2:D2}-{3:D2}{4:D2}{5:D2}", dDateTime.Year, dDateTime.Month, dDateTime.Day, dDateTime.Hour, dDateTime.Minute, dDateTime.Second)

        strName = String.Format("DBall-{0}", strNameExtension)

        Return m_db.SaveDatabase(strName)

    End Function

    ''' <summary>
    ''' Only a Checked state selects separate views. Unchecked and Indeterminate both select the
    ''' combined grid.
    ''' </summary>
    Private Sub cbSeparate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSeparate.CheckedChanged

        Dim bSepView As Boolean = False

        If cbSeparate.CheckState = CheckState.Checked Then
            bSepView = True
        End If

        SetSystemChargerViews(bSepView)

    End Sub

    Private Sub AboutToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click

        Dim frm As New AboutDlg
        frm.ShowDialog()


    End Sub


    ''' <summary>
    ''' Clears any selection as soon as one appears, so the grid never shows selected cells.
    ''' ClearSelection raises this event again, but the count is then 0, so the handler does not
    ''' loop.
    ''' </summary>
    Private Sub gridChargeView_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridChargeView.SelectionChanged

        If gridChargeView.SelectedCells.Count > 0 Then
            gridChargeView.ClearSelection()
        End If

    End Sub

    ''' <summary>
    ''' The system event grid suppresses selection the same way.
    ''' </summary>
    Private Sub gridSystemView_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridSystemView.SelectionChanged

        If gridSystemView.SelectedCells.Count > 0 Then
            gridSystemView.ClearSelection()
        End If

    End Sub

    ''' <summary>
    ''' The combined grid suppresses selection the same way.
    ''' </summary>
    Private Sub gridAllView_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridAllView.SelectionChanged

        If gridAllView.SelectedCells.Count > 0 Then
            gridAllView.ClearSelection()
        End If

    End Sub

    ''' <summary>
    ''' Only writes a trace line. It does not sort or otherwise change the grid.
    ''' </summary>
    Private Sub gridAllView_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles gridAllView.ColumnHeaderMouseClick

        Try

            Trace.WriteLine("gridAllView header mouse click handler")

        Catch ErrObj As Exception
            Trace.WriteLine("gridAllView header mouse click handler exception - " + ErrObj.Message.ToString)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' The browser starts at the folder currently in txtFolder. After OK, the caret moves near the
    ''' end of the path and the box scrolls so the folder name stays visible, then the file lists
    ''' are rebuilt from the new path.
    ''' </summary>
    Private Sub butBrowse_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrowse.Click

        Dim dlg As New FolderBrowserDialog
        dlg.ShowNewFolderButton = False
        dlg.Description = "Please select the folder that contains the algorithm files (*.enc)"
        dlg.SelectedPath = txtFolder.Text
        If dlg.ShowDialog() = DialogResult.OK Then
            txtFolder.Text = dlg.SelectedPath
            txtFolder.Select(txtFolder.TextLength - 1, 0)
            txtFolder.ScrollToCaret()
            GetFileList(txtFolder.Text)
        End If

    End Sub

    ''' <summary>
    ''' Starts programming the charger. It acts only in Bootloader or Application state, shows a
    ''' driver message for None, and does nothing in any other state. A selected software file takes
    ''' priority over selected algorithms. The two click handlers clear each other's list, so a
    ''' mouse click leaves only one of them selected.
    ''' </summary>
    Private Sub picRight_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picRight.Click

        picRight.Enabled = False

        Select Case lastStatus.ChargerState

            Case ChargerStatus.ChargerConnect.Bootloader, ChargerStatus.ChargerConnect.Application
                Me.Cursor = Cursors.WaitCursor
                ' we are connected to the charger
                If lstSoftware.SelectedItem IsNot Nothing Then

                    Dim enc As New EncFile
                    ' The file is read from algPath. A read failure and a memory mismatch each
                    ' show a message and restore the cursor. Only the accepted path stops polling
                    ' and starts asynchronous programming.
                    If Not enc.ReadENC((algPath & "\" & CStr(lstSoftware.SelectedItem))) Then
                        Me.Cursor = Cursors.Default
                        MsgBox("Could not read " + CStr(lstSoftware.SelectedItem) + ".", MsgBoxStyle.Exclamation)

                    ElseIf WillChargerAcceptENC(enc) Then

                        statusApp.StopWork()
                        programmerApp.ProgramEncFileAsync(enc)
                    Else
                        Dim msg As String = "This software file cannot be downloaded to this charger." & vbCrLf
                        msg &= "The charger requires more internal memory to be able to use this software file."
                        MsgBox(msg, MsgBoxStyle.Exclamation)
                        Me.Cursor = Cursors.Default
                    End If
                ElseIf lstAlgorithm.SelectedItem IsNot Nothing Then
                    ' Algorithms are refused while the charger reports invalid software. Exit
                    ' Select leaves the whole state Select Case, so nothing is sent.
                    If (lastStatus.Software.IsValid = False) Then
                        Me.Cursor = Cursors.Default
                        MsgBox("The charger requires valid software before algorithms can be loaded.", _
                               MsgBoxStyle.Exclamation)
                        Exit Select
                    End If
                    Dim fileList As New List(Of String)
                    For Each strFName As String In lstAlgorithm.SelectedItems
                        fileList.Add(algPath & "\" & strFName)
                    Next
                    ' Composites are detected before the slot check. When a composite is present,
                    ' the default-algorithm prompt below is skipped.
                    Dim bComposite As Boolean = AnyComposites(fileList)

                    ' More files than charger slots aborts the upload with an explanation, and no
                    ' file is sent.
                    If (fileList.Count > MAX_CHARGER_SLOTS) Then

                        Dim msg As String = "A maximum of " & _
                                            MAX_CHARGER_SLOTS.ToString & _
                                            " algorithm 'slots' are available on the charger (the 'Algorithms Present:' list)." & vbCrLf & "Please deselect some algorithms in the upload list ('Battery Charge Algorithms:') and try again."
                        MsgBox(msg, MsgBoxStyle.Exclamation, "Too Many Algorithms to Upload")
                        Me.Cursor = Cursors.Default
                        fileList.Clear()

                    Else

                        ' At the end of the upload the default algorithms should be as follow

                        ' If one or more alg of a particular type is selected by the charger remove the forced update and keep 
                        ' whatever is selected. If none is selected or not valid on the charger ask the user which ones to keep.

                        Dim bOK As Boolean = False
                        ' The default-algorithm state is reset on every upload attempt, so a
                        ' choice from an earlier upload cannot carry over.
                        strAlgUploadDef = ""
                        DoSetDefaultAlg = False

                        ' the algorithm selected on the charger
                        Dim algSelected As AlgorithmSlot = lastStatus.AlgorithmList.Selected
                        If bComposite = False Then

                            ' Prompts when the charger's selected slot is neither valid nor
                            ' selected, or when lstCharger lists no algorithms. Or evaluates both
                            ' sides. For example, IsValid and Selected both False with 3 items
                            ' listed gives Not(False) = True, so the user is asked. IsValid True
                            ' with 2 items listed skips the prompt and proceeds.
                            If Not (algSelected.IsValid = True OrElse algSelected.Selected = True) Or lstCharger.Items.Count < 1 Then

                                Dim frmAlg As New frmSetDefaultAlg(lstAlgorithm, True)
                                ' When the form reports IsIgnoreDuringUpload, no dialog is shown
                                ' and the upload goes ahead without setting a default.
                                If frmAlg.IsIgnoreDuringUpload = False Then
                                    Dim rRes As DialogResult = frmAlg.ShowDialog()
                                    If rRes = Windows.Forms.DialogResult.OK Then
                                        bOK = True
                                        strAlgUploadDef = frmAlg.SelectedAlgorithm
                                        Dim enc As New EncFile

                                        ' nSetDefAlgIdAsync is taken from the first algorithm row, and
                                        ' the default is set only when the chosen file reads.
                                        If enc.ReadENC(algPath + "\" + strAlgUploadDef) Then
                                            Dim arAlg As EncFile.AlgorithmRow

                                            arAlg = enc.Algorithm(0)
                                            nSetDefAlgIdAsync = arAlg.algId

                                            DoSetDefaultAlg = True
                                        End If
                                    Else
                                        ' do not proceed with download
                                    End If
                                Else
                                    bOK = True
                                End If
                            Else
                                bOK = True
                            End If
                        Else
                            bOK = True
                        End If

                        ' bOK is False only when the user dismissed the default-algorithm dialog
                        ' without OK. In that case the upload stops quietly.
                        If bOK = False Then
                            Me.Cursor = Cursors.Default
                            fileList.Clear()
                        Else


                            ' All selected files are packed into one EncFileList, so a single
                            ' asynchronous job programs them together.
                            Dim eList As New EncFileList
                            eList.ReadENCs(fileList)
                            statusApp.StopWork()
                            programmerApp.ProgramEncFileAsync(eList)

                        End If
                    End If
                Else
                    MsgBox("Please highlight charger software or an algorithm in your Computer.", MsgBoxStyle.Exclamation)
                    Me.Cursor = Cursors.Default
                End If

            Case ChargerStatus.ChargerConnect.None
                ' Any read failure that leaves the state at None lands here, whatever the cause.
                MsgBox("Could not read from QuiQ charger.  Please ensure that the" & vbCrLf & _
                       "QuiQ USB Interface Module driver was installed correctly," & vbCrLf & _
                       "and that the charger is plugged in.", MsgBoxStyle.Exclamation)


        End Select


    End Sub


    ''' <summary>
    ''' Only files that carry low-memory software entries are checked, so algorithm-only files
    ''' always pass. A file with such entries is refused when IsLowMemoryValid reports False for the
    ''' charger's slave.
    ''' </summary>
    Private Function WillChargerAcceptENC(ByVal enc As EncFile) As Boolean

        Dim bAccept As Boolean = True

        If enc.SoftwareLow.Count > 0 Then ' We have software to check for compatibility
            If (Charger.Protocol.IsLowMemoryValid(Charger.Slave) = False) Then
                bAccept = False
            End If
        End If
        Return bAccept

    End Function

    Private Sub lstSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSoftware.Click

        ' Selecting software clears the algorithm selection, so picRight sees one kind of
        ' selection.
        lstAlgorithm.ClearSelected()

    End Sub

    Private Sub lstAlgorithm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAlgorithm.Click

        ' Selecting algorithms clears the software selection for the same reason.
        lstSoftware.ClearSelected()

    End Sub


    'checking for the charger software version
    Private Sub CheckTab(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs)
        ' By VB precedence, the test reads (low memory invalid Or Major < 3) And the page's Text
        ' equals tpChargeEvents.Text. The tab is matched by caption, not by reference. For
        ' example, a valid chip reporting major version 2 is still sent back to tpChargeStatus.
        If (Not (Charger.Protocol.IsLowMemoryValid(Charger.Slave)) = True Or Charger.Software.Major < 3) And e.TabPage.Text = tpChargeEvents.Text Then
            tabContain.SelectTab(tpChargeStatus)
            tpChargeEvents.Hide()
            tpChargeEventsUser.Hide()
            tpProgEvents.Hide()

            MessageBox.Show("This tap is disabled for the connected charger. To view this tap, the connected charger must have MSP430 F148 chipsetwith software version 3 or later.", "QuiQ Charger", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If
    End Sub

    ''' <summary>
    ''' Manual and automatic download act as a pair. The Checked flag set here is what
    ''' UpdateDownloadQueue reads, and SetAutoDownload stores the choice for the current operator
    ''' type.
    ''' </summary>
    Private Sub AutoDownloadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoDownloadToolStripMenuItem.Click

        AutoDownloadToolStripMenuItem.Checked = True
        ManualDownloadToolStripMenuItem.Checked = False
        SetAutoDownload(True)

    End Sub

    ''' <summary>
    ''' Switching to manual stores False for the current operator type, so UpdateDownloadQueue only
    ''' resets the progress bar.
    ''' </summary>
    Private Sub ManualDownloadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManualDownloadToolStripMenuItem.Click

        AutoDownloadToolStripMenuItem.Checked = False
        ManualDownloadToolStripMenuItem.Checked = True
        SetAutoDownload(False)

    End Sub

    ''' <summary>
    ''' Writes "True" or "False" under LocalMachine. The User operator type writes UserAutoDownload,
    ''' and every other type writes TechAutoDownload. The key is opened writable.
    ''' </summary>
    Private Sub SetAutoDownload(ByVal newVal As Boolean)

        Dim strRegValue As String
        Dim ourKey As RegistryKey = Registry.LocalMachine
        Dim strDRWKey As String = "SOFTWARE\\TorvaNo Technologies Corp.\\QuiQChargeTracking"
        Dim keyToQueryEdit As RegistryKey
        Dim strRegName As String

        If PassEncryption.OperatorType = PassEncryption.StartupMode.User Then
            strRegName = "UserAutoDownload"
        Else
            strRegName = "TechAutoDownload"
        End If

        If newVal Then
            strRegValue = "True"
        Else
            strRegValue = "False"
        End If

        keyToQueryEdit = ourKey.OpenSubKey(strDRWKey, True)
        keyToQueryEdit.SetValue(strRegName, strRegValue)
        keyToQueryEdit.Close()

    End Sub

    ''' <summary>
    ''' Reads the operator's download preference and reflects it in the two menu checks. If the key
    ''' is missing it is created. If the value is missing or empty, a default is stored: "False" for
    ''' User and "True" for other types. Any stored string other than exactly "True" selects manual.
    ''' </summary>
    Private Sub SetupAutoDownload()

        Dim strRegValue As String
        Dim ourKey As RegistryKey = Registry.LocalMachine
        Dim strDRWKey As String = "SOFTWARE\\TorvaNo Technologies Corp.\\QuiQChargeTracking"
        Dim keyToQueryEdit As RegistryKey
        Dim strRegName As String
        Dim strDefaultVal As String

        If PassEncryption.OperatorType = PassEncryption.StartupMode.User Then
            strRegName = "UserAutoDownload"
            strDefaultVal = "False"
        Else
            strRegName = "TechAutoDownload"
            strDefaultVal = "True"
        End If

        keyToQueryEdit = ourKey.OpenSubKey(strDRWKey, False)

        If IsNothing(keyToQueryEdit) Then
            keyToQueryEdit = ourKey.CreateSubKey(strDRWKey)
        End If

        strRegValue = CStr(keyToQueryEdit.GetValue(strRegName, ""))

        If strRegValue = "" Then
            ' The key from OpenSubKey(..., False) is read-only, so it is closed and reopened
            ' writable before the default is stored. Reading the value back makes strRegValue hold
            ' what was written.
            keyToQueryEdit.Close()
            keyToQueryEdit = ourKey.OpenSubKey(strDRWKey, True)
            keyToQueryEdit.SetValue(strRegName, strDefaultVal)
            strRegValue = CStr(keyToQueryEdit.GetValue(strRegName, ""))
        End If
        keyToQueryEdit.Close()

        If (strRegValue = "True") Then
            AutoDownloadToolStripMenuItem.Checked = True
            ManualDownloadToolStripMenuItem.Checked = False
        Else
            AutoDownloadToolStripMenuItem.Checked = False
            ManualDownloadToolStripMenuItem.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Follows the same pattern as SetAutoDownload, but writes UserAutoUpload or TechAutoUpload
    ''' depending on the operator type.
    ''' </summary>
    Private Sub SetAutoUpload(ByVal newVal As Boolean)

        Dim strRegValue As String
        Dim ourKey As RegistryKey = Registry.LocalMachine
        Dim strDRWKey As String = "SOFTWARE\\TorvaNo Technologies Corp.\\QuiQChargeTracking"
        Dim keyToQueryEdit As RegistryKey
        Dim strRegName As String

        If PassEncryption.OperatorType = PassEncryption.StartupMode.User Then
            strRegName = "UserAutoUpload"
        Else
            strRegName = "TechAutoUpload"
        End If

        If newVal Then
            strRegValue = "True"
        Else
            strRegValue = "False"
        End If

        keyToQueryEdit = ourKey.OpenSubKey(strDRWKey, True)
        keyToQueryEdit.SetValue(strRegName, strRegValue)
        keyToQueryEdit.Close()

    End Sub


End Class
