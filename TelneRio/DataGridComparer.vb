' Sorts DataGridView rows by a ranked list of columns. SetSortColumn handles header clicks: a
' plain click makes the column the primary key, and a click with Ctrl held adds it as the
' lowest-ranked key or flips its direction. SetSortColumn also moves the header sort glyph. When
' the grid sorts, the IComparer Compare walks that same list in rank order and compares each key
' with the method GetSortMethod picks for the column index and list type. SortOrderArray and
' SortOrderDescription report the current list.
Imports System.Collections.Generic
Imports System
Imports System.Diagnostics

Imports System.Windows.Forms

Public Class DataGridComparer
    Inherits Object

    Implements IComparer

    ''' <summary>
    ''' One entry of SortOrderDescription: the column's header text, its index and its direction.
    ''' </summary>
    Public Structure SortOrderDescStruct
        Dim strName As String
        Dim nIndex As Integer
        Dim bAscending As Boolean
    End Structure

    ''' <summary>
    ''' Chooses which column-index-to-comparison table GetSortMethod uses.
    ''' </summary>
    Public Enum LVType
        ChargeOnly
        SystemOnly
        Both
    End Enum

    Public Enum SortType
        SortIntegers

        SortDoubles

        SortStrings

        SortTimeStamps

        SortSerialNumbers


        SortAlgVersions
    End Enum

    ''' <summary>
    ''' The limit starts at 0, which SetSortColumn treats as no limit on the number of keys.
    ''' </summary>
    Public Sub New(ByVal datagrid As DataGridView, ByVal listType As LVType)
        _grid = datagrid

        m_listType = listType

        _maxSortColumns = 0
        _sortedColumns = New List(Of SortColDefn)(_maxSortColumns)

    End Sub

    ''' <summary>
    ''' A cell holding this text counts as empty in the integer and double comparisons.
    ''' </summary>
    Public Const BLANK_INDICATOR As String = "-"

    Private _grid As DataGridView
    Private _sortedColumns As List(Of SortColDefn)

    ''' <summary>
    ''' One sort key. A column index above Short's range makes Convert.ToInt16 throw. Any order
    ''' other than Descending, including None, is stored as ascending.
    ''' </summary>
    Private Structure SortColDefn
        Friend Sub New(ByVal columnNum As Integer, ByVal vsortOrder As SortOrder)

            colNum = Convert.ToInt16(columnNum)
            ascending = (vsortOrder <> SortOrder.Descending)
        End Sub
        Friend colNum As Short
        Friend ascending As Boolean
    End Structure

    Private _maxSortColumns As Integer

    Public Property MaxSortColumns() As Integer
        Get
            ' Returns the list capacity, not _maxSortColumns. With no limit the capacity grows as
            ' keys are added and can exceed both the count and the limit.
            Return _sortedColumns.Capacity
        End Get
        Set(ByVal value As Integer)

            ' Capacity may not be set below Count, so the lowest-ranked keys go first. For
            ' example, with 4 keys and a value of 2, the keys at indexes 2 and 3 are dropped.
            If _sortedColumns.Count > value Then _
                _sortedColumns.RemoveRange(value, _sortedColumns.Count - value)
            _sortedColumns.Capacity = value
            _maxSortColumns = value
        End Set
    End Property

    Public Sub SetSortColumns(ByVal nCount As Integer)

        ' A count of 0 clears every key and also turns the limit off.
        MaxSortColumns = nCount

    End Sub
    Public Sub ClearSortHistory()
        _sortedColumns.Clear()
    End Sub

    Public Function SetSortColumn(ByVal columnIndex As Integer, _
                      ByVal ModifierKeys As Keys) As SortOrder
        'Control adds things to sort 
        'If nothing n modifier, then list only sorts by that seq 
        Dim colToSort As Integer = columnIndex

        Dim keepSamePriority As Boolean = False

        ' Ctrl held means add or flip a lower-ranked key. Without it, the clicked column becomes
        ' the primary key.
        If ((CType(ModifierKeys, Integer) And Keys.Control) = 0) Then
            keepSamePriority = False
        Else
            keepSamePriority = True
        End If

        ' A plain click changes or re-sorts the primary key, so the old primary's glyph is
        ' cleared. If the clicked column is the primary, ReverseSort sets the glyph again.
        If _sortedColumns.Count > 0 AndAlso Not keepSamePriority Then
            Dim cd As SortColDefn = _sortedColumns(0)
            _grid.Columns(cd.colNum).HeaderCell.SortGlyphDirection = SortOrder.None

        End If

        ' Does %column  already have a sort order?
        Dim priorIndex As Integer = _sortedColumns.FindIndex(Function(cd As SortColDefn) cd.colNum = colToSort)
        If priorIndex <> -1 Then
            Return ReverseSort(keepSamePriority, priorIndex)
        Else
            ' a new sorted column
            ' ensure we have room 
            If _maxSortColumns > 0 AndAlso _sortedColumns.Count = _sortedColumns.Capacity Then
                _sortedColumns.RemoveAt(_sortedColumns.Count - 1)
            End If


            ' A newly sorted column always starts descending.
            Dim cd As SortColDefn = New SortColDefn(colToSort, SortOrder.Descending)


            ' With Ctrl the column joins as the lowest rank. Its glyph is set only when it is the
            ' only key and therefore the primary.
            If keepSamePriority Then
                _sortedColumns.Add(cd)

                If _sortedColumns.Count > 1 Then
                    Return SortOrder.Descending
                End If
            Else
                ' Without Ctrl the column goes in front, and earlier keys stay behind it as
                ' tie-breakers.
                _sortedColumns.Insert(0, cd)
                End If


            _grid.Columns(cd.colNum).HeaderCell.SortGlyphDirection = SortOrder.Descending
            Return SortOrder.Descending
        End If

    End Function

    Private Function ReverseSort(ByVal keepSamePriority As Boolean, _
           ByVal sortPriority As Integer) As SortOrder

        ' The structure is a copy, so any change must be written back into the list.
        Dim cd As SortColDefn = _sortedColumns(sortPriority)
        Dim so As SortOrder

        ' Flipping happens for the primary key, or for any key when Ctrl is held. A flipped
        ' lower-ranked key returns without touching a glyph. A flipped primary key falls through
        ' to the glyph update.
        If sortPriority = 0 OrElse keepSamePriority Then
            ' just reverse the sort
            cd.ascending = Not cd.ascending
            _sortedColumns(sortPriority) = cd

            so = If(cd.ascending, SortOrder.Ascending, SortOrder.Descending)
            If sortPriority <> 0 Then
                Return so
            End If

            ' else we fall into 'make most important'
        Else
            ' move this col to the highest 
            For i As Integer = sortPriority To 1 Step -1
                ' A plain click on a lower-ranked key moves it to the front and shifts the keys
                ' above it down one place. For example, [A,B,C] with C clicked becomes [C,A,B],
                ' and C is set to ascending.
                _sortedColumns(i) = _sortedColumns(i - 1)
            Next

            cd.ascending = True
            _sortedColumns(0) = cd
            so = SortOrder.Ascending
        End If

        ' Only the primary column's header gets a glyph here.
        _grid.Columns(cd.colNum).HeaderCell.SortGlyphDirection = so

        Return so
    End Function

    ' returns an ListSortOrder array sized to the # of	
    'columns.  A positive value indicates ascending order, negative descending
    Public ReadOnly Property SortOrderArray() As List(Of Integer)

        Get
            ' Holds one entry per grid column: 0 for unsorted, 1 for ascending, -1 for descending.
            ' Each key's colNum indexes it, so every key must be below the current column count.
            Dim list As List(Of Integer) = New List(Of Integer)

            For i As Integer = 0 To _grid.Columns.Count - 1
                'set initial to each column not sorted
                list.Add(0)
            Next
            Dim cd As SortColDefn
            For Each cd In _sortedColumns
                If cd.ascending Then
                    list(CType(cd.colNum, Integer)) = 1
                Else
                    list(CType(cd.colNum, Integer)) = -1
                End If


            Next
            For jj As Integer = 0 To list.Count - 1
                ' The same values are also written to Trace output as a comma-separated line.
                Trace.Write(list(jj).ToString & ",")
            Next
            Trace.WriteLine("")
            Return list

        End Get

    End Property

    Public ReadOnly Property SortOrderDescription() As List(Of SortOrderDescStruct)
        Get

            ' Entries come out in rank order, primary key first.
            Dim listSortOrder As List(Of SortOrderDescStruct) = New List(Of SortOrderDescStruct)
            Dim cd As SortColDefn
            For Each cd In _sortedColumns
                Dim sortOrderDesc As New SortOrderDescStruct
                sortOrderDesc.strName = _grid.Columns(cd.colNum).HeaderText
                sortOrderDesc.nIndex = cd.colNum
                sortOrderDesc.bAscending = cd.ascending
                listSortOrder.Add(sortOrderDesc)
            Next
            Return listSortOrder

        End Get

    End Property


    Private m_listType As DataGridComparer.LVType

    ''' <summary>
    ''' Keys are tried in rank order, and the first non-zero result decides. A descending key
    ''' negates that result. For example, 5 against 3 in an integer column gives 1, or -1 if the key
    ''' is descending.
    ''' </summary>
    Public Overloads Function Compare(ByVal lhs As DataGridViewCellCollection, ByVal rhs As DataGridViewCellCollection) As Integer


        Dim compareMade As Integer
        For Each cd As SortColDefn In _sortedColumns
            Dim bEmptyCol1 As Boolean
            Dim bEmptyCol2 As Boolean

            Dim colSortType As SortType = GetSortMethod(cd.colNum)


            ' Both cells are read as strings to test for emptiness and to parse. The default
            ' branch below compares the raw values instead.
            Dim strColVal1 As String = CType(lhs(cd.colNum).Value, String)
            Dim strColVal2 As String = CType(rhs(cd.colNum).Value, String)

            bEmptyCol1 = False

            ' A cell holding BLANK_INDICATOR, only whitespace or no value counts as empty. Only the
            ' integer and double branches use this flag.
            If strColVal1 = BLANK_INDICATOR OrElse (Trim(strColVal1) = "") Then bEmptyCol1 = True
            bEmptyCol2 = False

            If strColVal2 = BLANK_INDICATOR OrElse (Trim(strColVal2) = "") Then bEmptyCol2 = True

            If colSortType = SortType.SortTimeStamps Then

                Dim dtd1 As DateTime = GetDateTime(strColVal1)
                Dim dtd2 As DateTime = GetDateTime(strColVal2)
                ' Cells that GetDateTime cannot parse get its fixed fallback, so they compare
                ' equal to each other.
                compareMade = DateTime.Compare(dtd1, dtd2)

            ElseIf colSortType = SortType.SortIntegers Then

                ' Empty or unparsable cells keep -999999, so they sort below ordinary values. For
                ' example, "-" against "12" gives -1.
                Dim Num1 As Integer = -999999
                Dim Num2 As Integer = -999999
                Try

                    If bEmptyCol1 = False Then
                        Num1 = CInt(strColVal1)
                    End If
                Catch ex As Exception
                End Try

                Try
                    If bEmptyCol2 = False Then
                        Num2 = CInt(strColVal2)
                    End If
                Catch ex As Exception
                End Try

                If Num1 > Num2 Then
                    compareMade = 1
                ElseIf Num1 = Num2 Then
                    compareMade = 0
                Else
                    compareMade = -1
                End If


            ElseIf colSortType = SortType.SortDoubles Then
                ' Uses the same -999999 placeholder as the integer branch for empty or unparsable
                ' cells.
                Dim Num1 As Double = -999999
                Dim Num2 As Double = -999999
                Try

                    If bEmptyCol1 = False Then
                        Num1 = CDbl(strColVal1)
                    End If
                Catch ex As Exception
                End Try

                Try
                    If bEmptyCol2 = False Then
                        Num2 = CDbl(strColVal2)
                    End If
                Catch ex As Exception
                End Try

                If Num1 > Num2 Then
                    compareMade = 1
                ElseIf Num1 = Num2 Then
                    compareMade = 0
                Else
                    compareMade = -1
                End If
            ElseIf colSortType = SortType.SortAlgVersions Then
                Dim nNum1 As Integer
                Dim nNum2 As Integer

                ' Each version string is packed into one integer by GetAlgTotNum, so comparing
                ' those integers orders the versions.
                nNum1 = GetAlgTotNum(strColVal1)
                nNum2 = GetAlgTotNum(strColVal2)
                If nNum1 > nNum2 Then
                    compareMade = 1
                ElseIf nNum1 = nNum2 Then
                    compareMade = 0
                Else
                    compareMade = -1
                End If
            Else
                ' String and serial-number columns both land here and compare the cell values with
                ' the default comparer for Object.
                compareMade = Collections.Generic.Comparer(Of Object).Default _
                    .Compare(lhs(cd.colNum).Value, rhs(cd.colNum).Value)


            End If

            If compareMade <> 0 Then

                Return If(cd.ascending, compareMade, -compareMade)
            End If
        Next
        ' all keys evaluated equal ...
        Return 0
    End Function


    Public Function GetDateTime(ByVal strTime As String) As DateTime
        Dim dt As DateTime


        ' The time is parsed by QuiQClubDataBase.ExtractTime. When it returns False, a fixed
        ' fallback is used instead of whatever dt holds.
        If QuiQClubDataBase.ExtractTime(dt, strTime) = False Then
            'Something bad happened. Set time to min
            dt = New DateTime(2001, 1, 1)
        End If

        Return dt
    End Function

    ''' <summary>
    ''' Maps a column index to a comparison for the current list type. Any index not listed defaults
    ''' to integer comparison.
    ''' </summary>
    Protected Function GetSortMethod(ByVal nColToSort As Integer) As SortType

        Dim sortMethod As SortType = SortType.SortIntegers

        ' Charge-only column map.
        If m_listType = LVType.ChargeOnly Then
            Select Case nColToSort
                Case 0
                    sortMethod = SortType.SortSerialNumbers
                Case 2
                    sortMethod = SortType.SortTimeStamps
                Case 5
                    sortMethod = SortType.SortAlgVersions
                Case 6
                    sortMethod = SortType.SortStrings
                Case 7
                    sortMethod = SortType.SortStrings
                Case 8
                    sortMethod = SortType.SortStrings
                Case 9
                    sortMethod = SortType.SortStrings
                Case 10
                    sortMethod = SortType.SortStrings
                Case 11
                    sortMethod = SortType.SortStrings
                Case 12
                    sortMethod = SortType.SortStrings
                Case 13
                    sortMethod = SortType.SortDoubles
                Case 14
                    sortMethod = SortType.SortDoubles
                Case 15
                    sortMethod = SortType.SortStrings
                Case 16
                    sortMethod = SortType.SortDoubles
                Case 3
                    sortMethod = SortType.SortDoubles
                Case 17
                    sortMethod = SortType.SortDoubles
                Case 4
                    sortMethod = SortType.SortDoubles

                Case 18
                    sortMethod = SortType.SortDoubles
                Case Else
                    sortMethod = SortType.SortIntegers
            End Select

        ElseIf m_listType = LVType.SystemOnly Then
            ' System-only column map.
            Select Case nColToSort
                Case 0
                    sortMethod = SortType.SortSerialNumbers
                Case 2
                    sortMethod = SortType.SortTimeStamps
                Case 4
                    sortMethod = SortType.SortAlgVersions
                Case 5
                    sortMethod = SortType.SortTimeStamps
                Case 3
                    sortMethod = SortType.SortStrings
                Case 7
                    sortMethod = SortType.SortStrings

                Case Else
                    sortMethod = SortType.SortIntegers
            End Select
        Else
            ' Map used for LVType.Both, and for any other list type value.
            Select Case nColToSort
                Case 0
                    sortMethod = SortType.SortSerialNumbers
                Case 2
                    sortMethod = SortType.SortTimeStamps
                Case 5
                    sortMethod = SortType.SortAlgVersions
                Case 6
                    sortMethod = SortType.SortTimeStamps
                Case 7
                    sortMethod = SortType.SortIntegers
                Case 8
                    sortMethod = SortType.SortStrings
                Case 9
                    sortMethod = SortType.SortStrings
                Case 10
                    sortMethod = SortType.SortStrings
                Case 11
                    sortMethod = SortType.SortStrings
                Case 12
                    sortMethod = SortType.SortStrings
                Case 13
                    sortMethod = SortType.SortStrings
                Case 14
                    sortMethod = SortType.SortStrings
                Case 15
                    sortMethod = SortType.SortStrings
                Case 16
                    sortMethod = SortType.SortStrings
                Case 17
                    sortMethod = SortType.SortDoubles
                Case 18
                    sortMethod = SortType.SortDoubles
                Case 19
                    sortMethod = SortType.SortStrings
                Case 20
                    sortMethod = SortType.SortDoubles
                Case 21
                    sortMethod = SortType.SortDoubles
                Case 3
                    sortMethod = SortType.SortDoubles
                Case 4
                    sortMethod = SortType.SortDoubles
                Case Else
                    sortMethod = SortType.SortIntegers
            End Select
        End If
        Return sortMethod
    End Function
    Private Function GetAlgTotNum(ByVal strAlg As String) As Integer
        Dim nMainVer As Integer
        Dim nMinorV1 As Integer
        Dim nMinorV2 As Integer
        ' Expects "main-minor.sub". With fewer than two dash-separated parts the result is 0.
        Dim strData() As String = Split(strAlg, "-")
        If strData.GetUpperBound(0) < 1 Then Return 0
        nMainVer = 0

        Try
            ' A main part that cannot be converted leaves 0.
            nMainVer = Convert.ToInt32(strData(0))
        Catch ex As Exception
        End Try

        Dim strVer() As String = Split(strData(1), ".")
        nMinorV1 = 0
        nMinorV2 = 0
        Try
            ' The minor number is the text after the first "v", matched without regard to case. If
            ' there is no "v", InStr gives 0 and the whole piece is used.
            Dim startIndex As Integer = InStr(strVer(0).ToLower(), "v")
            Dim nTotalStrLen As Integer = strVer(0).Length

            Dim strIntPart As String = Right(strVer(0).ToLower(), nTotalStrLen - startIndex)
            ' If a conversion fails, the values already set are kept. For example, a failing minor
            ' part leaves the sub part at 0.
            nMinorV1 = Convert.ToInt32(strIntPart)
            nMinorV2 = Convert.ToInt32(strVer(1))

        Catch ex As Exception
        End Try

        ' Packs the parts as main*65536 + minor*256 + sub. For example, "3-v12.5" gives 196608 +
        ' 3072 + 5 = 199685. The order stays right only while minor and sub are below 256.
        Return nMinorV2 + nMinorV1 * 256 + nMainVer * 256 * 256
    End Function

    ''' <summary>
    ''' When the grid sorts with this comparer it passes DataGridViewRow objects. This overload
    ''' compares their cell collections.
    ''' </summary>
    Public Overloads Function Compare(ByVal x As [Object], ByVal y As [Object]) As Integer Implements IComparer.Compare

        Dim row1 As DataGridViewRow = TryCast(x, DataGridViewRow)

        Dim row2 As DataGridViewRow = TryCast(y, DataGridViewRow)

        Return Compare(row1.Cells, row2.Cells)

    End Function

    Private ObjectCompare As System.Collections.CaseInsensitiveComparer

End Class
