' Turns each charger status report into screen state, and also sets up the local database and
' finishes a pending default-algorithm selection after an upload. UpdateStatus handles
' statusApp.ResultsReported and is the hub of the file. It stores the report in lastStatus, then
' drives the menus, the lamp event, the charge-event tab, the per-state buttons and list, the
' developer binary log, the algorithm list and the download indicator. The screen-writing helpers
' format single labels from a ChargerStatus. SetEnActiveChgCharts reads lastStatus rather than a
' parameter, so lastStatus must be set before it runs. The timer handler SetDefaultAlg_Tick works
' from strAlgUploadDef and bAlgUploadDef, clears the pending name on every tick, and uses the
' shared charger object.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Threading
Imports QuiQCharge3Charting


Imports System.Data.OleDb
Imports Microsoft
Imports System.IO.Ports
Imports Microsoft.VisualBasic.FileIO
Imports MySql.Data.MySqlClient
Imports TorvaNo.Communications
Imports System.Text
Partial Public Class MainDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The code casts this to QuiqCharger in UpdateStatus, UpdateTopChargeEventNumbers and the
    ''' timer handler, so those paths need the object to be a QuiqCharger; any other subtype makes
    ''' CType throw InvalidCastException.
    ''' </summary>
    Private WithEvents charger As AbstractCharger
#Region "Init DB"
    ''' <summary>
    ''' Creates the Support folder under the startup path if needed, builds the database object tied
    ''' to bgwDatabase, and only then enables timerDBStatus, so the status timer starts with m_db
    ''' already assigned.
    ''' </summary>
    Private Sub InitDatabase(ByVal startupMode As StartupMode)
        Dim SupportDir As String = Application.StartupPath & "\Support"
        If Not FileIO.FileSystem.DirectoryExists(SupportDir) Then 'make sure that a support directory has been created
            FileIO.FileSystem.CreateDirectory(SupportDir)
        End If

        Dim strDBFilename As String = QuiQClubDataBase.GetFileName()


        ' GetTotalAmpHours calls methods on m_db, so this assignment has to happen before any
        ' connected report reaches ScreenWriteActiveCharge.
        m_db = New QuiQClubDataBase(strDBFilename, bgwDatabase)
        timerDBStatus.Enabled = True
    End Sub

#End Region

