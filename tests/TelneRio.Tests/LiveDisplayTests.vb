Imports System.Drawing
Imports System.IO
Imports System.Threading
Imports TorvaNo.Communications

''' <summary>
''' The live displays of an active charge, all of them Developer mode: the Active Charge tab and its
''' charts, the voltage display choice, binary logging, the large chart window, its number windows
''' and the indicator lamps; then the binary record layout and the large chart's Reset.
''' </summary>
Public Class LiveDisplayTests

    Private Const SN As String = "DQCM60006"

    ''' <summary>
    ''' A connected charger, software 3.1.0.12, in its third charge, below 80 %.
    ''' </summary>
    Private Const ACTIVE_CHARGE As String =
        "PORTS=COM1,COM3" & vbLf & "PORT=COM3" & vbLf & "SERIAL=" & SN & vbLf & "SOFTWARE=3.1.0.12" & vbLf &
        "SLOT index=0 id=12 hi=3 lo=4 valid=1 selected=1" & vbLf &
        "ACTIVE bValidActiveCharge=1 nEventID=3 nAlgState=4 nDurationSec=5400 nChargeStatus=1 nPerCellFactor=16384" & vbLf &
        "ACTIVE dVoltageBattFiltered=52.4 dVoltageTempCompBatt=52.1 dCurrentSenseFiltered=17.8 DCCurrent=17.9" & vbLf &
        "ACTIVE dVoltageRef=57.6 dCurrentRef=18 dInternalTempC=34.5 dBatteryTempC=26.2 dAmpHours=26.75" & vbLf

    Private ReadOnly m_logFolder As String = Path.Combine(Application.StartupPath, "BinaryLogs")

    Public Sub New()
        Prepare()
    End Sub

    ''' <summary>
    ''' Shows MainDialog in Developer mode, as LoginFormPW leaves it after a valid login, on the
    ''' charger state given, runs the body on its UI thread and closes it; then puts the mode back
    ''' and deletes the binary logs the run wrote.
    ''' </summary>
    Private Sub WithMainDialog(ByVal state As String, ByVal body As Action(Of MainDialog))
        Dim mode As PassEncryption.StartupMode = PassEncryption.OperatorType
        PassEncryption.OperatorType = PassEncryption.StartupMode.Developer
        Try
            UseCharger(state)
            RunOnUiThread(
                Sub()
                    Using driver As New DialogDriver, dlg As New MainDialog(NewCharger(), "")
                        dlg.Show()
                        body(dlg)
                        If Not dlg.IsDisposed Then dlg.Close()
                        Assert.Empty(driver.Messages)
                    End Using
                End Sub)
        Finally
            PassEncryption.OperatorType = mode
            DeleteLogs(SN)
        End Try
    End Sub

    Private Sub DeleteLogs(ByVal strSN As String)
        If Directory.Exists(m_logFolder) Then
            For Each file As String In Directory.GetFiles(m_logFolder, "CHG(" & strSN & ")-*.bin")
                IO.File.Delete(file)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens the large chart window as a user does, by a double-click on the Volts chart, once a
    ''' status report has filled the Active Charge tab.
    ''' </summary>
    Private Function OpenLargeChart(ByVal dlg As MainDialog) As SuperSizeView
        Assert.True(PumpUntil(Function() dlg.lblChargeDuration.Text.StartsWith("Charge Time")))
        CallPrivate(dlg.chartVolts, "OnDoubleClick", EventArgs.Empty)
        Return Application.OpenForms.OfType(Of SuperSizeView)().Single()
    End Function

    ''' <summary>
    ''' True when the image shown is the bitmap given, in every opaque pixel of the bitmap (once
    ''' drawn, a bitmap's transparent pixels may read back otherwise). The bitmap given is a new
    ''' copy of a resource, and is disposed here rather than left to the finalizer thread.
    ''' </summary>
    Private Shared Function Shows(ByVal shown As Image, ByVal expected As Bitmap) As Boolean
        Using expected
            Dim bmp As Bitmap = TryCast(shown, Bitmap)
            If bmp Is Nothing OrElse bmp.Size <> expected.Size Then Return False
            For x As Integer = 0 To bmp.Width - 1
                For y As Integer = 0 To bmp.Height - 1
                    Dim pixel As Color = expected.GetPixel(x, y)
                    If pixel.A = 255 AndAlso bmp.GetPixel(x, y) <> pixel Then Return False
                Next
            Next
            Return True
        End Using
    End Function

    Private Shared Function Shows(ByVal cell As LED, ByVal expected As Bitmap) As Boolean
        Return Shows(CType(GetPrivate(cell, "m_glyph"), Image), expected)
    End Function

    ''' <summary>
    ''' Reads the header of a log file with BinaryLogging's own reader.
    ''' </summary>
    Private Shared Function ReadHeader(ByVal reader As BinaryReader) As BinaryLogging.BinLogHeader
        Dim args() As Object = {New BinaryLogging.BinLogHeader, reader}
        Assert.True(CBool(CallPrivate(New BinaryLogging, "ReadSignatureBlock", args)))
        Return CType(args(0), BinaryLogging.BinLogHeader)
    End Function

    <Fact>
    Public Sub ActiveChargeTabShowsEachStatusReportAndTheBlankPageWithoutCharger()
        WithMainDialog(ACTIVE_CHARGE,
            Sub(dlg)
                dlg.tabContain.SelectedTab = dlg.tpActiveCharge
                Dim db As QuiQClubDataBase = LocalDatabase(dlg)
                Dim ce As New QuiQClubDataBase.ChargeEventStruct
                db.ConvertToChargeStruct(New QuiqCharger.RawChargeEvent With {.nEventNumber = 2, .nTotAmpHours = 342}, ce, DateTime.Now, SN, "3.0")
                db.AddChargeEvent(ce)
                Try
                    ' The lifetime 85.5 AH of the latest stored charge plus the live 26.75.
                    Assert.True(PumpUntil(Function() dlg.lblTotAmpHours.Text = "Total AH: 112.25"))
                Finally
                    db.ClearFromDB(New List(Of String) From {SN})
                End Try
                Assert.Equal("Charge Time (HMS): 01:30:00", dlg.lblChargeDuration.Text)
                Assert.Equal("Volt Ref: 57.6 V", dlg.lblVoltageRef.Text)
                Assert.Equal("Initially Active", dlg.lblChargeState.Text)
                Assert.Equal("Charge Status: " & vbNewLine & " -Less than 80%", dlg.lblChargeStatus.Text)
                Assert.Equal("Faults: NONE", dlg.lblFaultCode.Text)
                Assert.Equal(17.9, dlg.chartAmps.Series("current").Points(10).YValues(0))
                Assert.Equal(18.0, dlg.chartAmps.Series("curr-ref").Points(10).YValues(0))
                Assert.True(dlg.gbChgStatus.Visible)

                File.Delete(Environment.GetEnvironmentVariable("TELNERIO_CHARGER"))
                Assert.True(PumpUntil(Function() dlg.lblViewWarning.Visible))
                Assert.Equal("The Active Charge page is blank because there is no charger detected.", dlg.lblViewWarning.Text)
                Assert.False(dlg.gbChgStatus.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub VoltageDisplayChoiceChangesTheVoltageLabelAndChart()
        WithMainDialog(ACTIVE_CHARGE,
            Sub(dlg)
                Assert.True(PumpUntil(Function() dlg.lblVoltageBattFilt.Text = "Volt Batt(Filt): 52.4 V"))
                Assert.Equal(CheckState.Checked, dlg.FilteredVoltageToolStripMenuItem.CheckState)
                dlg.TemperatureCompensatedToolStripMenuItem.PerformClick()
                Assert.True(PumpUntil(Function() dlg.lblVoltageBattFilt.Text = "Volt Batt(Temp): 52.1 V"))
                Assert.Equal(52.1, dlg.chartVolts.Series("volts").Points(10).YValues(0))
                Assert.Equal(CheckState.Unchecked, dlg.FilteredVoltageToolStripMenuItem.CheckState)
            End Sub)
    End Sub

    <Fact>
    Public Sub BinaryLogHoldsEachReadingOfTheActiveChargeBesideTheProgram()
        WithMainDialog(ACTIVE_CHARGE,
            Sub(dlg)
                Dim entries As New List(Of BinaryLogging.BinLogEntry)
                Assert.True(PumpUntil(
                    Function()
                        Dim log As BinaryLogging = CType(GetPrivate(dlg, "m_binLog"), BinaryLogging)
                        Return log IsNot Nothing AndAlso log.GetMoreData(0, entries) AndAlso entries.Count >= 2
                    End Function))
                ' Closing the window ends the log.
                dlg.Close()
                Dim file As String = Directory.GetFiles(m_logFolder, "CHG(" & SN & ")-*.bin").Single()
                Assert.Matches("CHG\(" & SN & "\)-000003-\d{8}-\d{6}\.bin$", file)
                Using reader As New BinaryReader(IO.File.OpenRead(file))
                    Dim hdr As BinaryLogging.BinLogHeader = ReadHeader(reader)
                    Assert.Equal(SN, hdr.serialNumber)
                    Assert.Equal(3, hdr.nEventNum)
                    Assert.Equal(0.25, hdr.dPerCellFactor)
                    Assert.Equal(entries.Count * 79L, reader.BaseStream.Length - reader.BaseStream.Position)
                End Using
                Assert.All(entries, Sub(entry) Assert.Equal(52.4, entry.dVoltFilt))
            End Sub)
    End Sub

    <Fact>
    Public Sub ChartDoubleClickOpensTheLargeChartFedByEachReading()
        WithMainDialog(ACTIVE_CHARGE,
            Sub(dlg)
                Assert.True(PumpUntil(Function() dlg.lblChargeDuration.Text.StartsWith("Charge Time")))
                CallPrivate(dlg.chartAmps, "OnDoubleClick", EventArgs.Empty)
                Dim view As SuperSizeView = Application.OpenForms.OfType(Of SuperSizeView)().Single()
                Assert.Equal("Voltage and Current for " & SN, view.largeChart.Titles(0).Text)
                Assert.True(PumpUntil(Function() view.largeChart.Series("CurrentBatt").Points.Count >= 2))

                ' One hour wide, 50 V and 40 A high: 17.8 A plots at 4.45 of the chart's 10.
                view.cbTimeAxis.SelectedIndex = 0
                view.cbYAxis.SelectedIndex = 1
                Assert.Equal(3600, view.largeChart.AxisTimeLength)
                Assert.True(PumpUntil(Function() view.largeChart.Series("CurrentBatt").Points.Count > 0))
                Assert.Equal(4.45, view.largeChart.Series("CurrentBatt").Points(0).YValues(0), 3)
                view.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub NumberWindowShowsTheLiveCurrent()
        WithMainDialog(ACTIVE_CHARGE,
            Sub(dlg)
                Dim view As SuperSizeView = OpenLargeChart(dlg)
                view.CurrentToolStripMenuItem.PerformClick()
                Dim number As NumberView = Application.OpenForms.OfType(Of NumberView)().Single()
                Assert.Equal("Current (Amps)", number.Text)
                Assert.True(PumpUntil(Function() Shows(number.ledTens, Global.TelneRio.My.Resources.one) AndAlso
                                                 Shows(number.ledOnes, Global.TelneRio.My.Resources.seven) AndAlso
                                                 Shows(number.ledTenths, Global.TelneRio.My.Resources.eight) AndAlso
                                                 Shows(number.ledLetter, Global.TelneRio.My.Resources.ampsltr)))
                number.Close()
                view.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub IndicatorLampsFollowTheChargeStatusAndFaults()
        WithMainDialog(ACTIVE_CHARGE,
            Sub(dlg)
                Dim view As SuperSizeView = OpenLargeChart(dlg)
                Dim lamps As LEDIndicators = Application.OpenForms.OfType(Of LEDIndicators)().Single()
                ' Below 80 %: AC on, 80 % flashing, 100 % and fault off.
                Assert.True(PumpUntil(Function() Shows(lamps.picAC.Image, Global.TelneRio.My.Resources.green_on) AndAlso
                                                 Shows(lamps.picPerc80.Image, Global.TelneRio.My.Resources.yellow_on)))
                Assert.True(PumpUntil(Function() Shows(lamps.picPerc80.Image, Global.TelneRio.My.Resources.yellow_off)))
                Assert.True(Shows(lamps.picPerc100.Image, Global.TelneRio.My.Resources.green_off))
                Assert.True(Shows(lamps.picFault.Image, Global.TelneRio.My.Resources.red_off))

                ' Complete and above 80 %, with a high-voltage fault: all four on.
                File.WriteAllText(Environment.GetEnvironmentVariable("TELNERIO_CHARGER"),
                                  ACTIVE_CHARGE.Replace("nChargeStatus=1", "nChargeStatus=34 nChgFltPattern=2"))
                Assert.True(PumpUntil(Function() Shows(lamps.picPerc100.Image, Global.TelneRio.My.Resources.green_on) AndAlso
                                                 Shows(lamps.picFault.Image, Global.TelneRio.My.Resources.red_on)))
                For n As Integer = 1 To 3
                    Application.DoEvents()
                    Thread.Sleep(300)
                    Assert.True(Shows(lamps.picPerc80.Image, Global.TelneRio.My.Resources.yellow_on))
                Next

                ' The lamps close with the large chart window.
                view.Close()
                Assert.True(lamps.IsDisposed)
            End Sub)
    End Sub

    <Fact>
    Public Sub BinaryRecordHoldsEachFieldInItsPlace()
        Dim log As New BinaryLogging
        ' A blank serial number names the file UNKNOWN.
        log.AddReading(" ", 42, 98304, 0, 52.4, 52.1, 17.8, 12, &H1FF, 4, &H3010012, 5, 5400, 57.6, 18.0, 2, 8, 1,
                       34.5, 26.2, 26.75, 1.5, 77)
        log.EndLogging()
        Try
            Dim file As String = Directory.GetFiles(m_logFolder, "CHG(UNKNOWN)-000042-*.bin").Single()
            Using r As New BinaryReader(IO.File.OpenRead(file))
                Dim hdr As BinaryLogging.BinLogHeader = ReadHeader(r)
                Assert.Equal("UNKNOWN", hdr.serialNumber)
                Assert.Equal(1.5, hdr.dPerCellFactor)
                ' Time offset, event, algorithm; the low bytes of version high, version low and
                ' state; duration and software; five readings as Single; faults, exceptions and
                ' status; three more readings; stack space, general AH and the end signature.
                Assert.Equal({0, 42, 12}, {r.ReadInt32(), r.ReadInt32(), r.ReadInt32()})
                Assert.Equal(New Byte() {&HFF, 4, 5}, r.ReadBytes(3))
                Assert.Equal({5400, &H3010012}, {r.ReadInt32(), r.ReadInt32()})
                Assert.Equal({52.4F, 52.1F, 17.8F, 57.6F, 18.0F}, {r.ReadSingle(), r.ReadSingle(), r.ReadSingle(), r.ReadSingle(), r.ReadSingle()})
                Assert.Equal({2, 8, 1}, {r.ReadInt32(), r.ReadInt32(), r.ReadInt32()})
                Assert.Equal({34.5F, 26.2F, 26.75F}, {r.ReadSingle(), r.ReadSingle(), r.ReadSingle()})
                Assert.Equal(77, r.ReadInt32())
                Assert.Equal(1.5F, r.ReadSingle())
                Assert.Equal(234950145, r.ReadInt32())
                Assert.Equal(r.BaseStream.Length, r.BaseStream.Position)
            End Using
        Finally
            DeleteLogs("UNKNOWN")
        End Try
    End Sub

    <Fact>
    Public Sub ResetDropsTheReadingsBeforeTheTimeReset()
        WithMainDialog(ACTIVE_CHARGE,
            Sub(dlg)
                Using view As New SuperSizeView(dlg, New BinaryLogging, SN, True)
                    view.Show()
                    Dim data As List(Of BinaryLogging.BinLogEntry) = CType(GetPrivate(view, "m_data"), List(Of BinaryLogging.BinLogEntry))
                    For Each offset As Integer In {10, 20, 30, 5, 15}
                        data.Add(New BinaryLogging.BinLogEntry With {.nTimeOffset = offset, .dCurrent = 10})
                    Next
                    CallPrivate(view, "UpdateGraphs")
                    view.btnReset.PerformClick()
                    Assert.Equal({5, 15}, data.Select(Function(entry) entry.nTimeOffset))
                    Assert.Empty(view.largeChart.Series("CurrentBatt").Points)
                    ' Without a time reset nothing is dropped.
                    view.btnReset.PerformClick()
                    Assert.Equal(2, data.Count)
                End Using
            End Sub)
    End Sub

End Class
