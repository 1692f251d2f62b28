Imports System.ComponentModel
Imports System.IO

''' <summary>
''' Saves the local database's charge and/or system events as CSV, one table per file, in the
''' layout DataBase.AddRow reads back (QuiQClubDataBase.AddEventRecords): a header line of the
''' table's column names, then one comma-separated record per line, DownloadTime written as
''' yyyy-MM-dd HH.mm.ss. Records come sorted by serial number, download time and event number.
''' </summary>
Public Class GenerateCSVDlg
    Private m_db As QuiQClubDataBase = Nothing
    Private m_fileExtCSV As String = "csv"
    Private m_csvFilter As String = "Comma-Separated-Value files (*.csv)|*.csv|All files|*.*"

    ''' <summary>
    ''' The export runs on the UI thread while the modal dialog waits, not on bgw: the main form's
    ''' status handling reads the same database connection on the UI thread, and a worker thread
    ''' would share that connection with it. The menu that opens the dialog is hidden in User
    ''' mode, and Technician and Developer save the same tables, so operatorMode changes nothing.
    ''' </summary>
    Public Sub New(ByVal db As QuiQClubDataBase, ByVal operatorMode As PassEncryption.StartupMode, ByVal bgw As BackgroundWorker)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        m_db = db
        edtFileName.Text = CreateDefaultCSVName()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' A failure keeps the dialog open for another try.
        If SaveCSV(edtFileName.Text.Trim) Then
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        Else
            MsgBox("Error in processing.", MsgBoxStyle.Exclamation, "Error")
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub btnFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFile.Click
        Dim sfDlg As New SaveFileDialog()
        With sfDlg
            .Filter = m_csvFilter
            .DefaultExt = m_fileExtCSV
            ' A path that Path cannot take apart opens the dialog in the program folder with a
            ' fresh time-based name.
            Try
                .FileName = Path.GetFileName(edtFileName.Text.Trim)
                .InitialDirectory = Path.GetDirectoryName(edtFileName.Text.Trim)
            Catch ex As Exception
                Trace.WriteLine(ex.Message)
                .FileName = Path.GetFileName(CreateDefaultCSVName())
                .InitialDirectory = Application.StartupPath
            End Try
        End With

        If sfDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            edtFileName.Text = sfDlg.FileName
        End If
    End Sub

    Private Sub UpdateSaveButton(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkChargeEvents.CheckedChanged, chkSystemEvents.CheckedChanged, edtFileName.TextChanged
        btnSave.Enabled = (chkChargeEvents.Checked OrElse chkSystemEvents.Checked) AndAlso edtFileName.Text.Trim <> ""
    End Sub

    ''' <summary>
    ''' With one kind chosen it goes to strFileName. With both, each goes to its own file, the
    ''' name with "-Charge" or "-System" before the extension, because AddEventRecords reads one
    ''' table per call. Existing files are overwritten.
    ''' </summary>
    Private Function SaveCSV(ByVal strFileName As String) As Boolean
        Dim blnSuccess As Boolean = False
        Dim bBoth As Boolean = chkChargeEvents.Checked AndAlso chkSystemEvents.Checked

        Try
            If chkChargeEvents.Checked Then
                WriteTable(strFileName, QuiQClubDataBase.QuiQClubRecordType.Charge, bBoth)
            End If
            If chkSystemEvents.Checked Then
                WriteTable(strFileName, QuiQClubDataBase.QuiQClubRecordType.System, bBoth)
            End If
            blnSuccess = True
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

        Return blnSuccess
    End Function

    ''' <summary>
    ''' The lines are those of DataBase.ReadAllRecords: the column names first (only when the table
    ''' has records; an empty table gives a single empty line), and DownloadTime as the current
    ''' culture prints a date, which is turned back into GetTimeString's form here.
    ''' </summary>
    Private Sub WriteTable(ByVal strFileName As String, ByVal rType As QuiQClubDataBase.QuiQClubRecordType, ByVal bSuffix As Boolean)
        Dim arrLines() As String
        If rType = QuiQClubDataBase.QuiQClubRecordType.Charge Then
            arrLines = m_db.GetAllChargeEventsSorted()
        Else
            arrLines = m_db.GetAllSystemEventsSorted()
        End If

        Dim nTimeCol As Integer = Array.IndexOf(arrLines(0).Split(","c), "DownloadTime")
        For i As Integer = 1 To arrLines.Length - 1
            Dim vals() As String = arrLines(i).Split(","c)
            Dim dt As DateTime
            If QuiQClubDataBase.ExtractTime(dt, vals(nTimeCol)) Then
                vals(nTimeCol) = m_db.GetTimeString(dt)
                arrLines(i) = String.Join(",", vals)
            End If
        Next

        If bSuffix Then
            strFileName = Path.ChangeExtension(strFileName, Nothing) & "-" & rType.ToString() & Path.GetExtension(strFileName)
        End If
        File.WriteAllLines(strFileName, arrLines)
    End Sub

    Private Function CreateDefaultCSVName() As String
        Dim dt As DateTime = DateTime.Now
        Dim strTime As String = TorvaNo.Utilities.CreateTimeString(dt)
        ' The name is built from the current time in the program folder, as SerialSelectionDlg
        ' does.
        Return Application.StartupPath & "\" & strTime & "." & m_fileExtCSV
    End Function

End Class