#Region "Update"

    ''' <summary>
    ''' All six charger-dependent menu items follow one flag: they are enabled only in the
    ''' ChargerConnected state, and every other state, Loading and Communicating included, disables
    ''' them.
    ''' </summary>
    Private Sub UpdateMenuStrip(ByVal status As ChargerStatus)
        Dim bEnabled As Boolean = False
        If status.ChargerState = ChargerStatus.ChargerConnect.ChargerConnected Then bEnabled = True

        ReferenceVoltageDisplayToolStripMenuItem.Enabled = bEnabled
        UploadToolStripMenuItem.Enabled = bEnabled
        DownloadToolStripMenuItem.Enabled = bEnabled
        StepChargingToolStripMenuItem.Enabled = bEnabled
        ClearSystemEventsToolStrip.Enabled = bEnabled
        ClearChargeEventsToolStrip.Enabled = bEnabled

    End Sub

    ''' <summary>
    ''' Copies the selected slot's Id and its two version parts out through the ByRef arguments, so
    ''' the caller can pass them straight on to the binary log.
    ''' </summary>
    Private Sub GetSelectedAlg(ByVal status As TorvaNo.Communications.ChargerStatus, ByRef nAlgID As Integer, _
        ByRef nVerHi As Integer, ByRef nVerLo As Integer)

        Dim currentAlg As AlgorithmSlot

        currentAlg = status.AlgorithmList.Selected

        nAlgID = currentAlg.Id
        nVerHi = currentAlg.Ver.Hi
        nVerLo = currentAlg.Ver.Lo
    End Sub

    ''' <summary>
    ''' Runs once per status report. Steps that change many controls come first, and the download
    ''' indicator is settled last from the connection state and the algorithm memory check.
    ''' </summary>
    Private Sub UpdateStatus(ByVal status As ChargerStatus) Handles statusApp.ResultsReported
        ' This must be the first step, because SetEnActiveChgCharts (reached through the Select
        ' below) tests lastStatus and not its argument; assigning later would make it judge the
        ' previous report.
        lastStatus = status
        '   Fixup/change the Menu enabled/disable based on the Current Charger
        UpdateMenuStrip(lastStatus)
        ' The charger's lamps (LEDIndicators): 100 % on when the charge is complete; 80 % flashing
        ' below 80 % and on above it; AC on while a charger answers; fault on with any fault bit.
        RaiseEvent NewChargerStatusValues( _
            If((lastStatus.nChargeStatus And QuiqCharger.ChargeStatus.COMPLETE) <> 0, QuiqCharger.LightActionSelection.LightOn, QuiqCharger.LightActionSelection.LightOff), _
            If((lastStatus.nChargeStatus And QuiqCharger.ChargeStatus.ABOVE80) <> 0, QuiqCharger.LightActionSelection.LightOn, _
               If((lastStatus.nChargeStatus And QuiqCharger.ChargeStatus.LESSTHAN80) <> 0, QuiqCharger.LightActionSelection.LightFlash, QuiqCharger.LightActionSelection.LightOff)), _
            If(lastStatus.ChargerState <> ChargerStatus.ChargerConnect.NoCharger, QuiqCharger.LightActionSelection.LightOn, QuiqCharger.LightActionSelection.LightOff), _
            If(lastStatus.nChgFltPattern <> 0, QuiqCharger.LightActionSelection.LightOn, QuiqCharger.LightActionSelection.LightOff))

        Dim algMemState As AlgMemReportType

        ' The string is taken once here and written to txtStatus only after the per-state
        ' handling.
        Dim statusString As String = lastStatus.ToString
        Dim statusDescription As String = ""
        ' CSV saving is blocked only while data is being received; every other state, NoCharger
        ' included, leaves it enabled.
        If lastStatus.ChargerState = ChargerStatus.ChargerConnect.ChargerCommunicating Then
            SaveAsCSVToolStripMenuItem.Enabled = False
        Else
            SaveAsCSVToolStripMenuItem.Enabled = True
        End If


        ' The charge-event tab layout is decided for every state before the state-specific
        ' handling below.
        SetEnChargeEventDatabaseTab(lastStatus.ChargerState)

        Select Case lastStatus.ChargerState
            Case ChargerStatus.ChargerConnect.ChargerConnected

                '   If Charger Connected then display charger highlighting
                UpdateCurrentVoltage(lastStatus)
                ' The log object is created on the first connected report and then kept; later
                ' reports reuse it.
                If IsNothing(m_binLog) Then
                    m_binLog = New BinaryLogging
                End If
                ' Version packing, binary logging and the download queue run only when
                ' UpdateActiveCharge returns True; the button handling after this If runs on every
                ' connected report.
                If UpdateActiveCharge(lastStatus) Then

                    Dim nVer As Integer = 0
                    ' Each version field is masked to its low byte and packed one byte per field.
                    ' For example, Major 3, Minor 1, Var 0, Build 7 gives (3<<24)+(1<<16)+(0<<8)+7
                    ' = &H03010007. The older form with Hi 2 and Lo 5 gives (2<<8)+5 = &H0205. A
                    ' Major of 128 or more puts a bit in the sign position, so nVer comes out
                    ' negative.
                    If lastStatus.Software.bIsNewType Then
                        nVer = ((lastStatus.Software.Major And &HFF) << 24) + ((lastStatus.Software.Minor And &HFF) << 16) + _
                        ((lastStatus.Software.Var And &HFF) << 8) + (lastStatus.Software.Build And &HFF)
                    Else
                        nVer = ((lastStatus.Software.Hi And &HFF) << 8) + (lastStatus.Software.Lo And &HFF)

                    End If

                    Dim AlgID As Integer = 0
                    Dim VerHi As Integer = 0
                    Dim VerLo As Integer = 0
                    GetSelectedAlg(lastStatus, AlgID, VerHi, VerLo)
                    ' Only Developer mode records a reading, one per qualifying report. Every
                    ' other mode calls EndLogging on each such report instead.
                    If OperatorType = StartupMode.Developer Then
                        m_binLog.AddReading(lastStatus.SerialNumber, lastStatus.nEventID, lastStatus.nPerCellFactor, _
                            lastStatus.nDurationSec, lastStatus.dVoltageBattFiltered, lastStatus.dVoltageTempCompBatt, _
                            lastStatus.dCurrentSenseFiltered, AlgID, VerHi, VerLo, nVer, lastStatus.nAlgState, _
                            lastStatus.nDurationSec, lastStatus.dVoltageRef, lastStatus.dCurrentRef, lastStatus.nChgFltPattern, _
                            lastStatus.nChgExceptions, lastStatus.nChargeStatus, lastStatus.dInternalTempC, _
                            lastStatus.dBatteryTempC, lastStatus.dAmpHours, lastStatus.dGeneralAH, lastStatus.nStackSpaceRemaining)
                    Else
                        m_binLog.EndLogging()

                    End If


                    ' While m_wrongkeyDetected is set, the download queue is left untouched.
                    If Not m_wrongkeyDetected Then
                        UpdateDownloadQueue(lastStatus)
                    End If


                End If
                ' When connected, the Right button is always enabled. Up needs exactly one
                ' selected algorithm, and Left needs at least one: no selection disables both, one
                ' enables both, and several enable Left only.
                EnablePictureButton(picRight, picRightUp.Image)
                Select Case lstCharger.SelectedItems.Count
                    Case 0
                        DisablePictureButton(picUp, picUpDisabled.Image)
                        DisablePictureButton(picLeft, picLeftDisabled.Image)
                    Case 1
                        EnablePictureButton(picUp, picUpUp.Image)
                        EnablePictureButton(picLeft, picLeftUp.Image)
                    Case Else
                        DisablePictureButton(picUp, picUpDisabled.Image)
                        EnablePictureButton(picLeft, picLeftUp.Image)
                End Select
                lstCharger.Enabled = True
            ' Tethered keeps Right usable but locks the algorithm list and disables Up and Left.
            Case ChargerStatus.ChargerConnect.ChargerTethered
                SetEnActiveChgCharts(False)

                EnablePictureButton(picRight, picRightUp.Image)
                DisablePictureButton(picUp, picUpDisabled.Image)
                DisablePictureButton(picLeft, picLeftDisabled.Image)
                lstCharger.Enabled = False

                ' Sets both top event numbers to -2, the same values ResetTopChargeEventNumbers
                ' always writes.
                ResetTopChargeEventNumbers()
            Case ChargerStatus.ChargerConnect.NoCharger
                SetEnActiveChgCharts(False)

                DisablePictureButton(picRight, picRightDisabled.Image)
                DisablePictureButton(picUp, picUpDisabled.Image)
                DisablePictureButton(picLeft, picLeftDisabled.Image)

                lstCharger.Enabled = False

                ResetTopChargeEventNumbers()

                ' Only the text is set here; whether the label shows is decided by
                ' SetEnActiveChgCharts from gbChgStatus visibility.
                lblViewWarning.Text = "The Active Charge page is blank because there is no charger detected."
            Case ChargerStatus.ChargerConnect.ChargerLoading
                SetEnActiveChgCharts(False)
                lblProgramming.Text = "Working..."
                DisablePictureButton(picRight, picRightDisabled.Image)
                DisablePictureButton(picUp, picUpDisabled.Image)
                DisablePictureButton(picLeft, picLeftDisabled.Image)

                lstCharger.Enabled = False
            ' While receiving, the top event numbers are copied from the charger on every report,
            ' so they track the charger's last charge and system events.
            Case ChargerStatus.ChargerConnect.ChargerCommunicating
                SetEnActiveChgCharts(False)
                lblProgramming.Text = "Receiving..."
                DisablePictureButton(picRight, picRightDisabled.Image)
                DisablePictureButton(picUp, picUpDisabled.Image)
                DisablePictureButton(picLeft, picLeftDisabled.Image)

                UpdateTopChargeEventNumbers()

                lstCharger.Enabled = False
        End Select

        ' The text is reassigned only when it changes, so an unchanged report does not reset the
        ' box's contents.
        If (txtStatus.Text <> statusString) Then
            txtStatus.Text = statusString

        End If
        ' The list is rebuilt when the count of valid slots differs from the list count, or when
        ' any valid slot's text is missing from the list. For example, if the list holds A and B
        ' and the report has valid A and C, the counts match but C is not found, so the list is
        ' rebuilt.
        Dim bRefresh As Boolean = True
        If lastStatus.AlgorithmList.NumberOfValidAlgorithms = lstCharger.Items.Count Then
            bRefresh = False
            For Each stateAlg As AlgorithmSlot In lastStatus.AlgorithmList
                If stateAlg.IsValid Then
                    If lstCharger.Items.IndexOf(stateAlg.ToString) < 0 Then
                        bRefresh = True
                    End If
                End If
            Next
        End If
        If bRefresh Then
            ' Clearing the items also clears the selection, so the next connected report disables
            ' Up and Left until the user selects again.
            lstCharger.Items.Clear()
            If Not IsNothing(lastStatus.AlgorithmList) Then
                For Each stateAlg As AlgorithmSlot In lastStatus.AlgorithmList
                    If stateAlg.IsValid Then
                        lstCharger.Items.Add(stateAlg.ToString)
                    End If
                Next
            End If
        End If
        ' While an upload is running, the memory check is skipped and the state is taken as OK, so
        ' no corruption warning appears mid-upload.
        algMemState = AlgMemReportType.AlgOK
        If CType(charger, QuiqCharger).IsRunningUpload Then
            algMemState = AlgMemReportType.AlgOK
            Trace.WriteLine("Skipped Algorithm Good Flag Check")
        Else
            algMemState = CheckAlgMemory()

        End If


        pictBoxDownload.Visible = True


        ' The order here sets precedence: Loading and Communicating show the hourglass whatever
        ' the memory state. An OK result is read as corrupt software only when tethered.
        ' AlgMemCorrupt gets the stop sign, and any other result is shown as a lost serial
        ' connection.
        If lastStatus.ChargerState = ChargerStatus.ChargerConnect.ChargerLoading Then
            pictBoxDownload.Image = m_iconList.Images(IconSelection.HourGlass)
            lbDownload.Text = "Loading..."
        ElseIf lastStatus.ChargerState = ChargerStatus.ChargerConnect.ChargerCommunicating Then
            pictBoxDownload.Image = m_iconList.Images(IconSelection.HourGlass)
            lbDownload.Text = "Receiving data from charger..."
        ElseIf algMemState = AlgMemReportType.AlgOK Then
            If lastStatus.ChargerState = ChargerStatus.ChargerConnect.ChargerTethered Then
                pictBoxDownload.Image = m_iconList.Images(IconSelection.HardStop)
                lbDownload.Text = "Software Corrupt!  Reload software."
            Else
                pictBoxDownload.Image = m_iconList.Images(IconSelection.CheckIt)
                lbDownload.Text = "Software and Algorithms OK."
            End If
        ElseIf algMemState = AlgMemReportType.AlgMemCorrupt Then
            pictBoxDownload.Image = m_iconList.Images(IconSelection.HardStop)
            lbDownload.Text = "Algorithm(s) Corrupt!  Remove and reload algorithm(s)."
        Else
            pictBoxDownload.Image = m_iconList.Images(IconSelection.NoConnection)
            lbDownload.Text = "No Connection.  The serial connection appears to be disconnected."
        End If
    End Sub

    ''' <summary>
    ''' Takes the charger's last charge and system event numbers as the current top numbers;
    ''' UpdateStatus calls it on each Communicating report.
    ''' </summary>
    Private Sub UpdateTopChargeEventNumbers()
        m_nTopChargeEvent = CType(charger, QuiqCharger).m_nLastChargeEvent
        m_nTopSystemEvent = CType(charger, QuiqCharger).m_nLastSystemEvent
    End Sub

    ''' <summary>
    ''' Puts both top event numbers back to -2; the Tethered and NoCharger branches call this on
    ''' every such report.
    ''' </summary>
    Private Sub ResetTopChargeEventNumbers()
        m_nTopChargeEvent = -2
        m_nTopSystemEvent = -2
    End Sub


    ''' <summary>
    ''' Acts only when bAlgUploadDef is True and a file name is pending. Every tick, acting or not,
    ''' ends with the reset lines at the bottom, so the pending name is cleared even when nothing
    ''' was done. The timer is stopped only on the acting path.
    ''' </summary>
    Private Sub SetDefaultAlg_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerAlg.Tick
        If bAlgUploadDef = True Then
            If strAlgUploadDef <> "" Then
                Me.Cursor = Cursors.WaitCursor
                ' The timer stops before the charger calls and message boxes; MsgBox pumps
                ' messages, so a running timer could tick again and re-enter this handler.
                timerAlg.Stop()
                Trace.WriteLine("Timer Alg STOP")
                ' The algorithm to select comes from nSetDefAlgIdAsync, not from the parsed file
                ' name; the name is parsed only for the system event below.
                Dim progResult As ProgrammingResult = charger.SetDefaultAlgorithm(nSetDefAlgIdAsync)
                Trace.WriteLine("Timer Alg SetDefaultAlgorithm was called")
                If progResult = ProgrammingResult.PassSuccess Then
                    ' The system event is written only when the protocol reports valid low memory
                    ' for this slave and the software major version is at least 3. AndAlso skips
                    ' the version test when the first check fails.
                    If CType(charger.Protocol, TorvaNo.Communications.ModbusProtocol).IsLowMemoryValid(charger.Slave) _
                        AndAlso charger.Software.Major >= 3 Then
                        Dim nAlgId As Integer
                        Dim nVerHi As Integer
                        Dim nVerLo As Integer

                        ' The name is lower-cased, then cut at its first dot. The ID is the text
                        ' from index 5 up to "-v", and the version is the two parts after "-v"
                        ' split on the underscore. For example, "xxxxx42-v3_10.bin" gives ID 42,
                        ' version high 3 and version low 10.
                        Dim sAlgNameRaw As String = strAlgUploadDef.ToLower
                        Dim sParse() As String
                        Dim sAlgName As String

                        sParse = Split(sAlgNameRaw, ".")
                        sAlgName = sParse(0)

                        Try
                            nAlgId = CInt(sAlgName.Substring(5, sAlgName.IndexOf("-v") - 5))
                            Dim sParseAlg As String = Microsoft.VisualBasic.Right(sAlgName, sAlgName.Length - sAlgName.IndexOf("-v"))
                            Dim sAlgVer() As String = Split(sParseAlg, "_")
                            Dim Version As String = Microsoft.VisualBasic.Right(sAlgVer(0), sAlgVer(0).Length - 2)
                            nVerHi = Convert.ToInt32(Version)
                            nVerLo = Convert.ToInt32(sAlgVer(1))

                            Dim Time As Date = Date.Now
                            ' The event is stamped with the local time and the last system and
                            ' charge event numbers from the most recent status report.
                            progResult = CType(charger, QuiqCharger).SetAlgSystemEvent(Time, lastStatus.nLastSystemEvent, lastStatus.nLastChargeEvent, _
                                nAlgId, nVerHi, nVerLo)
                            If progResult <> ProgrammingResult.PassSuccess Then
                                MsgBox("Error writing system event for algorithm setting.", MsgBoxStyle.Exclamation)
                            End If
                        Catch ex As Exception
                            ' A file name without the ID and version pattern gives nothing to write.
                            MsgBox("Error writing system event for algorithm setting.", MsgBoxStyle.Exclamation)
                        End Try
                    End If
                Else
                    MsgBox("Error setting newly uploaded default algorithm selection.", MsgBoxStyle.Exclamation)
                End If
            End If
        End If
        ' These resets run on every path through the handler, success or error, leaving no pending
        ' name and the label at "Done.".
        Me.Cursor = Cursors.Default
        strAlgUploadDef = ""
        DoSetDefaultAlg = False
        Trace.WriteLine("Timer Alg EXIT")
        lblProgramming.Text = "Done."
    End Sub


    ''' <summary>
    ''' Plots the DC current against its reference, and plots the voltage chosen by m_bVoltFiltered
    ''' against the voltage reference. It always returns True.
    ''' </summary>
    Private Function UpdateCurrentVoltage(ByVal status As ChargerStatus) As Boolean
        Dim dblDCAmps As Double = 0.0F
        Dim dblDCVolts As Double = 0.0F

        ' If the current cannot be converted, the trace line is written and the chart gets 0 for
        ' that sample instead of failing the whole update.
        Try
            dblDCAmps = Convert.ToDouble(status.DCCurrent)
        Catch ex As Exception
            Trace.WriteLine("Conversion of DC current for chart failed.")
        End Try

        ' This uses the same flag as ScreenWriteActiveCharge, so the voltage label and the voltage
        ' chart always show the same measurement.
        If m_bVoltFiltered Then
            dblDCVolts = status.dVoltageBattFiltered
        Else
            dblDCVolts = status.dVoltageTempCompBatt
        End If
        chartAmps.UpdateChart(dblDCAmps, status.dCurrentRef)
        chartVolts.UpdateChart(dblDCVolts, status.dVoltageRef)
        Return True
    End Function
