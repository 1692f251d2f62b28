' Shows system events as a paged, sortable grid. Init builds the nine columns and the default
' three-level sort before the base Init loads the events, so the first database query already uses
' that order. GetFromDB asks the database for the events sorted by the current sort description,
' so the ordering is done by the query and not by the grid. Display draws only the 1-based range
' typed in fromField and toField, shades each row by its connected state and sets the header
' arrows. fromField and toField must be assigned before Init, because Display reads their Text
' without a Nothing check.
Imports System.Text
Imports System.Windows.Forms.ControlPaint
Imports TorvaNo.QuiqUtilities
Imports TorvaNo.Communications
Imports TelneRio.QuiQClubDataBase

<CLSCompliant(False)>
Public Class QCSystemGridView : Inherits SortedDataGridView
    Protected m_sorter As GridSystemSort = Nothing
    Protected m_sortOrder As List(Of SortOrder) 'Sort order with which SortedDataGridView class starts.  One for each column in header.
    ''' <summary>
    ''' Optional. Display skips it when it is Nothing, unlike fromField and toField.
    ''' </summary>
    Public numlabel As Label = Nothing
    Public fromField As TextBox = Nothing
    Public toField As TextBox = Nothing

    Public Sub New()
        MyBase.New(DataGridComparer.LVType.SystemOnly)
    End Sub

    ' Enum numbers for columns in EventData Dgv.
    Public Enum EnSystemEventHeaderName
        HDSYS_CHRG_SN = 0
        HDSYS_EVENT_NUM
        HDSYS_TIMEDOWNLOAD
        HDSYS_SYSDESCRIPT
        HDSYS_ALG_IDVER
        HDSYS_SYSTIMESTAMP
        HDSYS_CHGEVENT_NUM
        HDSYS_BATTCODE
        HDSYS_EVENT_TYPE
    End Enum

    ''' <summary>
    ''' Must equal the nine members of EnSystemEventHeaderName. ColumnCount, the row arrays and the
    ''' style loop all use it, so adding a column means updating both.
    ''' </summary>
    Public Const NumSystemEventColumns As Integer = 9

    ' Overrides Init(). Sets up the DataGridView.
    Public Overrides Sub Init(ByRef db As QuiQClubDataBase, ByRef charger As AbstractCharger)
        ' The columns must exist before the sort columns reference them. The sort is set before
        ' MyBase.Init so that the first GetFromDB uses it. Display comes last because the base
        ' Init only loads data.
        SetupDataGridView()
        SetupSortOrder()
        DefaultSort()
        MyBase.Init(db, charger)
        MaxSortColumns = 3
        Display()
    End Sub

    Public Overrides Sub DefaultSort()
        ' Rows are ordered by download time first, then by charger serial number, then by event
        ' number.
        SetSortColumns(New Integer() {EnSystemEventHeaderName.HDSYS_TIMEDOWNLOAD, EnSystemEventHeaderName.HDSYS_CHRG_SN, EnSystemEventHeaderName.HDSYS_EVENT_NUM}, True)
    End Sub

    Private Sub SetupSortOrder()
        m_sortOrder = New List(Of SortOrder)
        For i As Integer = 0 To NumSystemEventColumns - 1
            m_sortOrder.Add(SortOrder.Ascending)
        Next
    End Sub

    Public Overrides Sub SetupDataGridView()
        ' Setting ColumnCount creates the columns that LoadHeaders and the width line below index
        ' by enum value.
        ColumnCount = NumSystemEventColumns
        With ColumnHeadersDefaultCellStyle
            .BackColor = Color.DarkOrange
            .ForeColor = Color.White
            .Font = New Font(Font, FontStyle.Bold)
        End With

        With Me
            .Name = "SystemDataGridView"
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .CellBorderStyle = DataGridViewCellBorderStyle.Single
            .GridColor = Color.Black
            .RowHeadersVisible = False
            LoadHeaders()
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .Dock = DockStyle.Fill

            .Columns(CInt(EnSystemEventHeaderName.HDSYS_CHRG_SN)).Width = CWIDTH_SERIALNUM
        End With
    End Sub

    ''' <summary>
    ''' Each column's Name comes from the localized string whose key matches the enum member's name.
    ''' </summary>
    Public Sub LoadHeaders()
        Dim ls As New LangString
        With Me
            .Columns(EnSystemEventHeaderName.HDSYS_CHRG_SN).Name = ls.GetString("HDSYS_CHRG_SN")
            .Columns(EnSystemEventHeaderName.HDSYS_EVENT_NUM).Name = ls.GetString("HDSYS_EVENT_NUM")
            .Columns(EnSystemEventHeaderName.HDSYS_TIMEDOWNLOAD).Name = ls.GetString("HDSYS_TIMEDOWNLOAD")
            .Columns(EnSystemEventHeaderName.HDSYS_SYSDESCRIPT).Name = ls.GetString("HDSYS_SYSDESCRIPT")
            .Columns(EnSystemEventHeaderName.HDSYS_ALG_IDVER).Name = ls.GetString("HDSYS_ALG_IDVER")
            .Columns(EnSystemEventHeaderName.HDSYS_SYSTIMESTAMP).Name = ls.GetString("HDSYS_SYSTIMESTAMP")
            .Columns(EnSystemEventHeaderName.HDSYS_CHGEVENT_NUM).Name = ls.GetString("HDSYS_CHGEVENT_NUM")
            .Columns(EnSystemEventHeaderName.HDSYS_BATTCODE).Name = ls.GetString("HDSYS_BATTCODE")
            .Columns(EnSystemEventHeaderName.HDSYS_EVENT_TYPE).Name = ls.GetString("HDSYS_EVENT_TYPE")
        End With
    End Sub

    Public Overrides Sub Display()
        Dim i As Integer
        Dim n As Integer = 0
        ' The range is 1-based and defaults to starting at the first event.
        Dim nFrom As Integer = 1
        Dim nTo As Integer
        'Set to known values
        If Not IsNumeric(fromField.Text) Then
            fromField.Text = CStr(nFrom)
        Else
            Try
                ' IsNumeric accepts text such as "1e20", which CInt cannot fit in an Integer. The
                ' catch then resets the box to 1.
                nFrom = CInt(fromField.Text)
            Catch ex As Exception
                fromField.Text = CStr(nFrom)
            End Try
        End If
        ' The default window is 31 events. With from = 1, to = 31, so events 1 to 31 are shown.
        nTo = nFrom + 30
        If Not IsNumeric(toField.Text) Then
            toField.Text = CStr(nTo)
        Else
            Try
                ' A "to" value below "from" is replaced. For example, from 10 and to 5 becomes to
                ' 40.
                If CInt(toField.Text) < nFrom Then
                    toField.Text = CStr(nTo)
                Else
                    nTo = CInt(toField.Text)
                End If
            Catch ex As Exception
                toField.Text = CStr(nTo)
            End Try
        End If


        If Not IsNothing(m_listSystemEvents) Then
            For i = 0 To m_listSystemEvents.Count - 1
                ' i is zero-based, so event numbers nFrom to nTo map to indexes nFrom-1 to nTo-1.
                ' For example, 1 to 31 covers indexes 0 to 30. The loop still walks the whole list
                ' so that n counts every event.
                If (i >= nFrom - 1) AndAlso (i <= nTo - 1) Then
                    Dim systemEvent As SystemEventStruct = m_listSystemEvents(i)
                    Dim newRow() As Object = CreateSystemRow(systemEvent)
                    Rows.Add(newRow)

                    ' set up style for the system event row
                    Dim celStyleSysEvent As New DataGridViewCellStyle
                    ' Connected events get white text and all others get black text, both on dark
                    ' gray.
                    If m_db.GetIsConnectedSystemEvent(systemEvent) Then
                        celStyleSysEvent.ForeColor = Color.White
                        celStyleSysEvent.BackColor = Color.DarkGray
                    Else
                        celStyleSysEvent.ForeColor = Color.Black
                        celStyleSysEvent.BackColor = Color.DarkGray
                    End If
                    ' The style is applied to each cell of the row just added, which is always the
                    ' last row.
                    For nCol As Integer = 0 To NumSystemEventColumns - 1
                        Rows(Rows.Count - 1).Cells(nCol).Style = celStyleSysEvent
                    Next
                End If
                n = n + 1 'For counting all the rows, if desired (debug)
            Next
            Refresh()
        End If
        If Not IsNothing(numlabel) Then
            ' n is the total number of loaded events, not just the displayed ones, so the label
            ' reads as "of N" next to the range boxes.
            numlabel.Text = "of      " & CStr(n) & "   System Events"
        End If
        'Set the arrows on the headers
        Dim sortOrders As List(Of DataGridComparer.SortOrderDescStruct) = SortOrderDescription
        ' All arrows are cleared first. Then each column in the sort description gets its
        ' ascending or descending arrow.
        For Each c As DataGridViewColumn In Columns
            c.HeaderCell.SortGlyphDirection = SortOrder.None
        Next
        For Each sorter As DataGridComparer.SortOrderDescStruct In sortOrders
            If sorter.bAscending Then
                Columns(sorter.nIndex).HeaderCell.SortGlyphDirection = SortOrder.Ascending
            Else
                Columns(sorter.nIndex).HeaderCell.SortGlyphDirection = SortOrder.Descending
            End If
        Next sorter
    End Sub

    ''' <summary>
    ''' The list is reloaded before the rows are cleared and redrawn. DefaultSort runs after the
    ''' draw, so these rows use the previous sort and the next load uses the default sort.
    ''' </summary>
    Public Overrides Sub RefreshSystemEventEntries()
        GetFromDB()
        ClearAll()
        Display()
        DefaultSort()
    End Sub

    ''' <summary>
    ''' Creates a Column List of the given system event
    ''' </summary>
    Public Function CreateSystemRow(ByVal systemEvent As SystemEventStruct) As Object()
        ' The array is sized by NumSystemEventColumns, and each value lands in the slot given by
        ' its enum index.
        Dim newRow(NumSystemEventColumns - 1) As Object
        Dim sts As StatusStrings = StatusStrings.GetSingleton()
        newRow.SetValue(systemEvent.strChargerSN, EnSystemEventHeaderName.HDSYS_CHRG_SN)
        newRow.SetValue(systemEvent.nEventNum, EnSystemEventHeaderName.HDSYS_EVENT_NUM)
        newRow.SetValue(systemEvent.timeUpload, EnSystemEventHeaderName.HDSYS_TIMEDOWNLOAD)
        Dim desc As String = sts.GetSystemEventDescription(systemEvent.nEventType)
        newRow.SetValue(desc, EnSystemEventHeaderName.HDSYS_SYSDESCRIPT)
        Dim algIDVer As String = GetAlgIDVerString(systemEvent.nAlgID, systemEvent.nAlgVer)
        newRow.SetValue(algIDVer, EnSystemEventHeaderName.HDSYS_ALG_IDVER)
        ' When the stamp's year is not later than EARLIEST_YEAR, the column shows "-" instead of a
        ' date.
        Dim ts As Date = TorvaNo.Utilities.GetDateTime(systemEvent.nDateStamp, systemEvent.nTimeStamp)

        If (ts.Year > TorvaNo.Utilities.EARLIEST_YEAR) Then
            newRow.SetValue(ts, EnSystemEventHeaderName.HDSYS_SYSTIMESTAMP)
        Else
            newRow.SetValue(FIELD_NOTAPPLICABLE, EnSystemEventHeaderName.HDSYS_SYSTIMESTAMP)
        End If
        newRow.SetValue(systemEvent.nChgEventNum, EnSystemEventHeaderName.HDSYS_CHGEVENT_NUM)
        newRow.SetValue(systemEvent.strBattCode, EnSystemEventHeaderName.HDSYS_BATTCODE)
        ' The raw event type number goes in the last column, while the description column holds
        ' its text.
        newRow.SetValue(systemEvent.nEventType, EnSystemEventHeaderName.HDSYS_EVENT_TYPE)
        Return newRow
    End Function

    Public Overrides Function GetFromDB() As Boolean
        ' A new list is built on every call and filled by the database in SortOrderDescription
        ' order.
        m_listSystemEvents = New List(Of SystemEventStruct)
        m_db.GetAllSystemEventsSorted(m_listSystemEvents, SortOrderDescription)
        Return True
    End Function


    ''' <summary>
    ''' Without Ctrl, the sort is limited to one column and every arrow is cleared. With Ctrl held,
    ''' up to three columns are kept and their arrows stay.
    ''' </summary>
    Protected Overrides Sub OnColumnHeaderMouseClick(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        Cursor = Cursors.WaitCursor

        ' Determine whether the column is the same as the last and set the sort
        ' order accordingly.
        Dim currSortOrder =
            Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection
        'Clear the old arrows
        If (Control.ModifierKeys And Keys.Control) <> Keys.Control Then
            _columnSorter.SetSortColumns(1)
            For Each col As DataGridViewColumn In Columns
                col.HeaderCell.SortGlyphDirection = SortOrder.None
            Next
        Else
            _columnSorter.SetSortColumns(3)
        End If
        ' This amounts to testing currSortOrder = Ascending. An ascending column flips to
        ' descending, and a descending or unsorted column becomes ascending.
        If currSortOrder = SortOrder.Ascending AndAlso
            currSortOrder <> SortOrder.None Then
            Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection =
                SortOrder.Descending
        Else
            Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection =
                SortOrder.Ascending
        End If
        ' The clicked column and the modifier keys go to the sorter. The events are then queried
        ' again in the new order and redrawn, and Display resets the arrows from the sort
        ' description.
        _columnSorter.SetSortColumn(e.ColumnIndex, Control.ModifierKeys)
        GetFromDB()
        ClearAll()
        Display()

        Cursor = Cursors.Default
    End Sub
End Class
