Imports System.Windows.Forms.ListView
Imports System.Collections.Generic
Imports System.Windows.Forms
''' <summary>
''' Sorts ListView rows by one column, choosing numeric, timestamp, string or algorithm-version
''' comparison from the column number and the list type.
''' </summary>
Public Class LVSorter
    Implements IComparer

    'item "-"  Groups items together; all items with "-" end up at the bottom of the list
    Public Const BLANK_INDICATOR As String = "-"

    Enum SortType
        SortIntegers
        SortDoubles
        SortStrings
        SortTimeStamps
        SortSerialNumbers
        SortAlgVersions
    End Enum
    Enum LVType
        ChargeOnly
        SystemOnly
        Both
    End Enum

    Dim bMultiSort As Boolean = False
    Sub New(ByVal listType As LVType)
        m_listType = listType
        'Set the default column to sort to 0 and the default
        'order of the sort to Descending
        ColumnToSort = 0
        ' Both orders default to Descending, so a new sorter puts the largest values first.
        OrderOfSort = SortOrder.Descending
        MultiSortOrder = SortOrder.Descending
        ObjectCompare = New CaseInsensitiveComparer()
    End Sub

    Public Sub SortConfiguration(ByVal bmSort As Boolean)
        bMultiSort = bmSort
    End Sub
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements System.Collections.IComparer.Compare

        Dim compareResult As Integer = 0
        Dim listviewX As ListViewItem
        Dim listviewY As ListViewItem

        ' Cast the objects to be compared to ListViewItem objects
        listviewX = CType(x, ListViewItem)
        listviewY = CType(y, ListViewItem)

        ' When multi-sort is configured, every pair compares equal (0), so this sorter imposes no
        ' order of its own.
        If (Not bMultiSort) Then
            ' Perform the comparison
            compareResult = CompareItems(listviewX, listviewY)
        End If

        'Return the result of the comparison
        Return compareResult
    End Function
    ''' <summary>
    ''' The raw result is negated for Descending, and any other SortOrder (None) makes every pair
    ''' equal.
    ''' </summary>
    Protected Function CompareItems(ByVal listViewX As ListViewItem, _
                                    ByVal listViewY As ListViewItem) As Integer

        Dim compareResult As Integer
        ' Both items must have a subitem at ColumnToSort, otherwise SubItems throws.
        Dim nSortMode As SortType = Me.GetSortMethod(Me.ColumnToSort)

        'Compare the two items
        Dim strX As String = listViewX.SubItems(Me.ColumnToSort).Text
        Dim strY As String = listViewY.SubItems(Me.ColumnToSort).Text
        Dim bXisBlank As Boolean = False
        ' A "-" or whitespace-only cell counts as blank; only the Doubles branch uses these flags.
        If strX = LVSorter.BLANK_INDICATOR OrElse strX.Trim = "" Then bXisBlank = True
        Dim bYisBlank As Boolean = False
        If strY = LVSorter.BLANK_INDICATOR OrElse strY.Trim = "" Then bYisBlank = True

        ' SortSerialNumbers and SortStrings have no branch of their own and both fall through to
        ' the case-insensitive text comparison.
        If nSortMode = SortType.SortTimeStamps Then

            Dim dtX As New DateTime
            Dim dtY As New DateTime

            dtX = Me.GetDateTime(strX)

            dtY = Me.GetDateTime(strY)

            If DateTime.Compare(dtX, dtY) > 0 Then
                compareResult = 1
            ElseIf DateTime.Compare(dtX, dtY) = 0 Then
                compareResult = 0
            Else
                compareResult = -1
            End If

        ElseIf nSortMode = SortType.SortIntegers Then

            ' Text that CInt cannot convert, including "-" and blanks, stays at -999999 and sorts
            ' below every real value, which puts it at the bottom in the default Descending order.
            Dim nX As Integer = -999999
            Dim nY As Integer = -999999
            Try
                nX = CInt(listViewX.SubItems(Me.ColumnToSort).Text)
            Catch ex As Exception
                ' Do nothing

            End Try
            Try
                nY = CInt(listViewY.SubItems(Me.ColumnToSort).Text)
            Catch ex As Exception
                ' Do nothing

            End Try
            compareResult = ObjectCompare.Compare(nX, nY)

        ElseIf nSortMode = SortType.SortDoubles Then

            ' Blank cells skip the conversion and keep -999999, grouping them at the bottom in
            ' Descending order.
            Dim nX As Double = -999999
            Dim nY As Double = -999999
            Try
                If Not bXisBlank Then
                    nX = CDbl(listViewX.SubItems(Me.ColumnToSort).Text)
                End If
            Catch ex As Exception
                ' Do nothing
            End Try
            Try
                If Not bYisBlank Then
                    nY = CDbl(listViewY.SubItems(Me.ColumnToSort).Text)
                End If
            Catch ex As Exception
                ' Do nothing

            End Try
            compareResult = ObjectCompare.Compare(nX, nY)

        ElseIf nSortMode = SortType.SortAlgVersions Then

            Dim nX As Integer = GetAlgTotNum(listViewX.SubItems(Me.ColumnToSort).Text)
            Dim nY As Integer = GetAlgTotNum(listViewY.SubItems(Me.ColumnToSort).Text)

            compareResult = ObjectCompare.Compare(nX, nY)
        Else
            'Compare the two items
            compareResult = ObjectCompare.Compare(listViewX.SubItems(Me.ColumnToSort).Text, _
                                                  listViewY.SubItems(Me.ColumnToSort).Text)
        End If


        ' Calculate correct return value based
        ' on object comparison
        If Me.OrderOfSort = SortOrder.Ascending Then
            ' Ascending sort is selected, 
            ' return normal result of compare operation
            Return compareResult

        ElseIf Me.OrderOfSort = SortOrder.Descending Then
            ' Descending sort is selected, 
            ' return negative result of compare operation
            Return (-compareResult)

        Else
            ' Return '0' to indicate that they are equal
            Return 0

        End If
    End Function

    Public Property SortColumn() As Integer
        Get
            Return ColumnToSort
        End Get

        Set(ByVal Value As Integer)

            ColumnToSort = Value

        End Set
    End Property
    Public Property Order() As SortOrder
        Get
            Return OrderOfSort
        End Get

        Set(ByVal Value As SortOrder)

            OrderOfSort = Value
        End Set
    End Property
    Function GetDateTime(ByVal strTime As String) As DateTime
        Dim pTime As New DateTime
        Dim bExtracted As Boolean
        bExtracted = QuiQClubDataBase.ExtractTime(pTime, strTime)
        ' Text that ExtractTime cannot read becomes 1 Jan 2001, so it sorts as the oldest time.
        If Not bExtracted Then 'set it to an early date
            pTime = New DateTime(2001, 1, 1)
        End If
        Return pTime
    End Function


    ''' <summary>
    ''' Column numbers are positions in the ListView for each list type and must match its column
    ''' layout; any column not listed sorts as integers.
    ''' </summary>
    Protected Function GetSortMethod(ByVal nColToSort As Integer) As SortType
        Dim nSortMode As SortType = SortType.SortIntegers 'default
        If m_listType = LVType.ChargeOnly Then

            Select Case nColToSort
                Case 0
                    nSortMode = SortType.SortSerialNumbers
                Case 5
                    nSortMode = SortType.SortAlgVersions
                Case 13
                    nSortMode = SortType.SortDoubles
                Case 14
                    nSortMode = SortType.SortDoubles
                Case 15
                    nSortMode = SortType.SortDoubles
                Case 12
                    nSortMode = SortType.SortStrings
                Case 4
                    nSortMode = SortType.SortDoubles
                Case Else
                    nSortMode = SortType.SortIntegers
            End Select
        ElseIf m_listType = LVType.SystemOnly Then

            Select Case nColToSort
                Case 0
                    nSortMode = SortType.SortSerialNumbers
                Case 5
                    nSortMode = SortType.SortTimeStamps
                Case 3
                    nSortMode = SortType.SortStrings
                Case 4
                    nSortMode = SortType.SortAlgVersions
                Case 7
                    nSortMode = SortType.SortStrings
                Case Else
                    nSortMode = SortType.SortIntegers
            End Select

        Else
            'LVType.Both So all the columns are included - not likely to occur
            'Basically just need to assign SortType based on each column number
            Select Case nColToSort
                Case 0
                    nSortMode = SortType.SortSerialNumbers
                Case 5
                    nSortMode = SortType.SortAlgVersions
                Case 6
                    nSortMode = SortType.SortTimeStamps
                Case 7
                    nSortMode = SortType.SortStrings
                Case 8
                    nSortMode = SortType.SortStrings
                Case 9
                    nSortMode = SortType.SortStrings
                Case 17
                    nSortMode = SortType.SortDoubles
                Case 18
                    nSortMode = SortType.SortDoubles
                Case 19
                    nSortMode = SortType.SortDoubles
                Case 16
                    nSortMode = SortType.SortStrings
                Case 4   ' initial formation open circuit voltage is double
                    nSortMode = SortType.SortDoubles
                Case Else
                    nSortMode = SortType.SortIntegers
            End Select
        End If

        Return nSortMode

    End Function

    Private Function GetAlgTotNum(ByVal strAlg As String) As Integer
        'The strAlg will be in V2.26 format (for version) or 8-V2.26 (for combined alg and ver)
        'We would like to parse this string for comparison purposes where
        'The first number is the highest denomination in the conversion
        'The sequence of numbers after the . is the next higher denomination
        '8-V2.26 will become 8 * (256 * 256) + 2 * 256 + 26
        '     =        524826


        'First, split the string using "-" to find the algorithm (if there)
        Dim strInfo() As String = Split(strAlg, "-")
        ' A string without "-", such as a bare "V2.26", is a version alone: its algorithm part
        ' counts as 0.
        If (strInfo.GetUpperBound(0) < 1) Then
            strInfo = New String() {"0", strAlg}
        End If

        'strInfo(0) should be the alg number
        Dim nAlg As Integer = 0
        ' An unreadable algorithm part leaves nAlg at 0.
        Try
            nAlg = Convert.ToInt32(strInfo(0))
        Catch ex As Exception

        End Try

        Dim strVer() As String = Split(strInfo(1), ".")  '2.26
        'Trim the strVer(0)
        Dim strTemp As String
        Dim nVerMaj As Integer = 0
        Dim nVerMin As Integer = 0

        ' A failed conversion leaves every later part at 0; a bad major also keeps minor at 0, and
        ' a version with no "." leaves minor at 0.
        Try
            ' InStr is 1-based and returns 0 when there is no "v", so Right keeps everything after
            ' the "v", or the whole text if none: "V2" gives position 1, length 2, keeping the 1
            ' char "2".
            Dim intVersionFound As Integer = InStr(strVer(0).ToLower(), "v")
            Dim iLength As Integer = strVer(0).Length()
            strTemp = Microsoft.VisualBasic.Strings.Right(strVer(0).ToLower(), iLength - intVersionFound)
            nVerMaj = Convert.ToInt32(strTemp)
            nVerMin = Convert.ToInt32(strVer(1))
        Catch ex As Exception

        End Try
        'And then algorithm value
        Return nVerMin + (256 * nVerMaj) + (65536 * nAlg)

    End Function
    ' Specify the column to be sorted
    Private ColumnToSort As Integer
    Private OrderOfSort As SortOrder
    ' Case insensitive comparer object
    Private ObjectCompare As CaseInsensitiveComparer
    Public MultiSortOrder As SortOrder
    Private m_listType As LVType

End Class