#End Region

#Region "Data Validation"


    ''' <summary>
    ''' Enabling shows the status group and tab and hides the warning. The charts are made visible
    ''' only outside User mode, and they are never hidden here. Disabling leaves the warning visible
    ''' exactly when the status group is hidden.
    ''' </summary>
    Private Sub SetEnActiveChgCharts(ByVal bEnabled As Boolean)
        If bEnabled Then
            lblViewWarning.Visible = False
            gbChgStatus.Visible = True
            ActiveChargeChargeTabContain.Visible = True
            If OperatorType <> StartupMode.User Then
                chartAmps.Visible = True
                chartVolts.Visible = True
            End If
        Else
            ' Away from the Connected state (UpdateActiveCharge handles that one) the group and tab
            ' are hidden, so the warning shows in their place.
            If lastStatus.ChargerState <> ChargerStatus.ChargerConnect.ChargerConnected Then
                gbChgStatus.Visible = False
                ActiveChargeChargeTabContain.Visible = False
            End If
            If gbChgStatus.Visible Then
                lblViewWarning.Visible = False
            Else
                lblViewWarning.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks one of four layouts for the charge-event tab from the connection state and operator
    ''' type. Technician and Developer see the grids in every disconnected state. For other operator
    ''' types, no branch matches in Tethered, Loading or Communicating, so the controls keep
    ''' whatever the previous call set.
    ''' </summary>
    Private Sub SetEnChargeEventDatabaseTab(ByVal connectStatus As ChargerStatus.ChargerConnect)
        If connectStatus = ChargerStatus.ChargerConnect.ChargerConnected Then
            ' And evaluates both sides, so IsLowMemoryValid is always queried. User mode gets the
            ' summary only when the major version is 3 or higher, whereas non-User modes always see
            ' the grids.
            If (CType(charger.Protocol, TorvaNo.Communications.ModbusProtocol).IsLowMemoryValid(charger.Slave) And charger.Software.Major >= 3) _
                OrElse OperatorType <> StartupMode.User Then
                If OperatorType <> StartupMode.User Then
                    gridChargeView.Visible = True
                    gridSystemView.Visible = True
                    cbSeparate.Visible = True
                    lblChargeEventDisable1.Visible = False
                    lblChargeEventDisable2.Visible = False
                    ChargerSummaryButton.Visible = False
                    ChargerSummaryButton.Enabled = False
                    lblChargeSummaryInfo1.Visible = False
                    lblChargeSummaryInfo2.Visible = False
                    lblChargeSummaryInfo3.Visible = False
                    lblChargeSummaryInfo4.Visible = False

                Else
                    gridChargeView.Visible = False
                    gridSystemView.Visible = False
                    cbSeparate.Visible = False
                    lblChargeEventDisable1.Visible = False
                    lblChargeEventDisable2.Visible = False
                    ChargerSummaryButton.Visible = True
                    ChargerSummaryButton.Enabled = True
                    lblChargeSummaryInfo1.Visible = True
                    lblChargeSummaryInfo2.Visible = True
                    lblChargeSummaryInfo3.Visible = True
                    lblChargeSummaryInfo4.Visible = True
                End If
            Else
                gridChargeView.Visible = False
                gridSystemView.Visible = False
                cbSeparate.Visible = False
                lblChargeEventDisable1.Visible = True
                lblChargeEventDisable1.Text = "The Charge Event page is blank because the connected charger must"
                lblChargeEventDisable2.Visible = True
                ' In this branch the operator is in User mode, so the test above failed on memory
                ' validity or version. When memory validity holds, the version must have been the
                ' cause, and the message says so.
                If CType(charger.Protocol, TorvaNo.Communications.ModbusProtocol).IsLowMemoryValid(charger.Slave) Then
                    lblChargeEventDisable2.Text = "have software version 3 or higher."
                Else
                    lblChargeEventDisable2.Text = "have serial number that begins with 'DQCM'."
                End If
                ChargerSummaryButton.Visible = False
                ChargerSummaryButton.Enabled = False
                lblChargeSummaryInfo1.Visible = False
                lblChargeSummaryInfo2.Visible = False
                lblChargeSummaryInfo3.Visible = False
                lblChargeSummaryInfo4.Visible = False
            End If
        ElseIf OperatorType = StartupMode.Technician Or OperatorType = StartupMode.Developer Then
            gridChargeView.Visible = True
            gridSystemView.Visible = True
            cbSeparate.Visible = True
            lblChargeEventDisable1.Visible = False
            lblChargeEventDisable2.Visible = False
            ChargerSummaryButton.Visible = False
            ChargerSummaryButton.Enabled = False
            lblChargeSummaryInfo1.Visible = False
            lblChargeSummaryInfo2.Visible = False
            lblChargeSummaryInfo3.Visible = False
            lblChargeSummaryInfo4.Visible = False

        ElseIf connectStatus = ChargerStatus.ChargerConnect.NoCharger Then
            gridChargeView.Visible = False
            gridSystemView.Visible = False
            cbSeparate.Visible = False
            lblChargeEventDisable1.Visible = True
            lblChargeEventDisable1.Text = "The Charge Event page is blank because no charger is connected"
            lblChargeEventDisable2.Visible = True
            lblChargeEventDisable2.Text = ""
            ChargerSummaryButton.Visible = False
            ChargerSummaryButton.Enabled = False
            lblChargeSummaryInfo1.Visible = False
            lblChargeSummaryInfo2.Visible = False
            lblChargeSummaryInfo3.Visible = False
            lblChargeSummaryInfo4.Visible = False

        End If
    End Sub

    ''' <summary>
    ''' Fills the active-charge labels from one report. Seconds are turned into ticks at 10,000,000
    ''' per second, with the Long literal keeping the product in 64-bit range. For example, 3725 s
    ''' shows as 01:02:05. Only Hours, Minutes and Seconds are printed, so 90000 s (one day and one
    ''' hour) shows as 01:00:00.
    ''' </summary>
    Private Sub ScreenWriteActiveCharge(ByVal status As ChargerStatus)
        Dim Duration As New TimeSpan(status.nDurationSec * 10000000L)

        lblChargeDuration.Text = String.Format("Charge Time (HMS): {0:D2}:{1:D2}:{2:D2}", Duration.Hours, _
            Duration.Minutes, Duration.Seconds)
        lblVoltageRef.Text = String.Format("Volt Ref: {0:F1} V", status.dVoltageRef)
        lblCurrentRef.Text = String.Format("Curr Ref: {0:F1} A", status.dCurrentRef)
        If m_bVoltFiltered Then
            lblVoltageBattFilt.Text = String.Format("Volt Batt(Filt): {0:F1} V", status.dVoltageBattFiltered)
        Else

            lblVoltageBattFilt.Text = String.Format("Volt Batt(Temp): {0:F1} V", status.dVoltageTempCompBatt)
        End If
        lblCurrentBattFilt.Text = String.Format("Curr Batt: {0:F1} A", status.dCurrentSenseFiltered)
        lblInternalTemp.Text = String.Format("Temp(int): {0:F1} C", status.dInternalTempC)
        ' A non-empty battery temperature string from the raw reading takes priority; an empty one
        ' falls back to the numeric Celsius value.
        Dim tempBattString As String = StatusStrings.GetSingleton.GetBatteryTempString(status.nBatteryTempRaw)
        If tempBattString <> "" Then
            lblBattTempC.Text = String.Format("Temp(Batt): {0}", tempBattString)
        Else
            lblBattTempC.Text = String.Format("Temp(Batt): {0:F1} C", status.dBatteryTempC)
        End If


        lblAmpHours.Text = String.Format("Amp Hours: {0:F2}", status.dAmpHours)
        Dim totalAH As String = GetTotalAmpHours(status.dAmpHours, status.SerialNumber)
        lblTotAmpHours.Text = String.Format("Total AH: {0}", totalAH)
        lblTerminate.Text = FieldWriteTerminationReason(status.nTerminationReason)
    End Sub

    ''' <summary>
    ''' Returns "---" unless the serial number has a latest charge record with a readable amp-hour
    ''' value. In that case it returns the stored value plus the present amp hours to two decimals;
    ''' for example, stored "120.5" plus 3.25 gives "123.75". A reading that fails to convert is
    ''' traced and leaves "---".
    ''' </summary>
    Private Function GetTotalAmpHours(ByVal dAmpHours As Double, ByVal strSN As String) As String
        Dim strTotalAH As String = "---"

        If m_db.DoesSerialNumberExist(strSN, QuiQClubDataBase.QuiQClubRecordType.Charge) Then
            Dim strEventnum As String = m_db.GetLatestRecord(strSN, QuiQClubDataBase.QuiQClubRecordType.Charge)

            If strEventnum <> "" Then
                Dim nEventnum As Integer = Convert.ToInt32(strEventnum)
                Dim strAHReading As String = m_db.GetChargeEventRecord(strSN, nEventnum)
                Try
                    If Not strAHReading = "" Then
                        strTotalAH = String.Format("{0:F2}", Convert.ToDouble(strAHReading) + dAmpHours)
                    End If
                Catch Ex As Exception
                    Trace.WriteLine(Ex.Message)
                End Try
            End If
        End If
        Return strTotalAH
    End Function

#Region "ActiveCharge"
    ''' <summary>
    ''' Codes 1 to 4 map to language keys, and any other code, 0 included, gives an empty string.
    ''' The prefix is added only when the lookup returned text, so lblTerminate is blank otherwise.
    ''' </summary>
    Private Function FieldWriteTerminationReason(ByVal reason As Integer) As String
        Dim lString As New LangString
        Dim termin_reason As String = ""

        Select Case reason
            Case 3
                termin_reason = lString.GetString("TERMIN_ACFAIL")
            Case 4
                termin_reason = lString.GetString("TERMIN_DCOUTOFRANGE")
            Case 2
                termin_reason = lString.GetString("TERMIN_EXTDISABLE")
            Case 1
                termin_reason = lString.GetString("TERMIN_ALGDISABLE")
            Case Else
                termin_reason = ""

        End Select
        If termin_reason <> "" Then
            termin_reason = "Termination Reason: " & termin_reason

        End If
        Return termin_reason
    End Function

    ''' <summary>
    ''' Picks the state key in this order. Event ID 0 gives INIT for reason 0 and DISABLED for
    ''' reasons 1 or 4. An event ID above a positive first non-zero ID gives SUBSEQ whatever the
    ''' reason. Any other positive ID gives OOR for reason 3 and INITACTIVE for reason 0. Every case
    ''' left over, negative IDs included, shows "UNKNOWN"; for example, ID 5 with first ID 5 and
    ''' reason 2 does.
    ''' </summary>
    Private Sub FieldWriteCurrentChargeState(ByVal status As ChargerStatus)
        Dim lString As New LangString
        Dim state As String = "UNKNOWN"

        If status.nEventID = 0 Then
            If status.nTerminationReason = 0 Then
                state = lString.GetString("ACS_INIT")


            ElseIf status.nTerminationReason = 1 OrElse status.nTerminationReason = 4 Then
                state = lString.GetString("ACS_DISABLED")
            End If
        ElseIf status.nFirstNonZeroEventID > 0 AndAlso status.nEventID > status.nFirstNonZeroEventID Then
            state = lString.GetString("ACS_SUBSEQ")
        ElseIf status.nEventID > 0 Then

            If status.nTerminationReason = 3 Then
                state = lString.GetString("ACS_OOR")
            ElseIf status.nTerminationReason = 0 Then
                state = lString.GetString("ACS_INITACTIVE")
            End If
        End If

        lblChargeState.Text = state
    End Sub
