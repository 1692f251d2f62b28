Imports System.ComponentModel
Imports System.IO
Imports TorvaNo.Communications

''' <summary>
''' What the charger tests share: the main window as Main builds it, shown on a UI thread of its
''' own for a charger stand-in file, and a look at what the charger file holds afterwards.
''' </summary>
Friend Module ChargerWindow

    ''' <summary>
    ''' Shows the main window for a charger in the given state, with its algorithm folder, and runs
    ''' body once the window reports the charger connected. Afterwards the charge and system records
    ''' of the charger's serial numbers (before and after) leave the local database again.
    ''' </summary>
    Public Sub WithMainDialog(ByVal state As String, ByVal folder As String, ByVal body As Action(Of MainDialog, DialogDriver, String))
        Dim file As String = UseCharger(state)
        Dim serials As New List(Of String) From {Scalar(file, "SERIAL")}
        RunOnUiThread(
            Sub()
                Using driver As New DialogDriver
                    Dim dlg As New MainDialog(NewCharger(), folder)
                    dlg.Show()
                    Try
                        WaitFor(Function() dlg.txtStatus.Text.StartsWith("Connected"))
                        body(dlg, driver, file)
                    Finally
                        If IO.File.Exists(file) Then serials.Add(Scalar(file, "SERIAL"))
                        LocalDatabase(dlg).ClearFromDB(serials)
                        dlg.Close()
                        dlg.Dispose()
                    End Try
                End Using
            End Sub, 180)
    End Sub

    ''' <summary>
    ''' Pumps the UI thread until the condition holds; fails after the timeout.
    ''' </summary>
    Public Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal timeoutSeconds As Integer = 15)
        Assert.True(PumpUntil(condition, timeoutSeconds), "The window did not get there in " & timeoutSeconds & " s.")
    End Sub

    ''' <summary>
    ''' The records of one kind (SLOT, CHARGEEVENT, SYSTEMEVENT, PROGRAMEVENT) the charger holds.
    ''' </summary>
    Public Function ChargerRecords(ByVal file As String, ByVal kind As String) As String()
        Return IO.File.ReadAllLines(file).Where(Function(l) l.StartsWith(kind & " ")).ToArray()
    End Function

    ''' <summary>
    ''' A scalar (SERIAL, SOFTWARE, NEXTSTATE ...) of the charger.
    ''' </summary>
    Public Function Scalar(ByVal file As String, ByVal name As String) As String
        Dim line As String = IO.File.ReadAllLines(file).FirstOrDefault(Function(l) l.StartsWith(name & "="))
        Return If(line Is Nothing, "", line.Substring(name.Length + 1))
    End Function

    ''' <summary>
    ''' The algorithm IDs in the charger's valid slots, the default one marked with a "*".
    ''' </summary>
    Public Function Algorithms(ByVal file As String) As String()
        Return ChargerRecords(file, "SLOT").Where(Function(s) s.Contains(" valid=1")).
            Select(Function(s) System.Text.RegularExpressions.Regex.Match(s, " id=(\d+)").Groups(1).Value & If(s.Contains(" selected=1"), "*", "")).ToArray()
    End Function

    ''' <summary>
    ''' The texts of a list box.
    ''' </summary>
    Public Function Items(ByVal list As ListBox) As String()
        Return list.Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
    End Function

    ''' <summary>
    ''' Writes an .enc file (the charger library's plain format) into folder.
    ''' </summary>
    Public Sub WriteEnc(ByVal folder As String, ByVal name As String, ByVal row As String)
        IO.File.WriteAllText(Path.Combine(folder, name), row & vbLf)
    End Sub

    ''' <summary>
    ''' The records of the serial number in the window's local database (the read gives a header
    ''' line first).
    ''' </summary>
    Public Function Stored(ByVal dlg As MainDialog, ByVal serial As String, ByVal kind As QuiQClubDataBase.QuiQClubRecordType) As String()
        Return LocalDatabase(dlg).ReadSNEventRecords(serial, kind).Skip(1).ToArray()
    End Function

    ''' <summary>
    ''' Chooses the row of frmSetDefaultAlg with this text and presses OK.
    ''' </summary>
    Public Function ChooseDefault(ByVal f As frmSetDefaultAlg, ByVal text As String) As Boolean
        For Each item As ListViewItem In f.listViewAlgs.Items
            item.Selected = (item.Text = text)
        Next
        f.btnOK.PerformClick()
        Return True
    End Function

