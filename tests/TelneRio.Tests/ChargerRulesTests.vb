Imports System.IO

''' <summary>
''' The rules the charger jobs rest on: what the good flags make of the status, how slot and
''' version are read from list texts and file names, the -SLAVE limits, a refused port, what the
''' arrows refuse, and the Full and WrongKeyEncrypt results.
''' </summary>
Public Class ChargerRulesTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so Prepare runs again before every Fact in this
    ''' class.
    ''' </summary>
    Public Sub New()
        Prepare()
    End Sub

    <Fact>
    Public Sub GoodFlagsDecideTheSoftwareAndAlgorithmsReport()
        ' Each write below replaces the whole charger file, so every state is tested on its own
        ' and the previous condition does not carry over.
        WithMainDialog(CONNECTED_CHARGER, "",
            Sub(dlg, driver, file)
                Assert.Equal("Software and Algorithms OK.", dlg.lbDownload.Text)
                ' A valid slot whose good flag is 0 is enough to turn the report into the
                ' algorithm-corrupt text, even though the other slots are unchanged.
                IO.File.WriteAllText(file, CONNECTED_CHARGER & "SLOT index=5 id=60 hi=1 lo=0 valid=1 good=0" & vbLf)
                WaitFor(Function() dlg.lbDownload.Text = "Algorithm(s) Corrupt!  Remove and reload algorithm(s).")
                ' BOOTLOADER=1 gives the software-corrupt text. The slot with good=0 is gone
                ' again, because the file was rewritten from CONNECTED_CHARGER.
                IO.File.WriteAllText(file, CONNECTED_CHARGER & "BOOTLOADER=1" & vbLf)
                WaitFor(Function() dlg.lbDownload.Text = "Software Corrupt!  Reload software.")
                ' Deleting the file stands for a lost connection, and the report falls back to the
                ' No Connection text.
                IO.File.Delete(file)
                WaitFor(Function() dlg.lbDownload.Text = "No Connection.  The serial connection appears to be disconnected.")
            End Sub)
    End Sub

    <Fact>
    Public Sub AlgorithmIdAndVersionAreReadFromTheListTextAndTheFileName()
        Dim folder As String = NewFolder("algorithms")
        ' The file name is the source of the ID and version. "algid7-v10_2" should give ID 7,
        ' major 10 and minor 2, which the system event checked at the end confirms.
        WriteEnc(folder, "algid7-v10_2.enc", "ALGORITHM id=7 version=10.2 data=0A0B")
        ' Slot hi=12 lo=34 is listed as "AlgID123-v12.34", so the minor part keeps both digits.
        Dim state As String = "PORTS=COM3" & vbLf & "PORT=COM3" & vbLf & "SERIAL=DQCM09999" & vbLf & "SOFTWARE=3.1.0.12" & vbLf &
            "SLOT index=0 id=123 hi=12 lo=34 valid=1" & vbLf
        WithMainDialog(state, folder,
            Sub(dlg, driver, file)
                ' No default yet: the one chosen from the upload is set by its file name's ID and version.
                driver.OnForm(Of frmSetDefaultAlg)(Function(f) ChooseDefault(f, "algid7-v10_2.enc"))
                dlg.lstAlgorithm.SelectedIndex = 0
                CallPrivate(dlg, "picRight_Click_1", Nothing, EventArgs.Empty)
                WaitFor(Function() Algorithms(file).Contains("7*"))
                ' The charger list is read again only after programming ends, so the test waits
                ' for both the entry and the Connected status before using that list.
                WaitFor(Function() dlg.lstCharger.Items.Contains("AlgID123-v12.34") AndAlso dlg.txtStatus.Text.StartsWith("Connected"))
                ' Set As Default reads them from the list text.
                dlg.lstCharger.SelectedItem = "AlgID123-v12.34"
                CallPrivate(dlg, "picUp_Click", Nothing, EventArgs.Empty)
                Assert.Contains("123*", Algorithms(file))
                ' The system events appear in the order the two defaults were set. Cutting each
                ' record at "nAlgID=" drops the fields that differ, such as the event number and
                ' type.
                Assert.Equal({"nAlgID=7 nAlgVerMajor=10 nAlgVerMinor=2", "nAlgID=123 nAlgVerMajor=12 nAlgVerMinor=34"},
                             ChargerRecords(file, "SYSTEMEVENT").Select(Function(r) r.Substring(r.IndexOf("nAlgID="))).ToArray())
            End Sub)
    End Sub

    <Fact>
    Public Sub SlaveArgumentIsHeldToTheAddressRange()
        For Each test As Tuple(Of String, String) In {Tuple.Create("300", "255"), Tuple.Create("-4", "1")}
            UseCharger(CONNECTED_CHARGER & "SLAVE=" & test.Item2 & vbLf)
            Dim status As String = Nothing
            Dim exitCode As Integer = -1
            RunOnUiThread(
                Sub()
                    Using driver As New DialogDriver
                        ' The deadline lets the handler give up after 10 s. It then records
                        ' whatever status it sees and closes the window, so a run that never
                        ' connects fails the assertion instead of hanging.
                        Dim until As DateTime = DateTime.Now.AddSeconds(10)
                        driver.OnForm(Of MainDialog)(
                            Function(dlg)
                                If Not dlg.txtStatus.Text.StartsWith("Connected") AndAlso DateTime.Now < until Then Return False
                                status = dlg.txtStatus.Text
                                dlg.Close()
                                Return True
                            End Function)
                        ' Main is run exactly as the program starts; it returns once the window is
                        ' closed, and its exit code is checked after the UI thread ends.
                        exitCode = QuiQProgrammer.Main(New String() {"-SLAVE", test.Item1})
                        Assert.Empty(driver.Messages)
                    End Using
                End Sub)
            Assert.Equal(0, exitCode)
            Assert.StartsWith("Connected", status)
        Next
    End Sub

    <Fact>
    Public Sub APortThatIsGoneWhenOkIsPressedEndsTheStart()
        ' Listing DQUSB0 makes Main open the COM settings dialog before the main window.
        Dim file As String = UseCharger("PORTS=COM1,DQUSB0" & vbLf & "PORT=DQUSB0" & vbLf & "SERIAL=DQCM02222" & vbLf)
        Dim shown As Boolean = False
        Dim exitCode As Integer = -1
        RunOnUiThread(
            Sub()
                Using driver As New DialogDriver
                    driver.OnForm(Of frmCOMSettings)(
                        Function(f)
                            IO.File.WriteAllText(file, "PORTS=COM1" & vbLf & "PORT=DQUSB0" & vbLf)   ' the dongle is unplugged
                            f.butOk.PerformClick()
                            Return True
                        End Function)
                    driver.OnForm(Of MainDialog)(
                        Function(dlg)
                            ' Reaching this handler at all would mean the main window was shown.
                            ' The test expects it never to run.
                            shown = True
                            dlg.Close()
                            Return True
                        End Function)
                    exitCode = QuiQProgrammer.Main(New String() {})
                End Using
            End Sub)
        Assert.Equal(0, exitCode)
        Assert.False(shown)
    End Sub

    <Fact>
    Public Sub ArrowsRefuseWhatTheChargerCannotTake()
        Dim folder As String = NewFolder("algorithms")
        WriteEnc(folder, "algid21-v2_3.enc", "ALGORITHM id=21 version=2.3 data=0A0B0C")
        ' The software file also holds a SOFTWARELOW row, which is what makes a charger without
        ' LOWMEMORY=1 refuse it.
        IO.File.WriteAllText(Path.Combine(folder, "qc_sw_low.enc"), "SOFTWARE version=3.3.0.0 data=0A1B" & vbLf & "SOFTWARELOW version=3.3.0.0 data=0011" & vbLf)
        ' LOWMEMORY=0 and SOFTWAREVALID=0 set up the last two refusals: no algorithm upload
        ' without valid software, and no software that needs more memory.
        Dim state As String = CONNECTED_CHARGER.Replace("LOWMEMORY=1", "LOWMEMORY=0") & "SOFTWAREVALID=0" & vbLf
        WithMainDialog(state, folder,
            Sub(dlg, driver, file)
                ' The snapshot is compared at the end to show that none of the five refused clicks
                ' wrote to the charger.
                Dim before As String() = IO.File.ReadAllLines(file)
                ' With nothing selected, each arrow gives its own highlight message. That produces
                ' the first three entries, in click order.
                For Each arrow As String In {"picRight_Click_1", "picUp_Click", "picLeft_Click"}
                    CallPrivate(dlg, arrow, Nothing, EventArgs.Empty)
                Next
                dlg.lstAlgorithm.SelectedIndex = 0
                CallPrivate(dlg, "picRight_Click_1", Nothing, EventArgs.Empty)
                dlg.lstAlgorithm.ClearSelected()
                dlg.lstSoftware.SelectedIndex = 0
                CallPrivate(dlg, "picRight_Click_1", Nothing, EventArgs.Empty)
                Assert.Equal({"Please highlight charger software or an algorithm in your Computer.",
                              "Please highlight an algorithm from the charger to set as default," & vbCrLf & "and try again.",
                              "Please highlight an algorithm from the Charger to delete.",
                              "The charger requires valid software before algorithms can be loaded.",
                              "This software file cannot be downloaded to this charger." & vbCrLf & "The charger requires more internal memory to be able to use this software file."},
                             driver.Messages)
                Assert.Equal(before, IO.File.ReadAllLines(file))
            End Sub)
    End Sub

    <Fact>
    Public Sub FullAndWrongKeyAreShownAndWrongKeyStopsTheAutomaticDownload()
        Const SERIAL As String = "DQCM03333"
        Dim folder As String = NewFolder("algorithms")
        WriteEnc(folder, "algid21-v2_3.enc", "ALGORITHM id=21 version=2.3 data=0A0B0C")
        Dim state As String = "PORTS=COM3" & vbLf & "PORT=COM3" & vbLf & "SERIAL=" & SERIAL & vbLf & "SOFTWARE=3.1.0.12" & vbLf & "KEY=00000000" & vbLf &
            "CHARGEEVENT nEventNumber=1 nEventType=1 nAmpHours=40" & vbLf & "SYSTEMEVENT nEventNumber=1 nEventType=65 strBatteryCode=BAT001" & vbLf
        ' This fills ten valid slots, 0 to 9 with IDs 50 to 59, and marks slot 0 as default, so
        ' uploading one more algorithm has no free slot.
        For slot As Integer = 0 To 9
            state &= String.Format("SLOT index={0} id={1} hi=1 lo=0 valid=1 selected={2}", slot, 50 + slot, If(slot = 0, 1, 0)) & vbLf
        Next
        WithMainDialog(state, folder,
            Sub(dlg, driver, file)
                dlg.lstAlgorithm.SelectedIndex = 0
                CallPrivate(dlg, "picRight_Click_1", Nothing, EventArgs.Empty)
                WaitFor(Function() dlg.lblProgramming.Text = "FULL")
                Assert.Equal({"The charger is full.  Please delete an algorithm and try again."}, driver.Messages)
                ' Algorithms returns plain IDs with "*" on the default, so a missing "21" shows
                ' the upload wrote nothing.
                Assert.DoesNotContain("21", Algorithms(file))

                ' This state is expected to produce WRONG KEY: the event read stops with a second
                ' message and stores no charge events.
                CallPrivate(dlg, "UploadToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                WaitFor(Function() dlg.lblProgramming.Text = "WRONG KEY")
                Assert.Equal(2, driver.Messages.Count)
                Assert.StartsWith("This QuiQ Programmer CT cannot be used to read charge events", driver.Messages(1))
                Assert.Empty(Stored(dlg, SERIAL, QuiQClubDataBase.QuiQClubRecordType.Charge))

                ' New events on an active charge no longer start a read.
                CallPrivate(dlg, "AutoDownloadToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                Try
                    IO.File.AppendAllText(file, "CHARGEEVENT nEventNumber=2 nEventType=1" & vbLf & "ACTIVE bValidActiveCharge=1 nEventID=3" & vbLf)
                    ' A condition that is never true makes PumpUntil a plain four-second wait that
                    ' keeps the UI timers running. Its result is ignored.
                    PumpUntil(Function() False, 4)
                Finally
                    ' Switching back to manual in Finally stops the automatic download, so it
                    ' cannot outlive the test.
                    CallPrivate(dlg, "ManualDownloadToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                End Try
                ' The message count is still 2 and WRONG KEY is unchanged, which shows the new
                ' active-charge events did not start another read.
                Assert.Equal(2, driver.Messages.Count)
                Assert.Equal("WRONG KEY", dlg.lblProgramming.Text)
            End Sub)
    End Sub

End Class
