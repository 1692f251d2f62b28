' A Windows Forms dialog that has the user build a set of serial numbers and then deletes, exports
' or imports database records for that set. The constructor stores a shared database object and a
' fixed mode, and every Select Case in the class branches on that mode. Load calls Init, which
' sets captions and the file box and fills the left list (inputListView) from a database. The
' arrow buttons move texts between the left list and the right list (outputListView). OK hands
' every text on the right to the database object in ProcessSettings.
Imports System.IO

Public Class SerialSelectionDlg
    ''' <summary>
    ''' The database object from the caller, used for delete, export and import, and reused by
    ''' PopulateLeftList when the requested file is the default database.
    ''' </summary>
    Private m_db As QuiQClubDataBase = Nothing
    ''' <summary>
    ''' Set once in the constructor; the mode passed to the handlers is always this value.
    ''' </summary>
    Private m_type As DelImExType = DelImExType.ImportDB
    ''' <summary>
    ''' Extensions are stored without the dot; IsCurrentPathValid prepends "." and compares the last
    ''' four characters, so "mdb" is checked as ".mdb".
    ''' </summary>
    Private m_fileExtDB As String = "mdb"
    Private m_fileExtCSV As String = "csv"
    ''' <summary>
    ''' Each filter is a description and pattern pair separated by "|", as the file dialogs require,
    ''' with an all-files pair as the second choice.
    ''' </summary>
    Private m_dbFilter As String = "Microsoft Access Database files (*.mdb)|*.mdb|All files|*.*"
    Private m_csvFilter As String = "Comma-Separated-Value files (*.csv)|*.csv|All files|*.*"


    Public Enum DelImExType
        ImportDB = 0
        ExportDB = 1
        DeleteDB = 2
        SaveCSV = 3
    End Enum

    ''' <summary>
    ''' Controls are built first so that Load and Init can assume they exist; the stored mode then
    ''' drives all later behaviour.
    ''' </summary>
    Public Sub New(ByRef db As QuiQClubDataBase, ByVal type As DelImExType)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_db = db
        m_type = type
    End Sub

    Private Sub SerialSelectionDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
    End Sub

    ''' <summary>
    ''' On success the dialog returns OK and closes; on failure it shows a message and stays open so
    ''' the user can change the file or list. The cursor is restored on both paths.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        If ProcessSettings(m_type) Then
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        Else
            MsgBox("Error in processing.", MsgBoxStyle.Exclamation, "Error")
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub btnFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFile.Click
        UserNavigation(m_type)
    End Sub


    ''' <summary>
    ''' Fires on typing, on dialog selection and on every assignment in Init, so each of those runs
    ''' the mode's checks.
    ''' </summary>
    Private Sub edtFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles edtFileName.TextChanged
        UpdateEditTextChange(m_type)
    End Sub

    Private Sub btnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRight.Click
        MoveSelectedToRight(m_type)
    End Sub

    Private Sub btnLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeft.Click
        MoveSelectedToLeft(m_type)
    End Sub

    ''' <summary>
    ''' Returns False whenever the database call reports failure or anything throws, because
    ''' exceptions are only traced. In delete mode the whole right list, not only the selected rows,
    ''' is sent to ClearFromDB.
    ''' </summary>
    Private Function ProcessSettings(ByVal type As DelImExType) As Boolean
        Dim blnSuccess As Boolean = False

        Try
            Dim lstSn As List(Of String) = Nothing
            Select Case type
                Case DelImExType.DeleteDB
                    lstSn = New List(Of String)
                    For Each itm As ListViewItem In outputListView.Items
                        Dim strSN As String = itm.Text
                        lstSn.Add(strSN)
                    Next
                    blnSuccess = m_db.ClearFromDB(lstSn)
                Case DelImExType.ExportDB
                    ' Create a new database...delete if exists
                    Dim strFileCopy As String = edtFileName.Text
                    ' The target is removed first so WriteToFileDB starts from a new file rather
                    ' than one that already exists.
                    DeleteIfExists(strFileCopy)

                    lstSn = GetListOfSN()
                    blnSuccess = m_db.WriteToFileDB(strFileCopy, lstSn)
                Case DelImExType.ImportDB
                    Dim strFileToGet As String = edtFileName.Text
                    lstSn = GetListOfSN()
                    blnSuccess = m_db.GetRecords(strFileToGet, lstSn)
                Case DelImExType.SaveCSV
                    Dim strFileCSV As String = edtFileName.Text
                    DeleteIfExists(strFileCSV)
            End Select

        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

        Return blnSuccess
    End Function

    ''' <summary>
    ''' Collects the text of every item in the right list in display order; an empty right list
    ''' gives an empty list, not Nothing.
    ''' </summary>
    Private Function GetListOfSN() As List(Of String)
        Dim lstStr As New List(Of String)
        For Each itm As ListViewItem In outputListView.Items
            Dim strSN As String = itm.Text
            lstStr.Add(strSN)
        Next
        Return lstStr
    End Function

    ''' <summary>
    ''' Errors such as a locked file are only traced, so the caller carries on and its later write
    ''' meets the file that is still there.
    ''' </summary>
    Private Sub DeleteIfExists(ByVal strFileName As String)
        Try
            If FileIO.FileSystem.FileExists(strFileName) Then
                FileIO.FileSystem.DeleteFile(strFileName)
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Needs more than four characters and a matching lowercase ending. For example
    ''' "C:\data\run.MDB" ends in ".mdb", so it gives strFileName "run.MDB" and strDir "C:\data".
    ''' ".mdb" alone (length 4) fails. On failure both ByRef outputs keep the values the caller
    ''' passed in.
    ''' </summary>
    Private Function IsCurrentPathValid(ByVal strPath As String, ByVal strExt As String, ByRef strFileName As String, _
        ByRef strDir As String) As Boolean
        Dim blnValid As Boolean = False

        If strPath.Length > 4 Then
            Dim strFileExt As String = Microsoft.VisualBasic.Right(strPath, 4).ToLower
            If strFileExt = "." & strExt Then
                Try
                    strFileName = Path.GetFileName(strPath)
                    strDir = Path.GetDirectoryName(strPath)
                    blnValid = True
                Catch ex As Exception
                    Trace.WriteLine(ex.Message)
                End Try
            End If
        End If

        Return blnValid
    End Function

    ''' <summary>
    ''' Picks the extension, filter and time-stamped default name by mode. If the box does not
    ''' already hold a path with that extension, the dialog opens in the startup folder on the
    ''' default name.
    ''' </summary>
    Private Sub SaveNavigate(ByVal type As DelImExType)
        ' what type did we come in at?
        Dim strType As String = ""
        Dim strFilter As String = ""
        Dim strDefaultName As String = ""

        ' Only ExportDB and SaveCSV reach here. Any other mode would leave strType empty, so the
        ' path test would compare against "." and fall back to the defaults.
        If type = DelImExType.ExportDB Then
            strType = m_fileExtDB
            strFilter = m_dbFilter
            strDefaultName = Path.GetFileName(CreateDefaultDatabaseName)
        ElseIf type = DelImExType.SaveCSV Then
            strType = m_fileExtCSV
            strFilter = m_csvFilter
            strDefaultName = Path.GetFileName(CreateDefaultCSVName)
        End If

        Dim strSaveFileName As String = ""
        Dim strSaveDir As String = ""
        Dim strPath As String = edtFileName.Text.Trim
        If Not IsCurrentPathValid(strPath, strType, strSaveFileName, strSaveDir) Then
            ' just say, defaults...
            strSaveDir = Application.StartupPath
            strSaveFileName = strDefaultName
        End If

        Dim sfDlg As New SaveFileDialog()
        With sfDlg
            .FileName = strSaveFileName
            .Filter = strFilter
            .InitialDirectory = strSaveDir
        End With

        ' save file...
        Dim dr As System.Windows.Forms.DialogResult = sfDlg.ShowDialog

        If dr = Windows.Forms.DialogResult.OK Then
            ' Writing the chosen path into the box raises TextChanged, so the default-database
            ' check in UpdateEditTextChange runs on it.
            edtFileName.Text = sfDlg.FileName
        End If
    End Sub

    ''' <summary>
    ''' Always uses the database extension and filter. A valid path in the box only sets the
    ''' starting folder, because the file name is reset to empty.
    ''' </summary>
    Private Sub OpenNavigate()
        Dim strOpenFileName As String = ""
        Dim strOpenDir As String = ""
        Dim strPath As String = edtFileName.Text.Trim
        If Not IsCurrentPathValid(strPath, m_fileExtDB, strOpenFileName, strOpenDir) Then
            strOpenDir = Application.StartupPath
        End If

        Dim ofDlg As New OpenFileDialog
        With ofDlg
            .FileName = ""
            .InitialDirectory = strOpenDir
            .Filter = m_dbFilter
        End With

        Dim dr As System.Windows.Forms.DialogResult = ofDlg.ShowDialog

        ' CheckFileExists is the dialog's option flag rather than a test of the chosen file; while
        ' it is set, the dialog itself rejects names that do not exist.
        If dr = Windows.Forms.DialogResult.OK AndAlso ofDlg.CheckFileExists Then
            edtFileName.Text = ofDlg.FileName
        End If
    End Sub

    ''' <summary>
    ''' Delete mode works on the live database only, so the file button does nothing there.
    ''' </summary>
    Private Sub UserNavigation(ByVal type As DelImExType)
        Select Case type
            Case DelImExType.DeleteDB
                ' nothing?
            Case DelImExType.ExportDB
                SaveNavigate(DelImExType.ExportDB)
            Case DelImExType.ImportDB
                OpenNavigate()
            Case DelImExType.SaveCSV
                SaveNavigate(DelImExType.SaveCSV)
        End Select
    End Sub

    ''' <summary>
    ''' Only ExportDB and ImportDB callers reach this. A mode with no case would show an empty
    ''' message and title.
    ''' </summary>
    Private Sub WarnUserCurrentDatabase(ByVal type As DelImExType)
        Dim strMsg As String = ""
        Dim strTitle As String = ""
        Select Case type
            Case DelImExType.ExportDB
                strMsg = "You cannot select the default database as your target database file to write."
                strTitle = "CANNOT OVERWRITE DEFAULT DATABASE"
            Case DelImExType.ImportDB
                strMsg = "You cannot import *from* the default database (because that is what is being written)."
                strTitle = "CANNOT IMPORT FROM DEFAULT DATABASE"
            Case DelImExType.SaveCSV
                strMsg = "You cannot overwrite the default database with the CSV file."
                strTitle = "CANNOT OVERWRITE DEFAULT DATABASE WITH CSV FILE"
        End Select
        MsgBox(strMsg, MsgBoxStyle.Exclamation, strTitle)
    End Sub

    ''' <summary>
    ''' The comparison with QuiQClubDataBase.GetFileName is textual, trimmed and case-insensitive.
    ''' </summary>
    Private Sub UpdateEditTextChange(ByVal type As DelImExType)
        Select Case m_type
            Case DelImExType.DeleteDB
                ' nothing? nothing to be done here...
            Case DelImExType.ExportDB
                ' user *typed* in a name?  Is it OK to overwrite?
                Dim strEdit As String = edtFileName.Text
                If strEdit.ToLower.Trim = QuiQClubDataBase.GetFileName.ToLower.Trim Then
                    ' this is the current database file...
                    ' don't let the user do this.
                    WarnUserCurrentDatabase(type)
                    ' Clearing the box raises TextChanged again with "", which matches nothing, so
                    ' the check does not repeat.
                    edtFileName.Text = ""
                End If
            Case DelImExType.ImportDB
                ' user *may* have selected an existing database...get expanded S/N's
                Dim strEdit As String = edtFileName.Text
                If strEdit.ToLower.Trim = QuiQClubDataBase.GetFileName.ToLower.Trim Then
                    ' this is the current database file...
                    ' don't let the user IMPORT this...otherwise great merry mess...
                    WarnUserCurrentDatabase(type)
                    edtFileName.Text = ""
                Else
                    ' is it a valid database file...?
                    If FileIO.FileSystem.FileExists(strEdit) Then
                        Try
                            PopulateLeftList(strEdit)
                        Catch ex As Exception
                            Trace.WriteLine(ex.Message)
                        End Try
                    End If
                End If
            Case DelImExType.SaveCSV
                ' nothing? nothing to be done here...
        End Select
    End Sub

    ''' <summary>
    ''' In delete mode the left list lost these items when they moved right, so they are put back.
    ''' In the other modes the left list never lost them, so they are only dropped from the right.
    ''' </summary>
    Private Sub MoveSelectedToLeft(ByVal type As DelImExType)
        Dim lstFromRightView As List(Of String) = GetRightSelected()
        Select Case m_type
            Case DelImExType.DeleteDB
                ' means back into available for deletion
                AddToLeft(lstFromRightView)
                DeleteFromRight(lstFromRightView)
            Case Else
                ' just want to delete NOTHING is added in this case...
                DeleteFromRight(lstFromRightView)
        End Select

        Refresh()
    End Sub

    ''' <summary>
    ''' Returns texts in SelectedIndices order. If reading an item throws, the items gathered so far
    ''' are still returned.
    ''' </summary>
    Private Overloads Function GetSelectedStrings(ByRef lvList As ListView) As List(Of String)
        Dim lstSelectedItems As New List(Of String)
        Try
            For Each intCurrIndex As Integer In lvList.SelectedIndices
                Dim strItem As String = lvList.Items.Item(intCurrIndex).Text
                lstSelectedItems.Add(strItem)
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try
        Return lstSelectedItems
    End Function

    Private Function GetRightSelected() As List(Of String)
        Return GetSelectedStrings(outputListView)
    End Function

    Private Function GetLeftSelected() As List(Of String)
        Return GetSelectedStrings(inputListView)
    End Function

    ''' <summary>
    ''' Duplicates are skipped by AddItem, so moving the same serial number right twice leaves one
    ''' entry.
    ''' </summary>
    Private Sub AddToRight(ByRef inpList As List(Of String))
        For Each itm As String In inpList
            Trace.WriteLine("Adding " & itm)
            AddItem(itm, outputListView)
        Next
    End Sub

    Private Sub AddToLeft(ByRef inpList As List(Of String))
        For Each itm As String In inpList
            AddItem(itm, inputListView)
        Next
    End Sub

    ''' <summary>
    ''' Duplicate test ignores case and surrounding spaces, so " ab1" matches "AB1", but a new entry
    ''' is added exactly as given, untrimmed. The form repaints once per item.
    ''' </summary>
    Private Overloads Sub AddItem(ByVal strSN As String, ByRef lvList As ListView)
        Dim blnFound As Boolean = False
        For Each lviSn As ListViewItem In lvList.Items
            If lviSn.Text.ToLower.Trim = strSN.ToLower.Trim Then
                blnFound = True
                Exit For
            End If
        Next

        If Not blnFound Then
            lvList.Items.Add(strSN)
        End If
        Refresh()
    End Sub

    ''' <summary>
    ''' Matches are exact and case-sensitive, and only the first equal item is removed for each
    ''' input string.
    ''' </summary>
    Private Overloads Sub DeleteFromListView(ByVal inpList As List(Of String), ByRef lvList As ListView)
        For Each itm As String In inpList
            Try
                Dim intCurr As Integer
                Dim strCurr As String

                For intCurr = 0 To lvList.Items.Count - 1
                    strCurr = lvList.Items(intCurr).Text
                    If (strCurr = itm) Then
                        ' The loop bound was fixed when the loop began, so continuing after
                        ' RemoveAt would read past the end. For example, with 3 items and index 0
                        ' removed, reading index 2 would throw; Exit For prevents that.
                        lvList.Items.RemoveAt(intCurr)
                        Exit For
                    End If
                Next
            Catch ex As Exception
                Trace.WriteLine(ex.Message)
            End Try
        Next

        ' show updates
        Refresh()

    End Sub

    Private Overloads Sub DeleteFromRight(ByVal inpList As List(Of String))
        DeleteFromListView(inpList, outputListView)
    End Sub

    Private Overloads Sub DeleteFromLeft(ByVal inpList As List(Of String))
        DeleteFromListView(inpList, inputListView)
    End Sub

    ''' <summary>
    ''' Outside delete mode the items stay on the left so the left list keeps showing the source's
    ''' full contents; AddItem keeps the right list free of repeats.
    ''' </summary>
    Private Sub MoveSelectedToRight(ByVal type As DelImExType)
        Dim lstFromLeftView As List(Of String) = GetLeftSelected()
        Select Case m_type
            Case DelImExType.DeleteDB
                AddToRight(lstFromLeftView)
                DeleteFromLeft(lstFromLeftView)
            Case Else
                ' just want to add NOTHING is added to left listview in this case...
                AddToRight(lstFromLeftView)
        End Select
        Refresh()
    End Sub


