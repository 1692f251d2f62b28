Imports System.ComponentModel
Imports System.IO
Imports System.Drawing
Imports TorvaNo.Communications

''' <summary>
''' Databases the database tests make, the connected charger's events and the answer to the file
''' dialogs the jobs open.
''' </summary>
Friend Module DatabaseTestData

    ''' <summary>
    ''' The connected charger with the library's key and two charge events, a new-battery system
    ''' event and a program event in its logs.
    ''' </summary>
    Public Const CHARGER_WITH_EVENTS As String = CONNECTED_CHARGER & "KEY=5A3C91E7" & vbLf &
        "CHARGEEVENT nEventNumber=1 nEventType=1 nAlgID=12 nAlgVerMajor=3 nAlgVerMinor=4 nChgStatusFinal=32 nTerminationReason=1 nBatteryVoltageFinal=13926 nChgDurSecTens=2520 nAmpHours=342 nTotAmpHours=342 nTotCharges=1 nTotCompleteCharges=1 nPerCellFactor=16384" & vbLf &
        "CHARGEEVENT nEventNumber=2 nEventType=1 nAlgID=12 nAlgVerMajor=3 nAlgVerMinor=4 nChgStatusFinal=32 nTerminationReason=1 nBatteryVoltageFinal=13990 nChgDurSecTens=2400 nAmpHours=300 nTotAmpHours=642 nTotCharges=2 nTotCompleteCharges=2 nPerCellFactor=16384" & vbLf &
        "SYSTEMEVENT nEventNumber=1 nEventType=65 nDateStamp=12449 nTimeStamp=28069 strBatteryCode=BAT001" & vbLf &
        "PROGRAMEVENT nProgEventNumber=1 nProgEventType=1 nChgEventNum=1 nAlgID=12 nAlgVerMajor=3 nAlgVerMinor=4 nAlgState=1 nProgEventCode=1 nCounter=1" & vbLf

    Public ReadOnly UPLOAD_TIME As New DateTime(2022, 5, 6, 7, 8, 10)

    ''' <summary>
    ''' The column names of the system event table, the header of its records.
    ''' </summary>
    Public Const SYSTEM_HEADER As String = "ChargerSNSys,EventNumberSys,EventTypeSys,DownloadTime,TmStampSysDate,TmStampSysTime,ChgEventNumberSys,AlgID,AlgVersion,BattCode,AppVer"

    ''' <summary>
    ''' A new database file, by default in a folder of its own.
    ''' </summary>
    Public Function NewDatabase(Optional ByVal file As String = Nothing) As QuiQClubDataBase
        Return New QuiQClubDataBase(If(file, Path.Combine(NewFolder("db"), "events.mdb")), New BackgroundWorker)
    End Function

    ''' <summary>
    ''' A new database holding DQCM07777 and DQCM05555, each with charge events 1 to 3 and system
    ''' event 1, uploaded at UPLOAD_TIME.
    ''' </summary>
    Public Function NewSeededDatabase(Optional ByVal file As String = Nothing) As QuiQClubDataBase
        Dim db As QuiQClubDataBase = NewDatabase(file)
        AddChargerEvents(db, "DQCM07777", 3)
        AddChargerEvents(db, "DQCM05555", 3)
        Return db
    End Function

    ''' <summary>
    ''' Charge events 1 to nCharges of the charger (lifetime amp-hours 100 per charge) and its
    ''' system event 1, uploaded at UPLOAD_TIME, through the program's AddChargeEvent and AddSystemEvent.
    ''' </summary>
    Public Sub AddChargerEvents(ByVal db As QuiQClubDataBase, ByVal sn As String, ByVal nCharges As Integer)
        For n As Integer = 1 To nCharges
            db.AddChargeEvent(New QuiQClubDataBase.ChargeEventStruct With {.strChargerSN = sn, .nEventNum = n, .nEventType = 1,
                .timeUpload = db.GetTimeString(UPLOAD_TIME), .nAlgID = 12, .nAlgVer = 3 * 256 + 4, .nChgStatusFinal = 32,
                .nTerminationReason = 1, .nChgDurationSec = 3600, .nChgAH = 100, .nTotChgAH = 100 * n, .nTotCharges = n,
                .nPerCellFactor = 16384, .strAppVer = "3.0.0.0"})
        Next
        db.AddSystemEvent(New QuiQClubDataBase.SystemEventStruct With {.strChargerSN = sn, .nEventNum = 1, .nEventType = 65,
            .timeUpload = db.GetTimeString(UPLOAD_TIME), .nDateStamp = 11430, .nTimeStamp = 14597, .nAlgID = 12,
            .nAlgVer = 3 * 256 + 4, .strBattCode = "BAT1", .strAppVer = "3.0.0.0"})
    End Sub

    ''' <summary>
    ''' The records of a table as the database gives them back, without the header line.
    ''' </summary>
    Public Function Records(ByVal db As QuiQClubDataBase, ByVal rType As QuiQClubDataBase.QuiQClubRecordType) As String()
        Return db.ReadAllEventRecords(rType).Skip(1).ToArray()
    End Function

    ''' <summary>
    ''' The serial numbers in the database, without the column names ReadAllChargerSN also lists.
    ''' </summary>
    Public Function SerialsOf(ByVal db As QuiQClubDataBase) As String()
        Return db.ReadAllChargerSN(True).Where(Function(s) Not s.StartsWith("ChargerSN")).OrderBy(Function(s) s).ToArray()
    End Function

    ''' <summary>
    ''' Answers the next open or save file dialog (Mono's dialog form) with the given path.
    ''' </summary>
    Public Sub AnswerFileDialog(ByVal driver As DialogDriver, ByVal file As String)
        driver.OnForm(Of Form)(
            Function(f)
                If f.GetType().Name <> "DialogForm" Then Return False
                Dim combos As List(Of ComboBox) = f.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).ToList()
                combos(1).Text = file
                Dim ok As Button = f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open")
                f.BeginInvoke(New Action(AddressOf ok.PerformClick))
                Return True
            End Function)
    End Sub

    ''' <summary>
    ''' Reads the connected charger's events with the ProgrammerApp and stores them with
    ''' AddEvents, which marks them as the connected charger's. Runs on a UI thread.
    ''' </summary>
    Public Function ReceiveChargerEvents(ByVal db As QuiQClubDataBase) As QuiqCharger
        Dim chgr As QuiqCharger = NewCharger()
        Dim app As New ProgrammerApp With {.Charger = chgr}
        Dim result As ProgrammingResult = ProgrammingResult.Failed
        Dim done As Boolean = False
        AddHandler app.ProgrammingCompleted, Sub(r)
                                                 result = r
                                                 done = True
                                             End Sub
        app.GetEvents()
        Assert.True(PumpUntil(Function() done))
        Assert.Equal(ProgrammingResult.Success, result)
        Dim bSys, bChg, bProg As Boolean
        db.AddEvents(chgr, New DateTime(2023, 1, 2, 3, 4, 5), chgr.SerialNumber, "3.0.0.0", bSys, bChg, bProg)
        Return chgr
    End Function

End Module

''' <summary>
''' The local database jobs of the File menu and the Charge Event Database tab, through the classes
''' their handlers call: QuiQClubDataBase, SerialSelectionDlg, GenerateCSVDlg, the grids and
''' frmChargerSummary.
''' </summary>
Public Class DatabaseJobsTests

    Public Sub New()
        Prepare()
    End Sub

    ''' <summary>
    ''' File▸Clear▸All with "save first" (ClearAllData → ExportExistingDatabase → SaveDatabase, the
    ''' same copy as File▸Export to DB File▸All, then ClearDB) and File▸Clear▸Charger Records
    ''' (SerialSelectionDlg in delete mode → ClearFromDB).
    ''' </summary>
    <Fact>
    Public Sub ClearAllSavesACopyThenEmptiesTheDatabaseAndClearChargerRecordsDeletesTheChosenSerial()
        Dim backup As String = Path.Combine(NewFolder("backup"), "DBall.mdb")
        RunOnUiThread(
            Sub()
                Using driver As New DialogDriver
                    Dim db As New QuiQClubDataBase(QuiQClubDataBase.GetFileName(), New BackgroundWorker)
                    AddChargerEvents(db, "DQCM07777", 2)
                    AnswerFileDialog(driver, backup)
                    Assert.True(db.SaveDatabase("DBall-20220506-070810"))
                    db.ClearDB()
                    Assert.Empty(Records(db, QuiQClubDataBase.QuiQClubRecordType.Charge))
                    Assert.Empty(Records(db, QuiQClubDataBase.QuiQClubRecordType.System))
                    db.Dispose()
                    Dim copy As New QuiQClubDataBase(backup, New BackgroundWorker)
                    Assert.Contains("DQCM07777", SerialsOf(copy))
                    copy.Dispose()

                    Dim seeded As QuiQClubDataBase = NewSeededDatabase()
                    driver.OnForm(Of SerialSelectionDlg)(
                        Function(dlg)
                            dlg.inputListView.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "DQCM05555").Selected = True
                            dlg.btnRight.PerformClick()
                            dlg.BeginInvoke(New Action(AddressOf dlg.btnOK.PerformClick))
                            Return True
                        End Function)
                    Assert.Equal(DialogResult.OK, New SerialSelectionDlg(seeded, SerialSelectionDlg.DelImExType.DeleteDB).ShowDialog())
                    Assert.Equal({"DQCM07777"}, SerialsOf(seeded))
                    Assert.Equal(3, Records(seeded, QuiQClubDataBase.QuiQClubRecordType.Charge).Length)
                    Assert.Empty(driver.Messages)
                End Using
            End Sub)
    End Sub

    ''' <summary>
    ''' File▸Import from DB File▸All (AddDatabase, which skips rows already there) and ▸Charger
    ''' Records (SerialSelectionDlg in import mode, listing the chosen file's serials → GetRecords).
    ''' </summary>
    <Fact>
    Public Sub ImportAllSkipsRecordsAlreadyThereAndImportChargerRecordsTakesTheChosenSerial()
        RunOnUiThread(
            Sub()
                Using driver As New DialogDriver
                    Dim sourcePath As String = Path.Combine(NewFolder("db"), "seeded.mdb")
                    Dim source As QuiQClubDataBase = NewSeededDatabase(sourcePath)
                    Dim otherFile As String = Path.Combine(NewFolder("db"), "source.mdb")
                    Dim other As New QuiQClubDataBase(otherFile, New BackgroundWorker)
                    AddChargerEvents(other, "DQCM08888", 2)
                    AddChargerEvents(other, "DQCM09999", 1)

                    Dim db As QuiQClubDataBase = NewDatabase()
                    AddChargerEvents(db, "DQCM07777", 1)
                    db.AddDatabase(sourcePath)
                    db.AddDatabase(sourcePath)
                    Assert.Equal(Records(source, QuiQClubDataBase.QuiQClubRecordType.Charge).OrderBy(Function(r) r),
                                 Records(db, QuiQClubDataBase.QuiQClubRecordType.Charge).OrderBy(Function(r) r))
                    Assert.Equal(2, Records(db, QuiQClubDataBase.QuiQClubRecordType.System).Length)

                    Dim listed As String() = Nothing
                    driver.OnForm(Of SerialSelectionDlg)(
                        Function(dlg)
                            dlg.edtFileName.Text = otherFile
                            listed = dlg.inputListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
                            dlg.inputListView.Items(0).Selected = True
                            dlg.btnRight.PerformClick()
                            dlg.BeginInvoke(New Action(AddressOf dlg.btnOK.PerformClick))
                            Return True
                        End Function)
                    Assert.Equal(DialogResult.OK, New SerialSelectionDlg(db, SerialSelectionDlg.DelImExType.ImportDB).ShowDialog())
                    Assert.Equal({"DQCM08888", "DQCM09999"}, listed)
                    Assert.Equal({"DQCM05555", "DQCM07777", "DQCM08888"}, SerialsOf(db))
                    Assert.Equal(other.ReadSNEventRecords("DQCM08888", QuiQClubDataBase.QuiQClubRecordType.Charge),
                                 db.ReadSNEventRecords("DQCM08888", QuiQClubDataBase.QuiQClubRecordType.Charge))
                    Assert.Empty(driver.Messages)
                End Using
            End Sub)
    End Sub

    ''' <summary>
    ''' File▸Export to DB File▸Charger Records: SerialSelectionDlg in export mode lists the
    ''' database's serials and writes the chosen one's records to a new file (WriteToFileDB).
    ''' </summary>
    <Fact>
    Public Sub ExportChargerRecordsWritesTheChosenSerialsRecordsToANewFile()
        Dim target As String = Path.Combine(NewFolder("export"), "export.mdb")
        RunOnUiThread(
            Sub()
                Using driver As New DialogDriver
                    Dim db As QuiQClubDataBase = NewSeededDatabase()
                    Dim listed As String() = Nothing
                    driver.OnForm(Of SerialSelectionDlg)(
                        Function(dlg)
                            listed = dlg.inputListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
                            dlg.inputListView.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "DQCM05555").Selected = True
                            dlg.btnRight.PerformClick()
                            dlg.edtFileName.Text = target
                            dlg.BeginInvoke(New Action(AddressOf dlg.btnOK.PerformClick))
                            Return True
                        End Function)
                    Assert.Equal(DialogResult.OK, New SerialSelectionDlg(db, SerialSelectionDlg.DelImExType.ExportDB).ShowDialog())
                    Assert.Equal({"DQCM07777", "DQCM05555"}, listed)
                    Dim copy As New QuiQClubDataBase(target, New BackgroundWorker)
                    Assert.Equal({"DQCM05555"}, SerialsOf(copy))
                    For Each rType As QuiQClubDataBase.QuiQClubRecordType In {QuiQClubDataBase.QuiQClubRecordType.Charge, QuiQClubDataBase.QuiQClubRecordType.System}
                        Assert.Equal(db.ReadSNEventRecords("DQCM05555", rType), copy.ReadSNEventRecords("DQCM05555", rType))
                    Next
                    Assert.Empty(driver.Messages)
                End Using
            End Sub)
    End Sub

    ''' <summary>
    ''' File▸Save as CSV: GenerateCSVDlg writes each ticked table in the layout the database reads
    ''' back (header of column names, DownloadTime as yyyy-MM-dd HH.mm.ss), and AddEventRecords
    ''' takes the files back into an empty database unchanged.
    ''' </summary>
    <Fact>
    Public Sub SaveAsCsvWritesEachTableInTheLayoutTheDatabaseTakesBack()
        Dim csv As String = Path.Combine(NewFolder("csv"), "events.csv")
        RunOnUiThread(
            Sub()
                Using driver As New DialogDriver
                    Dim db As QuiQClubDataBase = NewSeededDatabase()
                    driver.OnForm(Of GenerateCSVDlg)(
                        Function(dlg)
                            dlg.chkChargeEvents.Checked = True
                            dlg.chkSystemEvents.Checked = True
                            dlg.edtFileName.Text = csv
                            dlg.BeginInvoke(New Action(AddressOf dlg.btnSave.PerformClick))
                            Return True
                        End Function)
                    Assert.Equal(DialogResult.OK, New GenerateCSVDlg(db, PassEncryption.StartupMode.Technician, New BackgroundWorker).ShowDialog())

                    Dim charge As String() = File.ReadAllLines(Path.ChangeExtension(csv, Nothing) & "-Charge.csv")
                    Dim system As String() = File.ReadAllLines(Path.ChangeExtension(csv, Nothing) & "-System.csv")
                    Assert.StartsWith("ChargerSN,EventNumber,EventType,DownloadTime,", charge(0))
                    Assert.Equal(SYSTEM_HEADER, system(0))
                    Assert.Equal(7, charge.Length)
                    Assert.Equal("DQCM05555,1,65,2022-05-06 07.08.10,11430,14597,0,12,772,BAT1,3.0.0.0", system(1))

                    Dim back As QuiQClubDataBase = NewDatabase()
                    Assert.Equal(DataBase.AddRecordResult.Success, back.AddEventRecords(charge, QuiQClubDataBase.QuiQClubRecordType.Charge))
                    Assert.Equal(DataBase.AddRecordResult.Success, back.AddEventRecords(system, QuiQClubDataBase.QuiQClubRecordType.System))
                    Assert.Equal(db.GetAllChargeEventsSorted(), back.GetAllChargeEventsSorted())
                    Assert.Equal(db.GetAllSystemEventsSorted(), back.GetAllSystemEventsSorted())
                    Assert.Empty(driver.Messages)
                End Using
            End Sub)
    End Sub

    ''' <summary>
    ''' The Charge Event Database tab: the charge and system grids load their page with the "of N"
    ''' count, the connected charger's rows in white and each charger's latest lifetime amp-hours
    ''' marked; a header click re-sorts from the database; the combined grid shows both kinds,
    ''' each event once, highlighted the same way in both upload-time orders; the Program Events
    ''' grid loads too.
    ''' </summary>
    <Fact>
    Public Sub EventGridsShowPageCountsHighlightTheConnectedChargerAndSort()
        UseCharger(CHARGER_WITH_EVENTS)
        RunOnUiThread(
            Sub()
                Dim db As QuiQClubDataBase = NewSeededDatabase()
                ' DQCM05555 had an algorithm set (2) before its latest new battery (3).
                For Each ev As Integer() In {({2, 64}), ({3, 65})}
                    db.AddSystemEvent(New QuiQClubDataBase.SystemEventStruct With {.strChargerSN = "DQCM05555", .nEventNum = ev(0), .nEventType = ev(1),
                        .timeUpload = db.GetTimeString(UPLOAD_TIME), .nDateStamp = 11430, .nTimeStamp = 14597, .strAppVer = "3.0.0.0"})
                Next
                Dim chgr As AbstractCharger = ReceiveChargerEvents(db)
                Using form As New Form
                    Dim chargeGrid As New QCChargeGridView With {.fromField = New TextBox, .toField = New TextBox, .numlabel = New Label}
                    Dim systemGrid As New QCSystemGridView With {.fromField = New TextBox, .toField = New TextBox, .numlabel = New Label}
                    Dim allGrid As New QCGridAllView
                    Dim progGrid As New QProgGridView
                    form.Controls.AddRange(New Control() {chargeGrid, systemGrid, allGrid, progGrid})
                    form.Show()
                    chargeGrid.Init(db, chgr)
                    systemGrid.Init(db, chgr)
                    allGrid.Init(db, chgr)
                    progGrid.Init(db, chgr)

                    Assert.Equal("of      8   Charge Events", chargeGrid.numlabel.Text)
                    Assert.Equal("of      5   System Events", systemGrid.numlabel.Text)
                    ' Each event once in the combined grid
                    Assert.Equal(13, allGrid.Rows.Count)
                    Assert.Equal(1, progGrid.Rows.Count)
                    For Each grid As DataGridView In New DataGridView() {chargeGrid, systemGrid, allGrid}
                        For Each row As DataGridViewRow In grid.Rows
                            Dim expected As Color = If(CStr(row.Cells(0).Value) = "DQCM01234", Color.White, Color.Black)
                            Assert.Equal(expected, row.Cells(0).Style.ForeColor)
                        Next
                    Next
                    Dim marked As String() = chargeGrid.Rows.Cast(Of DataGridViewRow)().
                        Where(Function(r) r.Cells(QCChargeGridView.EnChargeEventHeaderName.HDCOL_TOT_AH).Style.BackColor = Color.DarkOrange).
                        Select(Function(r) CStr(r.Cells(0).Value) & "#" & CStr(r.Cells(1).Value)).OrderBy(Function(s) s).ToArray()
                    Assert.Equal({"DQCM01234#2", "DQCM05555#3", "DQCM07777#3"}, marked)

                    Dim clickEventNumber As New DataGridViewCellMouseEventArgs(QCChargeGridView.EnChargeEventHeaderName.HDCOL_EVENT_NUM, -1, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                    Dim eventNumbers As Func(Of Integer()) = Function() chargeGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells(1).Value)).ToArray()
                    CallPrivate(chargeGrid, "OnColumnHeaderMouseClick", clickEventNumber)
                    Assert.Equal({3, 3, 2, 2, 2, 1, 1, 1}, eventNumbers())
                    CallPrivate(chargeGrid, "OnColumnHeaderMouseClick", clickEventNumber)
                    Assert.Equal({1, 1, 1, 2, 2, 2, 3, 3}, eventNumbers())

                    Dim clickUploadTime As New DataGridViewCellMouseEventArgs(QCGridAllView.EnAllEventHeaderName.HDSYS_TIMEDOWNLOAD, -1, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                    Assert.Equal("DQCM07777", CStr(allGrid.Rows(0).Cells(0).Value))
                    CallPrivate(allGrid, "GridAllView_ColumnHeaderMouseClick", allGrid, clickUploadTime)
                    CallPrivate(allGrid, "GridAllView_ColumnHeaderMouseClick", allGrid, clickUploadTime)
                    Assert.Equal("DQCM01234", CStr(allGrid.Rows(0).Cells(0).Value))
                    For Each row As DataGridViewRow In allGrid.Rows
                        Assert.Equal(If(CStr(row.Cells(0).Value) = "DQCM01234", Color.White, Color.Black), row.Cells(0).Style.ForeColor)
                    Next
                End Using
            End Sub)
    End Sub

    ''' <summary>
    ''' Charger summary: a double-click on a combined-grid row opens frmChargerSummary with the
    ''' latest charge record of the row's serial number (as the Charger Summary button and the User
    ''' tab do for the connected charger), or tells "No Charge Summary to display..." when that
    ''' serial has no charge record.
    ''' </summary>
    <Fact>
    Public Sub DoubleClickShowsTheLatestChargeRecordOfTheSerialOrSaysThereIsNone()
        RunOnUiThread(
            Sub()
                Using driver As New DialogDriver, form As New Form
                    Dim db As QuiQClubDataBase = NewSeededDatabase()
                    AddChargerEvents(db, "DQCM03333", 0)
                    Dim allGrid As New QCGridAllView
                    form.Controls.Add(allGrid)
                    form.Show()
                    allGrid.Init(db, Nothing)

                    Dim shown As New List(Of String)
                    driver.OnForm(Of frmChargerSummary)(
                        Function(dlg)
                            shown.Add(dlg.lblSerialNumber.Text)
                            shown.AddRange(dlg.tlpLastCharge.Controls.Cast(Of Control)().Select(Function(c) c.Text))
                            dlg.Close()
                            Return True
                        End Function)
                    Dim rowOf As Func(Of String, Integer) = Function(sn) allGrid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = sn).Index
                    CallPrivate(allGrid, "EventCellGridContentClick", allGrid, New DataGridViewCellEventArgs(0, rowOf("DQCM05555")))
                    Assert.Equal("Charger S/N:  DQCM05555", shown(0))
                    Assert.Equal({"Event #", "3"}, shown.Skip(1).Take(2))
                    Assert.Empty(driver.Messages)

                    CallPrivate(allGrid, "EventCellGridContentClick", allGrid, New DataGridViewCellEventArgs(0, rowOf("DQCM03333")))
                    Assert.StartsWith("No Charge Summary to display.", Assert.Single(driver.Messages))
                End Using
            End Sub)
    End Sub

End Class
