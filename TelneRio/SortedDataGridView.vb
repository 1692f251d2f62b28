Imports System.Windows.Forms
Imports TorvaNo.Communications

''' <summary>
''' Base grid for event lists; subclasses must supply GetFromDB and Display and may override the
''' other hooks, whose defaults only write a trace line.
''' </summary>
<CLSCompliant(False)> Public MustInherit Class SortedDataGridView
    Inherits DataGridView

    Public Enum GeneralEventType
        EVT_CHARGEEVENT = 0
        EVT_SYSTEMEVENT = 1
    End Enum

    Public Const FIELD_NOTAPPLICABLE As String = "-"

    Protected m_nSortColumn As Integer = -1
    Protected _columnSorter As DataGridComparer

    ''' <summary>
    ''' Shared, so Init on any grid replaces the database and charger seen by every grid.
    ''' </summary>
    Protected Shared m_db As QuiQClubDataBase = Nothing
    Protected Shared m_charger As AbstractCharger = Nothing

    Protected Shared m_listSystemEvents As List(Of QuiQClubDataBase.SystemEventStruct)
    Protected Shared m_listChargeEvents As List(Of QuiQClubDataBase.ChargeEventStruct)

    Public Delegate Sub RefreshCallBack()

    Public Sub New(ByVal listType As DataGridComparer.LVType)
        MyBase.New()
        InitializeComponent()
        _columnSorter = New DataGridComparer(Me, listType)
    End Sub

    Public Sub SetSortColumns(ByVal columnNums() As Integer, Optional ByVal bSkipPriority As Boolean = False)
        If columnNums Is Nothing Then
            Exit Sub
        End If
        ' When True, earlier sort history is dropped so only the columns passed here remain.
        If bSkipPriority = True Then
            _columnSorter.ClearSortHistory()
        End If
        Dim index As Integer = columnNums.Length
        ' Walks the array from its last element to its first, so columnNums(0) is the last one
        ' handed to SetSortColumn.
        While Threading.Interlocked.Decrement(index) >= 0
            Dim colNum As Integer = columnNums(index)
            ' Because of the backward walk, a bad entry throws after the entries behind it have
            ' already been applied.
            If colNum < 0 Or colNum >= Me.Columns.Count Then
                Throw New ArgumentOutOfRangeException("Illegal column number: " +
                    colNum.ToString)
            End If
            _columnSorter.SetSortColumn(colNum, Keys.None)
            ' Programmatic mode stops the grid sorting on its own, so header clicks sort only
            ' through the comparer.
            Me.Columns(colNum).SortMode = DataGridViewColumnSortMode.Programmatic
        End While
    End Sub

    Protected Const CWIDTH_SERIALNUM As Integer = 170
    Protected Const CWIDTH_TIMESTAMP As Integer = 160
    Protected Const CWIDTH_EVENTTYPE As Integer = 100

    Public MustOverride Function GetFromDB() As Boolean
    Public MustOverride Sub Display()

    Public Overridable Sub HighlightMaxTotalAH()
        Trace.WriteLine("No HighlightMaxTotalAH functionality")
    End Sub

    Public Overridable Sub SetupDataGridView()
        Trace.WriteLine("No Setup Datagrid functionality")
    End Sub

    ''' <summary>
    ''' Order matters: rows are cleared before the reload, and highlighting runs on the freshly
    ''' loaded rows.
    ''' </summary>
    Public Overridable Sub Init(ByRef db As QuiQClubDataBase, ByRef charger As AbstractCharger)
        m_db = db
        m_charger = charger
        Me.AllowUserToAddRows = False
        Me.AllowUserToDeleteRows = False
        ClearAll()
        GetFromDB()
        HighlightMaxTotalAH()
    End Sub

    Public Overridable Sub DefaultSort()
        Trace.WriteLine("No Default Sort call")
    End Sub

    Public Overridable Sub RefreshSystemEventEntries()
        Trace.WriteLine("No System Event Entries call")
    End Sub
    Public Overridable Sub RefreshChargeEventEntries()
        Trace.WriteLine("No Charge Event Entries call")
    End Sub
    Public Overridable Sub RefreshAllEventEntries()
        Trace.WriteLine("No All Event Entries call")
    End Sub

    Public Overridable Sub ClearAll()
        Me.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Low byte of nVer is the minor part and the rest is the major part, e.g. nID 5, nVer 515
    ''' gives "5-v2.03"; both zero give "-".
    ''' </summary>
    Protected Friend Shared Function GetAlgIDVerString(ByVal nID As Integer, ByVal nVer As Integer) As String
        Dim strRetVal As String = "ERROR"
        Try
            If (nID = 0 And nVer = 0) Then
                strRetVal = FIELD_NOTAPPLICABLE
            Else
                strRetVal = String.Format("{0:D}-v{1:D1}.{2:D2}", _
                                          nID, nVer \ 256, nVer And 255)
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try
        Return strRetVal
    End Function

    Protected Overrides Sub OnColumnHeaderMouseClick(ByVal e As  _
            System.Windows.Forms.DataGridViewCellMouseEventArgs)

        Me.Cursor = Cursors.WaitCursor

        ' Read before any glyph is cleared, so the toggle below uses the direction shown before
        ' this click.
        Dim dircurr As SortOrder = Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection

        ' Determine whether a single column or multiple columns are to be sorted.
        If (Control.ModifierKeys And Keys.Control) <> Keys.Control Then
            ' A single column is to be sorted.

            ' If the control key is not pressed, set the number of sort columns to 1.
            ' Hewre need to set the sortcomparer "count"... referencing nmuber of columns to sort by.
            _columnSorter.SetSortColumns(1)

            ' Clear the current glyph if there is one. Here just clear ALL of th eheaders
            Dim dgvc As DataGridViewColumn
            ' Without Ctrl only one column is sorted, so every old glyph is removed.
            For Each dgvc In Columns
                dgvc.HeaderCell.SortGlyphDirection = SortOrder.None
            Next
        Else
            ' Multiple columns are to be sorted.
            ' Allow the sorter to sort the first three sort columns.
            ' Here we specify we can do up to three columns.
            _columnSorter.SetSortColumns(3)
        End If

        ' Set the sort glyph to either up or down. If the current direction
        ' is none or descending, set the direction to ascending. Otherwise,
        ' set it to descending.
        ' Set the "heading glyph" for the clicked row. Either (asc or desc)
        ' Set according to the DIRECTIONS of the COLUMN CLICKED >>
        ' The Direction is for that column only.
        Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection = _
            If(dircurr = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending)


        ' Add and priortize the clicked column. We do NOT reference the GlpyhHeading here...
        _columnSorter.SetSortColumn(e.ColumnIndex, Control.ModifierKeys)

        ' Perform the sort with these new sort options.
        ' We use the PRIORIITIZTION lists here, which is only on a column click
        Me.Sort(_columnSorter)

        ' Tells the datagrid the sort is done
        Columns(e.ColumnIndex).SortMode = DataGridViewColumnSortMode.Programmatic

        ' Base handler runs after the custom sort; with Programmatic mode it does not re-sort.
        MyBase.OnColumnHeaderMouseClick(e)

        ' Need to refresh / highltight the rows here.
        HighlightMaxTotalAH()

        ' Get the sorted list first
        Dim listSortOrder As List(Of DataGridComparer.SortOrderDescStruct) = SortOrderDescription
        ' clear all sort orders but set the last one in the list.
        Dim dgvcc As DataGridViewColumn
        ' Glyphs are rebuilt from the sorter's own list, replacing the toggled glyph set above.
        For Each dgvcc In Columns
            dgvcc.HeaderCell.SortGlyphDirection = SortOrder.None
        Next
        ' Set sort orders
        For Each tm As DataGridComparer.SortOrderDescStruct In listSortOrder
            If tm.bAscending Then
                Columns(tm.nIndex).HeaderCell.SortGlyphDirection = SortOrder.Ascending
            Else
                Columns(tm.nIndex).HeaderCell.SortGlyphDirection = SortOrder.Descending
            End If
        Next

        Me.Cursor = Cursors.Default
    End Sub

    'Uses columnSorter
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.Description("The maximum number of columns that may be sorted by or 0 for no limit")> _
    Public Property MaxSortColumns() As Integer
        Get
            Return _columnSorter.MaxSortColumns
        End Get
        Set(value As Integer)
            ' 0 means no limit; negative counts are rejected.
            If value < 0 Then
                Throw New ArgumentOutOfRangeException("MaxSortColumns must be >= 0, set to 0 for no limit")
            End If
            _columnSorter.MaxSortColumns = value
        End Set
    End Property

    ''' <summary>
    ''' Each read writes a trace line such as "Sorted by Serial ASC, Time DESC, " before returning
    ''' the sorter's list.
    ''' </summary>
    Public ReadOnly Property SortOrderDescription() As List(Of DataGridComparer.SortOrderDescStruct)
        Get
            Dim listSortOrder As List(Of DataGridComparer.SortOrderDescStruct) = _columnSorter.SortOrderDescription
            Dim strBuilder As System.Text.StringBuilder = New Text.StringBuilder("Sorted by ")

            For Each tm As DataGridComparer.SortOrderDescStruct In listSortOrder
                strBuilder.Append(tm.strName)
                strBuilder.Append(If(tm.bAscending, " ASC, ", " DESC, "))
            Next
            Trace.WriteLine(strBuilder.ToString)

            Return _columnSorter.SortOrderDescription
        End Get
    End Property

End Class
