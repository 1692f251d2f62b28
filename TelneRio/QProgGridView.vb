' Shows program events in a twelve-column grid. Init stores the database and charger in shared
' fields, stops users adding or deleting rows, clears the grid, loads every program event, builds
' the columns and then calls Display. Display appends one row per event, built by
' CreateProgramRow, which fills each slot by its enum index and formats the algorithm version and
' the event code. The event list, database and charger are Shared, so all instances show the last
' loaded data. No sorting or paging is applied, so events appear in the order the database returns
' them.
Imports System.Text
Imports TorvaNo.QuiqUtilities
Imports TorvaNo.Communications
Imports TelneRio.QuiQClubDataBase

''' <summary>
''' Class for the onscreen presentation of QuiQCharge program Events
''' </summary>
<CLSCompliant(False)>
Public Class QProgGridView

    Protected m_nSortColumn As Integer = -1
    Public Delegate Sub RefreshCallBack()
    Public Const FIELD_NOTAPPLICABLE = "-"
    ''' <summary>
    ''' Must equal the twelve members of EnProgEventHeaderName, because it sizes both the columns
    ''' and each row array.
    ''' </summary>
    Public Const NumProgEventColumns As Integer = 12

    ''' <summary>
    ''' Shared by all instances and replaced by every GetFromDB call.
    ''' </summary>
    Protected Shared m_listProgramEvents As List(Of ProgramEventStruct)
    Protected Shared m_db As QuiQClubDataBase = Nothing
    Protected Shared m_charger As AbstractCharger = Nothing

    ' Enum numbers for columns in ProgramEvent DataGridView.
    Public Enum EnProgEventHeaderName
        HDCOL_CHRG_SN = 0
        HDCOL_PROGEVENT_NUM
        HDCOL_PROGEVENT_TYPE
        HDCOL_CHGEVENT_NUM
        HDCOL_ALG_IDVER
        HDCOL_TIMEDOWNLOAD
        HDCOL_PARSERVER
        HDCOL_CHGDURATION
        HDCOL_ALGSTATE
        HDCOL_PROGEVENTCODE
        HDCOL_PROGEVENTSTR
        HDCOL_COUNTER
    End Enum


    ' Sets up the DataGridView.
    Public Sub Init(ByRef db As QuiQClubDataBase, ByRef charger As AbstractCharger)
        m_db = db
        m_charger = charger
        AllowUserToAddRows = False
        AllowUserToDeleteRows = False
        ' SetupDataGridView must come before Display so that the twelve columns exist when the
        ' twelve-value rows are added.
        ClearAll()
        GetFromDB()
        SetupDataGridView()
        Display()
    End Sub

    Public Sub ClearAll()
        Rows.Clear()
    End Sub

    ' Sets up the Program Events DataGridView.
    Public Sub SetupDataGridView()
        ' Setting ColumnCount creates the columns that LoadHeaders then names by enum index.
        ColumnCount = NumProgEventColumns
        With ColumnHeadersDefaultCellStyle
            .BackColor = Color.DarkOrange
            .ForeColor = Color.White
            .Font = New Font(Font, FontStyle.Bold)
        End With

        With Me
            .Name = "ProgramDataGridView"
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .CellBorderStyle = DataGridViewCellBorderStyle.Single
            .GridColor = Color.Black
            .RowHeadersVisible = False
            LoadHeaders()
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .Dock = DockStyle.Fill
        End With
    End Sub

    ''' <summary>
    ''' Each column's Name comes from the localized string whose key matches the enum member's name.
    ''' </summary>
    Public Sub LoadHeaders()
        Dim ls As New LangString
        With Me
            .Columns(EnProgEventHeaderName.HDCOL_CHRG_SN).Name = ls.GetString("HDCOL_CHRG_SN")
            .Columns(EnProgEventHeaderName.HDCOL_PROGEVENT_NUM).Name = ls.GetString("HDCOL_PROGEVENT_NUM")
            .Columns(EnProgEventHeaderName.HDCOL_PROGEVENT_TYPE).Name = ls.GetString("HDCOL_PROGEVENT_TYPE")
            .Columns(EnProgEventHeaderName.HDCOL_CHGEVENT_NUM).Name = ls.GetString("HDCOL_CHGEVENT_NUM")
            .Columns(EnProgEventHeaderName.HDCOL_ALG_IDVER).Name = ls.GetString("HDCOL_ALG_IDVER")
            .Columns(EnProgEventHeaderName.HDCOL_TIMEDOWNLOAD).Name = ls.GetString("HDCOL_TIMEDOWNLOAD")
            .Columns(EnProgEventHeaderName.HDCOL_PARSERVER).Name = ls.GetString("HDCOL_PARSERVER")
            .Columns(EnProgEventHeaderName.HDCOL_CHGDURATION).Name = ls.GetString("HDCOL_CHGDURATION")
            .Columns(EnProgEventHeaderName.HDCOL_ALGSTATE).Name = ls.GetString("HDCOL_ALGSTATE")
            .Columns(EnProgEventHeaderName.HDCOL_PROGEVENTCODE).Name = ls.GetString("HDCOL_PROGEVENTCODE")
            .Columns(EnProgEventHeaderName.HDCOL_PROGEVENTSTR).Name = ls.GetString("HDCOL_PROGEVENTSTR")
            .Columns(EnProgEventHeaderName.HDCOL_COUNTER).Name = ls.GetString("HDCOL_COUNTER")
        End With
    End Sub

    ''' <summary>
    ''' ClearAll must come before Display, because Display appends to the rows already present and
    ''' would otherwise duplicate them.
    ''' </summary>
    Public Sub RefreshProgramEventEntries()
        GetFromDB()
        ClearAll()
        Display()
    End Sub

    ''' <summary>
    ''' Gets program events from the database.
    ''' </summary>
    Public Function GetFromDB() As Boolean
        ' A new list is built on every call and filled with all program events. No sort
        ' description is passed here.
        m_listProgramEvents = New List(Of ProgramEventStruct)
        m_db.GetAllProgramEvents(m_listProgramEvents)
        Return True
    End Function

    Public Sub Display()
        Dim nOffset As Integer = Rows.Count
        Dim n As Integer = Rows.Count

        If Not IsNothing(m_listProgramEvents) Then 'Don't crash if we're called before we're ready
            Dim newError As DataGridViewRow
            Dim i As Integer
            For i = 0 To m_listProgramEvents.Count - 1
                Dim progEvent As ProgramEventStruct = m_listProgramEvents(i)
                Dim newRow() As Object = CreateProgramRow(progEvent)
                newError = New DataGridViewRow
                Rows.Add(newRow)
            Next
            Refresh()
        End If
    End Sub

    Public Function CreateProgramRow(ByVal progEvent As ProgramEventStruct) As Object()

        Dim newRow(NumProgEventColumns - 1) As Object

        newRow.SetValue(progEvent.strChargerSN, EnProgEventHeaderName.HDCOL_CHRG_SN)
        newRow.SetValue(progEvent.nProgEventNum, EnProgEventHeaderName.HDCOL_PROGEVENT_NUM)
        newRow.SetValue(progEvent.nProgEventType, EnProgEventHeaderName.HDCOL_PROGEVENT_TYPE)
        newRow.SetValue(progEvent.nChgEventNum, EnProgEventHeaderName.HDCOL_CHGEVENT_NUM)
        Dim algIDVer As String = GetAlgIDVerString(progEvent.nAlgID, progEvent.nAlgVer)
        newRow.SetValue(algIDVer, EnProgEventHeaderName.HDCOL_ALG_IDVER)
        newRow.SetValue(progEvent.timeUpload, EnProgEventHeaderName.HDCOL_TIMEDOWNLOAD)
        newRow.SetValue(progEvent.strParserVer, EnProgEventHeaderName.HDCOL_PARSERVER)
        newRow.SetValue(progEvent.nChargeDurationSec, EnProgEventHeaderName.HDCOL_CHGDURATION)
        newRow.SetValue(progEvent.nAlgState, EnProgEventHeaderName.HDCOL_ALGSTATE)
        ' Both placeholders format the same argument. For example, code 26 gives "0x001A (26)".
        Dim progEventCode As String = String.Format("0x{0:X4} ({0:D})", progEvent.nProgEventCode)
        newRow.SetValue(progEventCode, EnProgEventHeaderName.HDCOL_PROGEVENTCODE)
        ' The text comes from StatusStrings after the code is cast to the program-event enum.
        Dim progEventStr As String = GetProgEventString(progEvent.nProgEventCode)
        newRow.SetValue(progEventStr, EnProgEventHeaderName.HDCOL_PROGEVENTSTR)
        newRow.SetValue(progEvent.nCounter, EnProgEventHeaderName.HDCOL_COUNTER)

        Return newRow
    End Function

    ''' <summary>
    ''' Get string representing Alg ID-version
    ''' </summary>
    ''' <param name="nID">ID number</param>
    ''' <param name="nVer">Version stored as 256 * major + minor, eg. Version 3.05 would be written as 3 * 256 + 5 = 0x305</param>
    Protected Function GetAlgIDVerString(ByVal nID As Integer, ByVal nVer As Integer) As String
        ' "ERROR" is returned only if the formatting below throws.
        Dim strRet As String = "ERROR"
        Try
            If nID = 0 AndAlso nVer = 0 Then
                strRet = "-"
            Else
                ' For example, nID 2 with nVer 266 (0x10A) gives major 1 and minor 10, so the text
                ' is "2-v1.10".
                strRet = String.Format("{0:D}-v{1:D1}.{2:D2}", nID, nVer \ 256, nVer And &HFF)
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

        Return strRet
    End Function

    Protected Function GetProgEventString(ByVal nProgEventCode As Integer) As String
        Dim sts As StatusStrings = StatusStrings.GetSingleton()
        ' CType from Integer to an enum does not throw for values outside the enum, so any code
        ' reaches the lookup.
        Return sts.GetProgEventString(CType(nProgEventCode, QuiqCharger.ProgEvents))
    End Function

End Class
