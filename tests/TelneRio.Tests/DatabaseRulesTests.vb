Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Threading

''' <summary>
''' The rules the database jobs rest on: duplicate detection, dates read back from the database,
''' the grids' paging limits and the refusal of the default database.
''' </summary>
Public Class DatabaseRulesTests

    Public Sub New()
        Prepare()
    End Sub

    ''' <summary>
    ''' AddRow skips the header, refuses a row of the wrong width and, through RowExists, finds a
    ''' row already stored when every column matches, with text compared without case as Jet does
    ''' and the date given either as the CSV writes it or as the database gives it back.
    ''' </summary>
    <Fact>
    Public Sub AddRowFindsRowsAlreadyStoredOverEveryColumn()
        Dim db As QuiQClubDataBase = NewDatabase()
        Dim rows As String() = {SYSTEM_HEADER,
                                "DQCM07777,1,65,2022-05-06 07.08.10,11430,14597,0,12,772,BAT1,3.0.0.0",
                                "DQCM07777,2,65,2022-06-01 00.00.00,11430,14597,3,12,772,BAT2,3.0.0.0"}
        Dim sys As QuiQClubDataBase.QuiQClubRecordType = QuiQClubDataBase.QuiQClubRecordType.System
        Assert.Equal(DataBase.AddRecordResult.Success, db.AddEventRecords(rows, sys))
        Assert.Equal(DataBase.AddRecordResult.DuplicateRecordFound, db.AddEventRecords(rows, sys))
        Assert.Equal(DataBase.AddRecordResult.DuplicateRecordFound, db.AddEventRecords(db.ReadAllEventRecords(sys), sys))
        Assert.Equal(DataBase.AddRecordResult.DuplicateRecordFound, db.AddEventRecords({rows(1).ToLower()}, sys))
        Assert.Equal(DataBase.AddRecordResult.Success, db.AddEventRecords({rows(1).Replace("BAT1", "BAT9")}, sys))
        Assert.Equal(DataBase.AddRecordResult.Failed, db.AddEventRecords({"DQCM07777,3,65"}, sys))
        Assert.Equal(3, Records(db, sys).Length)
    End Sub

    ''' <summary>
    ''' In a day-month-year culture the DownloadTime text the database gives back ("06.05.2022
    ''' 07:08:10", a midnight time as the date alone) keeps its day and month when written to
    ''' another file (Export/Import Charger Records), and ExtractTime reads it back to the same
    ''' date; text that is no date leaves the date as it was.
    ''' </summary>
    <Fact>
    Public Sub DatesReadBackInADayMonthYearCultureKeepTheirDayAndMonth()
        Dim before As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Dim db As QuiQClubDataBase = NewDatabase()
            db.AddEventRecords({"DQCM07777,1,65,2022-05-06 07.08.10,11430,14597,0,12,772,BAT1,3.0.0.0",
                                "DQCM07777,2,65,2022-06-01 00.00.00,11430,14597,3,12,772,BAT2,3.0.0.0"}, QuiQClubDataBase.QuiQClubRecordType.System)
            Dim target As String = Path.Combine(NewFolder("db"), "copy.mdb")
            Assert.True(db.WriteToFileDB(target, New List(Of String) From {"DQCM07777"}))

            Dim copy As New QuiQClubDataBase(target, New BackgroundWorker)
            Dim times As String() = copy.GetSNSystemEvents("DQCM07777").Select(Function(e) e.timeUpload).ToArray()
            Assert.Equal({"06.05.2022 07:08:10", "01.06.2022"}, times)
            Dim dt As DateTime
            Assert.True(QuiQClubDataBase.ExtractTime(dt, times(0)))
            Assert.Equal(New DateTime(2022, 5, 6, 7, 8, 10), dt)
            Assert.True(QuiQClubDataBase.ExtractTime(dt, times(1)))
            Assert.Equal(New DateTime(2022, 6, 1), dt)
            Assert.False(QuiQClubDataBase.ExtractTime(dt, "BAT1"))
            Assert.Equal(New DateTime(2022, 6, 1), dt)
        Finally
            Thread.CurrentThread.CurrentCulture = before
        End Try
    End Sub

    ''' <summary>
    ''' Paging (From/To and Enter): a From that is no number becomes 1, a To that is missing or
    ''' below From becomes From + 30, the page holds rows From to To, and "of N" counts them all.
    ''' </summary>
    <Fact>
    Public Sub GridPagesKeepFromAtLeastOneAndToNotBelowFrom()
        RunOnUiThread(
            Sub()
                Dim db As QuiQClubDataBase = NewDatabase()
                AddChargerEvents(db, "DQCM07777", 5)
                AddChargerEvents(db, "DQCM05555", 0)
                Dim chargeGrid As New QCChargeGridView With {.fromField = New TextBox With {.Text = "x"}, .toField = New TextBox, .numlabel = New Label}
                Dim systemGrid As New QCSystemGridView With {.fromField = New TextBox With {.Text = "2"}, .toField = New TextBox With {.Text = "1"}, .numlabel = New Label}
                chargeGrid.Init(db, Nothing)
                systemGrid.Init(db, Nothing)
                Assert.Equal({"1", "31", "5"}, {chargeGrid.fromField.Text, chargeGrid.toField.Text, CStr(chargeGrid.Rows.Count)})
                Assert.Equal("of      5   Charge Events", chargeGrid.numlabel.Text)
                Assert.Equal({"2", "32", "1"}, {systemGrid.fromField.Text, systemGrid.toField.Text, CStr(systemGrid.Rows.Count)})
                Assert.Equal("of      2   System Events", systemGrid.numlabel.Text)

                chargeGrid.fromField.Text = "2"
                chargeGrid.toField.Text = "3"
                chargeGrid.ClearAll()
                chargeGrid.Display()
                Assert.Equal({4, 3}, chargeGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells(1).Value)))
            End Sub)
    End Sub

    ''' <summary>
    ''' SerialSelectionDlg refuses the default database (named in any case) as the target of an
    ''' export and as the source of an import: it says so and empties the file name.
    ''' </summary>
    <Fact>
    Public Sub SerialSelectionRefusesTheDefaultDatabaseAsExportTargetAndImportSource()
        RunOnUiThread(
            Sub()
                Using driver As New DialogDriver
                    Dim db As QuiQClubDataBase = NewSeededDatabase()
                    Dim fileNames As New List(Of String)
                    For Each mode As SerialSelectionDlg.DelImExType In {SerialSelectionDlg.DelImExType.ExportDB, SerialSelectionDlg.DelImExType.ImportDB}
                        driver.OnForm(Of SerialSelectionDlg)(
                            Function(dlg)
                                dlg.BeginInvoke(New Action(
                                    Sub()
                                        dlg.edtFileName.Text = QuiQClubDataBase.GetFileName().ToUpper()
                                        fileNames.Add(dlg.edtFileName.Text)
                                        dlg.btnCancel.PerformClick()
                                    End Sub))
                                Return True
                            End Function)
                        Assert.Equal(DialogResult.Cancel, New SerialSelectionDlg(db, mode).ShowDialog())
                    Next
                    Assert.Equal({"", ""}, fileNames)
                    Assert.Equal({"You cannot select the default database as your target database file to write.",
                                  "You cannot import *from* the default database (because that is what is being written)."}, driver.Messages)
                End Using
            End Sub)
    End Sub

End Class