#Region "Set Title Bars and which fields are visibile"
    Private Sub SetTitle(ByVal type As DelImExType)
        Dim strTitle As String = ""
        Select Case type
            Case DelImExType.DeleteDB
                strTitle = "Delete Records from the Database for Selected Serial Numbers"
            Case DelImExType.ExportDB
                strTitle = "Export Records from the Database for Selected Serial Numbers"
            Case DelImExType.ImportDB
                strTitle = "Import Records into the Database for Selected Serial Numbers"
            Case DelImExType.SaveCSV
                strTitle = "Save Records as CSV file from the Database for Selected Serial Numbers"
            Case Else
                strTitle = "UNKNOWN"
        End Select
        Text = strTitle
    End Sub

    ''' <summary>
    ''' Order matters: SetGroupListInfo puts a new time-stamped database name in the box in every
    ''' mode, and the final assignment below replaces it. The box ends with the live database name
    ''' for delete, a fresh name for export, and "" for import and CSV.
    ''' </summary>
    Private Sub Init()
        ClearAllLists()

        SetTitle(m_type)
        SetFileSelection(m_type)
        SetGroupListInfo(m_type)

        ' initial population of left side of list...
        Dim strDefaultName As String = ""
        Select Case m_type
            Case DelImExType.DeleteDB
                strDefaultName = QuiQClubDataBase.GetFileName
                ' Delete mode lists the serial numbers from the live database; its file box stays
                ' hidden because SetFileSelection hid the group.
                PopulateLeftList(strDefaultName)
            Case DelImExType.ExportDB
                strDefaultName = CreateDefaultDatabaseName()
                ' Export lists the live database's serial numbers, while the box proposes a new
                ' file to write them to.
                PopulateLeftList(QuiQClubDataBase.GetFileName)
            Case DelImExType.ImportDB
                ' let user select, and then fill the left list based on the selected name file
                ' select to choose for now is blank...
            Case DelImExType.SaveCSV
        End Select
        edtFileName.Text = strDefaultName
    End Sub

    ''' <summary>
    ''' Builds "&lt;startup folder&gt;\&lt;time string&gt;.csv". Two calls that get the same time
    ''' string return the same name.
    ''' </summary>
    Private Function CreateDefaultCSVName() As String
        Dim dt As DateTime = DateTime.Now
        Dim strTime As String = TorvaNo.Utilities.CreateTimeString(dt)
        Return Application.StartupPath & "\" & strTime & "." & m_fileExtCSV
    End Function

    Private Function CreateDefaultDatabaseName() As String
        Dim dt As DateTime = DateTime.Now
        Dim strTime As String = TorvaNo.Utilities.CreateTimeString(dt)
        Return Application.StartupPath & "\" & strTime & "." & m_fileExtDB
    End Function

    ''' <summary>
    ''' Sets the file group's captions and a default file name per mode; Init later overwrites the
    ''' file name.
    ''' </summary>
    Private Sub SetFileSelection(ByVal type As DelImExType)
        Select Case type
            Case DelImExType.DeleteDB
                ' nothing different really...
                gbDatabaseSel.Visible = False
            Case DelImExType.ExportDB
                gbDatabaseSel.Text = "Database Filename to Save"
                lblFileInstructions.Text = "Create a filename of the database to save the records"
                btnFile.Text = "&Save Database..."
                edtFileName.Text = CreateDefaultDatabaseName()
            Case DelImExType.ImportDB
                gbDatabaseSel.Text = "Database Filename from which to Import"
                lblFileInstructions.Text = "Open an exist database from which to import records"
                btnFile.Text = "&Open Database..."
                edtFileName.Text = ""
            Case DelImExType.SaveCSV
                gbDatabaseSel.Text = "CSV Filename to Save"
                lblFileInstructions.Text = "Create a CSV filename to save the records"
                btnFile.Text = "Save &CSV..."
                edtFileName.Text = CreateDefaultCSVName()
        End Select
    End Sub

    ''' <summary>
    ''' Sets the list captions per mode. The file name written here is also replaced by Init's final
    ''' assignment.
    ''' </summary>
    Private Sub SetGroupListInfo(ByVal type As DelImExType)
        Select Case type
            Case DelImExType.DeleteDB
                gbList.Text = "Select Records to Delete"
                lblListInstructions.Text = "Select charger serial numbers and move them to the right to delete"
                lblLeftList.Text = "Serial Numbers in Database"
                lblRightList.Text = "Serial Numbers to Delete"
                edtFileName.Text = CreateDefaultDatabaseName()
            Case DelImExType.ExportDB
                gbList.Text = "Select Records to Export"
                lblListInstructions.Text = "Select charger serial numbers and move them to the right to export"
                lblLeftList.Text = "Serial Numbers in Database"
                lblRightList.Text = "Serial Numbers to Export"
                edtFileName.Text = CreateDefaultDatabaseName()
            Case DelImExType.ImportDB
                gbList.Text = "Select Records to Import"
                lblListInstructions.Text = "Select charger serial numbers and move them to the right to import"
                lblLeftList.Text = "Serial Numbers in Selected Database"
                lblRightList.Text = "Serial Numbers to Import"
                edtFileName.Text = CreateDefaultDatabaseName()
            Case DelImExType.SaveCSV
                gbList.Text = "Select Records to Save"
                lblListInstructions.Text = "Select charger serial numbers and move them to the right to save"
                lblLeftList.Text = "Serial Numbers in Database"
                lblRightList.Text = "Serial Numbers to write to CSV"
                edtFileName.Text = CreateDefaultDatabaseName()
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' ListView.Clear removes columns as well as items, leaving both lists empty before they are
    ''' filled.
    ''' </summary>
    Private Sub ClearAllLists()
        inputListView.Clear()
        outputListView.Clear()
    End Sub

    ''' <summary>
    ''' Reuses the shared database when the name matches the default database, so that file is not
    ''' opened twice. Any other file gets its own QuiQClubDataBase built with a new
    ''' BackgroundWorker.
    ''' </summary>
    Private Sub PopulateLeftList(ByVal strFile As String)
        Dim db As QuiQClubDataBase = Nothing
        Dim bgwLoadDB As New System.ComponentModel.BackgroundWorker

        If strFile.ToLower.Trim = QuiQClubDataBase.GetFileName.ToLower.Trim Then
            db = m_db
        Else
            db = New QuiQClubDataBase(strFile, bgwLoadDB)
        End If

        Try
            inputListView.Clear()
            Dim blnHasLoadedAllRecords As Boolean = False
            Dim lstRet As List(Of String) = db.ReadAllChargerSN(blnHasLoadedAllRecords)
            Dim intCurr As Integer
            For intCurr = 0 To lstRet.Count - 1
                ' need to skip values that start with string "CHARGER"
                Dim strToParse As String = lstRet.Item(intCurr)
                ' InStr is 1-based and returns 0 when not found, so any serial containing
                ' "charger" anywhere, in any case, is skipped, not only those starting with it.
                If InStr(strToParse.ToLower, "charger") > 0 Then
                    Continue For
                ElseIf strToParse.Trim = "" Then
                    Continue For
                Else
                    Trace.WriteLine("SN to put in list: " & strToParse)
                    inputListView.Items.Add(strToParse)
                End If
            Next

        Catch ex As Exception
            ' A failure while reading leaves the left list empty or partly filled, with only a
            ' trace message.
            Trace.WriteLine(ex.Message)
        End Try
    End Sub
End Class