#End Region

    ''' <summary>
    ''' Each of the three lists becomes one label: a heading, then "---" or "NONE" when empty, and
    ''' otherwise each entry on its own line after " -". For example, entries A and B give the
    ''' heading, then " -A", then " -B".
    ''' </summary>
    Private Sub ScreenWriteChargeState(ByVal status As ChargerStatus)
        FieldWriteCurrentChargeState(status)
        lblEventID.Text = String.Format("Event ID: {0:D}", status.nEventID)
        lblAlgState.Text = String.Format("Alg State: {0:D}", status.nAlgState)


        Dim strStatusListStr As List(Of String) = StatusStrings.GetSingleton.GetChargeStatusStrList(status.nChargeStatus)

        Dim strChargeStatus As String = "Charge Status: "
        If strStatusListStr.Count < 1 Then
            strChargeStatus &= "---"
        End If
        For i As Integer = 0 To strStatusListStr.Count - 1
            strChargeStatus &= vbNewLine & " -" & strStatusListStr(i)
        Next

        lblChargeStatus.Text = strChargeStatus


        ' Unlike the status and fault lists, the exception bits are cast to the ChargeExceptions
        ' enum before the lookup.
        Dim strExceptionStr As List(Of String) = StatusStrings.GetSingleton.GetChargeExceptionStrList(CType(status.nChgExceptions, QuiQCharger.ChargeExceptions))

        Dim strChargeException As String = "Charge Exceptions: "
        If strExceptionStr.Count < 1 Then
            strChargeException &= "---"
        End If
        For i As Integer = 0 To strExceptionStr.Count - 1
            strChargeException &= vbNewLine & " -" & strExceptionStr(i)
        Next

        lblChargeExcep.Text = strChargeException


        Dim strFaultCodeStr As List(Of String) = StatusStrings.GetSingleton.GetChargeFaultStrList(status.nChgFltPattern)

        Dim strFaultCode As String = "Faults: "
        If strFaultCodeStr.Count < 1 Then
            strFaultCode &= "NONE"
        End If
        For i As Integer = 0 To strFaultCodeStr.Count - 1
            strFaultCode &= vbNewLine & " -" & strFaultCodeStr(i)
        Next

        lblFaultCode.Text = strFaultCode

        ' Placeholder {1} is reused as the line separator, so the label shows four lines: first
        ' and last charge event, then first and last system event.
        lblDebugInfo.Text = String.Format("1st Ch Ev: {0:D}{1}Last Ch Ev: {2:D}{1}1st Sy Ev: {3:D}{1}Last Sy Ev: {4:D}", _
            status.nFirstChargeEvent, vbNewLine, status.nLastChargeEvent, _
            status.nFirstSystemEvent, status.nLastSystemEvent)
        lblHardwareVer.Text = String.Format("Hardware: {0}", StatusStrings.GetSingleton.GetHWInfo(status.nHardwareVersion))
        ' -99999 marks a missing stack value, which blanks the stack text. The GeneralAH text is
        ' appended in either case, so it is the only content then.
        If status.nStackSpaceRemaining <> -99999 Then
            lblStackRemaining.Text = String.Format("Stack Left: {0:D}", status.nStackSpaceRemaining)
        Else
            lblStackRemaining.Text = ""
        End If
        lblStackRemaining.Text &= String.Format("   GeneralAH: {0:F2}", status.dGeneralAH)


    End Sub
#End Region
End Class