End Module

''' <summary>
''' The charger jobs of the main window, each run from its menu item, button or timer (through the
''' handler the control calls) against the charger stand-in file.
''' </summary>
Public Class ChargerJobsTests

    Private Const NO_ALGORITHMS As String =
        "PORTS=COM1,COM3" & vbLf & "PORT=COM3" & vbLf & "SERIAL=DQCM05555" & vbLf & "SOFTWARE=3.1.0.12" & vbLf & "LOWMEMORY=1" & vbLf

    Private Const EVENTS As String =
        "CHARGEEVENT nEventNumber=1 nEventType=1 nAlgID=12 nAlgVerMajor=3 nAlgVerMinor=4 nChgStatusFinal=32 nAmpHours=342 nTotAmpHours=342 nTotCharges=1 nPerCellFactor=16384" & vbLf &
        "SYSTEMEVENT nEventNumber=1 nEventType=65 nDateStamp=12449 nTimeStamp=28069 strBatteryCode=BAT001" & vbLf &
        "PROGRAMEVENT nProgEventNumber=1 nProgEventType=1 nChgEventNum=1 nAlgID=12 nAlgVerMajor=3 nAlgVerMinor=4 nProgEventCode=1 nCounter=1" & vbLf

    Public Sub New()
        Prepare()
    End Sub

    <Fact>
    Public Sub StatusPollingShowsTheChargerAndEnablesTheArrowsByState()
        WithMainDialog(CONNECTED_CHARGER, "",
            Sub(dlg, driver, file)
                Assert.Equal({"AlgID12-v3.04", "AlgID17-v2.05", "AlgID40-v1.10"}, Items(dlg.lstCharger))
                Assert.True(dlg.picRight.Enabled)
                Assert.False(dlg.picUp.Enabled Or dlg.picLeft.Enabled)
                dlg.lstCharger.SetSelected(1, True)
                Assert.True(dlg.picUp.Enabled And dlg.picLeft.Enabled)
                dlg.lstCharger.SetSelected(2, True)
                Assert.False(dlg.picUp.Enabled)
                Assert.True(dlg.picLeft.Enabled)

                ' User mode: the Charge Event tab offers the summary for software 3 or higher.
                dlg.tabContain.SelectedTab = dlg.tpChargeEventsUser
                IO.File.WriteAllText(file, CONNECTED_CHARGER.Replace("SOFTWARE=3.1.0.12", "SOFTWARE=4.0.0.1"))
                WaitFor(Function() dlg.txtStatus.Text.Contains("v4.0.0.1"))
                Assert.True(dlg.ChargerSummaryButton.Visible)
                Assert.False(dlg.lblChargeEventDisable1.Visible)

                IO.File.Delete(file)
                WaitFor(Function() dlg.txtStatus.Text.StartsWith("No Connection"))
                Assert.False(dlg.picRight.Enabled Or dlg.picUp.Enabled Or dlg.picLeft.Enabled Or dlg.lstCharger.Enabled)
                Assert.Empty(dlg.lstCharger.Items)
            End Sub)
    End Sub

    <Fact>
    Public Sub ComSettingsAtStartAndFromTheMenuChooseThePortTheChargerIsOn()
        UseCharger("PORTS=COM1,DQUSB0,COM3" & vbLf & "PORT=DQUSB0" & vbLf & "SERIAL=DQCM02222" & vbLf & "SOFTWARE=3.1.0.12" & vbLf)
        Dim before As String = Nothing
        Dim reopened As String = Nothing
        Dim after As String = Nothing
        RunOnUiThread(
            Sub()
                Using driver As New DialogDriver
                    ' A dongle is listed, so Main asks; the user keeps the port it offers (the last one, COM3).
                    driver.OnForm(Of frmCOMSettings)(
                        Function(f)
                            before = f.cmbPort.Text
                            f.butOk.PerformClick()
                            Return True
                        End Function)
                    ' Options > Set COM Port: answer sees the dialog, then OK is pressed.
                    Dim setComPort As Action(Of MainDialog, Action(Of frmCOMSettings)) =
                        Sub(dlg, answer)
                            driver.OnForm(Of frmCOMSettings)(
                                Function(f)
                                    answer(f)
                                    f.butOk.PerformClick()
                                    Return True
                                End Function)
                            dlg.BeginInvoke(New Action(Sub() CallPrivate(dlg, "SetCOMPortToolStripMenuItem_Click", Nothing, EventArgs.Empty)))
                        End Sub
                    Dim stage As Integer = 0
                    driver.OnForm(Of MainDialog)(
                        Function(dlg)
                            If stage = 0 AndAlso dlg.lbDownload.Text.StartsWith("No Connection") Then
                                stage = 1
                                ' The user picks the dongle's port.
                                setComPort(dlg, Sub(f) f.cmbPort.Text = "DQUSB0")
                            ElseIf stage = 1 AndAlso dlg.txtStatus.Text.StartsWith("Connected") Then
                                stage = 2
                                ' Opened again, the dialog offers the port in use.
                                setComPort(dlg, Sub(f) reopened = f.cmbPort.Text)
                            ElseIf stage = 2 AndAlso reopened IsNot Nothing Then
                                after = dlg.txtStatus.Text
                                dlg.Close()
                                Return True
                            End If
                            Return False
                        End Function)
                    Assert.Equal(0, QuiQProgrammer.Main(New String() {}))
                    Assert.Empty(driver.Messages)
                End Using
            End Sub, 90)
        Assert.Equal("COM3", before)
        Assert.Equal("DQUSB0", reopened)
        Assert.Contains("DQCM02222", after)
    End Sub

    <Fact>
    Public Sub AlgorithmFolderListsItsEncFilesAndIsRescanned()
        Dim first As String = NewFolder("algorithms")
        Dim second As String = NewFolder("algorithms")
        WriteEnc(first, "qc_sw_3_2_0_1.enc", "SOFTWARE version=3.2.0.1 data=0A1B2C3D")
        WriteEnc(first, "algid40-v1_10.enc", "ALGORITHM id=40 version=1.10 data=01020304")
        WriteEnc(first, "algid5-v2_3.enc", "ALGORITHM id=5 version=2.3 data=0A0B")
        WriteEnc(first, "broken.enc", "not an image")
        File.WriteAllText(Path.Combine(first, "notes.txt"), "ALGORITHM id=6 version=1.0 data=00")
        WriteEnc(second, "algid9-v1_0.enc", "ALGORITHM id=9 version=1.0 data=0C")
        WithMainDialog(CONNECTED_CHARGER, first,
            Sub(dlg, driver, file)
                Assert.Equal({"qc_sw_3_2_0_1.enc"}, Items(dlg.lstSoftware))
                Assert.Equal({"algid5-v2_3.enc", "algid40-v1_10.enc"}, Items(dlg.lstAlgorithm))
                ' A folder typed into the box, then a file dropped into it
                dlg.txtFolder.Text = second
                Assert.Empty(dlg.lstSoftware.Items)
                Assert.Equal({"algid9-v1_0.enc"}, Items(dlg.lstAlgorithm))
                WriteEnc(second, "algid12-v3_4.enc", "ALGORITHM id=12 version=3.4 data=0D")
                WaitFor(Function() dlg.lstAlgorithm.Items.Count = 2)
                Assert.Equal({"algid9-v1_0.enc", "algid12-v3_4.enc"}, Items(dlg.lstAlgorithm))
            End Sub)
    End Sub

    <Fact>
    Public Sub ReceivingChargerEventsStoresThemInTheLocalDatabase()
        Const SERIAL As String = "DQCM04444"
        WithMainDialog(CONNECTED_CHARGER.Replace("DQCM01234", SERIAL) & EVENTS, "",
            Sub(dlg, driver, file)
                ' The table already holds one event of another charger read at two times, as an
                ' import of another database brings it.
                Dim db As QuiQClubDataBase = LocalDatabase(dlg)
                For Each readAt As DateTime In {New DateTime(2024, 1, 5), New DateTime(2024, 3, 9)}
                    db.AddChargeEvent(New QuiQClubDataBase.ChargeEventStruct With {.strChargerSN = "DQCM04443", .nEventNum = 1, .nEventType = 1, .timeUpload = db.GetTimeString(readAt)})
                Next
                Assert.Equal(2, Stored(dlg, "DQCM04443", QuiQClubDataBase.QuiQClubRecordType.Charge).Length)
                ' File > Receive Charger Events
                CallPrivate(dlg, "UploadToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                WaitFor(Function() Stored(dlg, SERIAL, QuiQClubDataBase.QuiQClubRecordType.Program).Length = 1)
                Assert.Single(Stored(dlg, SERIAL, QuiQClubDataBase.QuiQClubRecordType.Charge))
                Assert.Single(Stored(dlg, SERIAL, QuiQClubDataBase.QuiQClubRecordType.System))
                Assert.Contains(dlg.gridChargeView.Rows.Cast(Of DataGridViewRow)(), Function(r) CStr(r.Cells(0).Value) = SERIAL)

                ' Options > Getting Charge Events > Automatically: a new charge event is fetched by itself.
                CallPrivate(dlg, "AutoDownloadToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                Try
                    IO.File.AppendAllText(file, EVENTS.Split(CChar(vbLf))(0).Replace("nEventNumber=1", "nEventNumber=2") & vbLf &
                                       "ACTIVE bValidActiveCharge=1 nEventID=3 nAlgState=4" & vbLf)
                    WaitFor(Function() Stored(dlg, SERIAL, QuiQClubDataBase.QuiQClubRecordType.Charge).Length = 2)
                Finally
                    CallPrivate(dlg, "ManualDownloadToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                    db.ClearFromDB(New List(Of String) From {"DQCM04443"})
                End Try
                Assert.Empty(driver.Messages)
            End Sub)
    End Sub

    <Fact>
    Public Sub AddToChargerProgramsAlgorithmsWithTheirDefaultAndSoftware()
        Dim folder As String = NewFolder("algorithms")
        WriteEnc(folder, "algid40-v1_10.enc", "ALGORITHM id=40 version=1.10 data=01020304")
        WriteEnc(folder, "algid21-v2_3.enc", "ALGORITHM id=21 version=2.3 data=0A0B0C")
        WriteEnc(folder, "qc_sw_3_2_0_1.enc", "SOFTWARE version=3.2.0.1 data=0A1B2C3D")
        WithMainDialog(NO_ALGORITHMS, folder,
            Sub(dlg, driver, file)
                ' The charger has no default, so it asks which of the uploaded ones to take.
                driver.OnForm(Of frmSetDefaultAlg)(Function(f) ChooseDefault(f, "algid40-v1_10.enc"))
                dlg.lstAlgorithm.SetSelected(0, True)
                dlg.lstAlgorithm.SetSelected(1, True)
                CallPrivate(dlg, "picRight_Click_1", Nothing, EventArgs.Empty)
                WaitFor(Function() Algorithms(file).Contains("40*"))
                WaitFor(Function() dlg.lblProgramming.Text = "Done." AndAlso dlg.txtStatus.Text.StartsWith("Connected"))
                Assert.Equal({"21", "40*"}, Algorithms(file).OrderBy(Function(a) a).ToArray())
                Assert.Single(ChargerRecords(file, "SYSTEMEVENT"), Function(r) r.Contains("nEventType=64") AndAlso r.Contains("nAlgID=40"))

                dlg.lstAlgorithm.ClearSelected()
                dlg.lstSoftware.SelectedIndex = 0
                CallPrivate(dlg, "picRight_Click_1", Nothing, EventArgs.Empty)
                WaitFor(Function() dlg.txtStatus.Text.Contains("software v3.2.0.1"))
                Assert.Equal("3.2.0.1", Scalar(file, "SOFTWARE"))
                Assert.Empty(driver.Messages)

                ' A default whose file name is not algidNN-vM_m.enc is set, and its system event is
                ' told to have failed.
                IO.File.WriteAllText(file, NO_ALGORITHMS)
                WriteEnc(folder, "custom.enc", "ALGORITHM id=17 version=1.0 data=0A")
                WaitFor(Function() dlg.lstCharger.Items.Count = 0 AndAlso dlg.lstAlgorithm.Items.Contains("custom.enc"))
                driver.OnForm(Of frmSetDefaultAlg)(Function(f) ChooseDefault(f, "custom.enc"))
                dlg.lstSoftware.ClearSelected()
                dlg.lstAlgorithm.SelectedItem = "custom.enc"
                CallPrivate(dlg, "picRight_Click_1", Nothing, EventArgs.Empty)
                WaitFor(Function() driver.Messages.Count = 1 AndAlso dlg.lblProgramming.Text = "Done.")
                Assert.Equal("Error writing system event for algorithm setting.", driver.Messages(0))
                Assert.Equal({"17*"}, Algorithms(file))
                Assert.Equal(Cursors.Default, dlg.Cursor)
            End Sub)
    End Sub

    <Fact>
    Public Sub SetAsDefaultAndDeleteFromChargerChangeItsAlgorithms()
        Const SERIAL As String = "DQCM06666"
        WithMainDialog(CONNECTED_CHARGER.Replace("DQCM01234", SERIAL), "",
            Sub(dlg, driver, file)
                dlg.lstCharger.SelectedItem = "AlgID40-v1.10"
                CallPrivate(dlg, "picUp_Click", Nothing, EventArgs.Empty)
                Assert.Equal({"12", "17", "40*"}, Algorithms(file))
                ' then the events are read again
                WaitFor(Function() Stored(dlg, SERIAL, QuiQClubDataBase.QuiQClubRecordType.System).Length = 1)
                WaitFor(Function() dlg.txtStatus.Text.StartsWith("Connected"))

                ' Deleting the default: the user picks the new one among those left.
                driver.OnForm(Of frmSetDefaultAlg)(Function(f) ChooseDefault(f, "AlgID17-v2.05"))
                dlg.lstCharger.ClearSelected()
                dlg.lstCharger.SelectedItem = "AlgID40-v1.10"
                CallPrivate(dlg, "picLeft_Click", Nothing, EventArgs.Empty)
                WaitFor(Function() Algorithms(file).SequenceEqual({"12", "17*"}))
                WaitFor(Function() dlg.lstCharger.Items.Count = 2 AndAlso dlg.txtStatus.Text.StartsWith("Connected"))

                ' Deleting them all asks first.
                driver.OnForm(Of frmDeleteAllAlg)(
                    Function(f)
                        f.btnYes.PerformClick()
                        Return True
                    End Function)
                dlg.lstCharger.SetSelected(0, True)
                dlg.lstCharger.SetSelected(1, True)
                CallPrivate(dlg, "picLeft_Click", Nothing, EventArgs.Empty)
                WaitFor(Function() Algorithms(file).Length = 0)
                Assert.Empty(driver.Messages)
            End Sub)
    End Sub

    <Fact>
    Public Sub CommandMenuSendsItsCommandsToTheCharger()
        Dim mode As PassEncryption.StartupMode = PassEncryption.OperatorType
        PassEncryption.OperatorType = PassEncryption.StartupMode.Developer
        Try
            WithMainDialog(CONNECTED_CHARGER.Replace("DQCM01234", "DQCM07777") & EVENTS, "",
                Sub(dlg, driver, file)
                    driver.MessageBoxAnswer = DialogResult.Yes
                    CallPrivate(dlg, "ClearSystemEvents_Click", Nothing, EventArgs.Empty)
                    Assert.Empty(ChargerRecords(file, "SYSTEMEVENT"))
                    CallPrivate(dlg, "ClearChargeEventsToolStrip_Click", Nothing, EventArgs.Empty)
                    Assert.Empty(ChargerRecords(file, "CHARGEEVENT"))
                    Assert.Equal(2, driver.Messages.Count)
                    Assert.All(driver.Messages, Sub(m) Assert.Contains("(S/N: DQCM07777)", m))

                    ' Text that is not a number is refused and the dialog stays; then 7 is taken.
                    driver.OnForm(Of SetChargeStateDlg)(
                        Function(f)
                            f.edtChargeStateSetting.Text = "abc"
                            f.BeginInvoke(New Action(AddressOf f.OK_Button.PerformClick))
                            Return True
                        End Function)
                    driver.OnForm(Of SetChargeStateDlg)(
                        Function(f)
                            If driver.Messages.Count = 2 Then Return False
                            f.edtChargeStateSetting.Text = "7"
                            f.OK_Button.PerformClick()
                            Return True
                        End Function)
                    CallPrivate(dlg, "StepChargingToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                    Assert.Equal("7", Scalar(file, "NEXTSTATE"))
                    Assert.Equal("Invalid Value!", driver.Messages(2))

                    driver.OnForm(Of BatteryCodeDlg)(
                        Function(f)
                            f.edtBattCode.Text = "bat777"
                            f.OK_Button.PerformClick()
                            Return True
                        End Function)
                    CallPrivate(dlg, "NewBatteryToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                    Assert.Single(ChargerRecords(file, "SYSTEMEVENT"), Function(r) r.Contains("nEventType=65") AndAlso r.Contains("strBatteryCode=BAT777"))
                    Assert.Equal(3, driver.Messages.Count)
                End Sub)
        Finally
            PassEncryption.OperatorType = mode
        End Try
    End Sub

    <Fact>
    Public Sub UploadToChargerWritesADatabasesEventsAndSerialIntoTheCharger()
        ' A database file holding another charger's events, made by the program's own database class
        Dim dbFile As String = Path.Combine(NewFolder("upload"), "other.mdb")
        Dim old As New QuiqCharger(New ModbusProtocol)
        old.SystemEvents.Add(New QuiqCharger.RawGeneralSystemEvent With {.nEventNumber = 1, .nEventType = &H41, .nDateStamp = 12449, .nTimeStamp = 28069, .strBatteryCode = "BAT888"})
        old.ChargeEvents.Add(New QuiqCharger.RawChargeEvent With {.nEventNumber = 1, .nEventType = 1, .nAlgID = 12, .nAlgVerMajor = 3, .nAlgVerMinor = 4, .nAmpHours = 123, .nTotAmpHours = 123, .nTotCharges = 1})
        Call New QuiQClubDataBase(dbFile, New BackgroundWorker).AddEvents(old, DateTime.Now, "DQCM08888", "1.0", False, False, False)
        ' Another whose system event is of a type the charger refuses to take
        old.SystemEvents(0).nEventType = 16
        Call New QuiQClubDataBase(dbFile, New BackgroundWorker).AddEvents(old, DateTime.Now, "DQCM09999", "1.0", False, False, False)

        WithMainDialog(CONNECTED_CHARGER & EVENTS.Replace("nEventNumber=1", "nEventNumber=5"), "",
            Sub(dlg, driver, file)
                ' Upload to Charger of the serial's events, replacing the serial; True when the
                ' dialog stayed open after OK.
                Dim upload As Func(Of String, Boolean) =
                    Function(sn)
                        Dim stayed As Boolean = False
                        driver.OnForm(Of UploadCharger)(
                            Function(f)
                                f.chkSelectDB.Checked = False
                                f.edtSelect.Text = dbFile
                                f.cbSerialNumber.SelectedItem = sn
                                f.chkReplaceSN.Checked = True
                                f.btnOK.PerformClick()
                                stayed = f.Visible
                                If stayed Then f.btnCancel.PerformClick()
                                Return True
                            End Function)
                        CallPrivate(dlg, "DownloadToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                        Return stayed
                    End Function
                Assert.False(upload("DQCM08888"))
                Assert.Equal("DQCM08888", Scalar(file, "SERIAL"))
                Assert.Single(ChargerRecords(file, "CHARGEEVENT"), Function(r) r.Contains("nEventNumber=1 ") AndAlso r.Contains("nAmpHours=123"))
                Assert.Single(ChargerRecords(file, "SYSTEMEVENT"), Function(r) r.Contains("nEventType=65") AndAlso r.Contains("strBatteryCode=BAT888"))
                Assert.Empty(ChargerRecords(file, "PROGRAMEVENT"))

                ' A refused event fails the upload: the dialog stays and the serial is kept.
                Assert.True(upload("DQCM09999"))
                Assert.Equal("DQCM08888", Scalar(file, "SERIAL"))
            End Sub)
    End Sub

    <Fact>
    Public Sub ListHelpersSelectAllKeepTenAtMostClearTheOtherListsAndPressTheArrows()
        Dim folder As String = NewFolder("algorithms")
        WriteEnc(folder, "qc_sw_3_2_0_1.enc", "SOFTWARE version=3.2.0.1 data=0A1B2C3D")
        For id As Integer = 1 To 12
            WriteEnc(folder, String.Format("algid{0}-v1_0.enc", id), String.Format("ALGORITHM id={0} version=1.0 data=0A", id))
        Next
        WithMainDialog(CONNECTED_CHARGER, folder,
            Sub(dlg, driver, file)
                ' Ctrl+A in the charger's list
                PressCtrlA(dlg.lstCharger)
                Assert.Equal(3, dlg.lstCharger.SelectedItems.Count)

                ' Entering one list clears the selection in the other two.
                dlg.lstAlgorithm.SelectedIndex = 0
                CallPrivate(dlg.lstSoftware, "OnEnter", EventArgs.Empty)
                Assert.Equal(0, dlg.lstAlgorithm.SelectedItems.Count + dlg.lstCharger.SelectedItems.Count)
                dlg.lstSoftware.SelectedIndex = 0
                dlg.lstCharger.SelectedIndex = 0
                CallPrivate(dlg.lstAlgorithm, "OnEnter", EventArgs.Empty)
                Assert.Equal(0, dlg.lstSoftware.SelectedItems.Count + dlg.lstCharger.SelectedItems.Count)
                dlg.lstAlgorithm.SelectedIndex = 0
                dlg.lstSoftware.SelectedIndex = 0
                CallPrivate(dlg.lstCharger, "OnEnter", EventArgs.Empty)
                Assert.Equal(0, dlg.lstSoftware.SelectedItems.Count + dlg.lstAlgorithm.SelectedItems.Count)

                ' The arrows show their pressed image while the mouse is down.
                For Each arrow As PictureBox() In {({dlg.picRight, dlg.picRightDown, dlg.picRightUp}),
                                                   ({dlg.picUp, dlg.picUpDown, dlg.picUpUp}),
                                                   ({dlg.picLeft, dlg.picLeftDown, dlg.picLeftUp})}
                    CallPrivate(arrow(0), "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                    Assert.Same(arrow(1).Image, arrow(0).Image)
                    CallPrivate(arrow(0), "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                    Assert.Same(arrow(2).Image, arrow(0).Image)
                Next

                ' With an empty charger the file list takes several; Ctrl+A keeps ten (the slots).
                IO.File.WriteAllText(file, NO_ALGORITHMS)
                WaitFor(Function() dlg.lstAlgorithm.SelectionMode = SelectionMode.MultiExtended)
                PressCtrlA(dlg.lstAlgorithm)
                Assert.Equal(10, dlg.lstAlgorithm.SelectedItems.Count)
            End Sub)
    End Sub

    ''' <summary>
    ''' Ctrl+A as the keyboard sends it: Ctrl down, A down, A up, Ctrl up.
    ''' </summary>
    Private Shared Sub PressCtrlA(ByVal list As ListBox)
        CallPrivate(list, "OnKeyDown", New KeyEventArgs(Keys.ControlKey Or Keys.Control))
        CallPrivate(list, "OnKeyDown", New KeyEventArgs(Keys.A Or Keys.Control))
        CallPrivate(list, "OnKeyUp", New KeyEventArgs(Keys.A Or Keys.Control))
        CallPrivate(list, "OnKeyUp", New KeyEventArgs(Keys.ControlKey))
    End Sub

End Class
