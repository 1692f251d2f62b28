''' <summary>
''' Sorts the columns of the data displayed in table
''' </summary>
''' <remarks>
''' Based on an abstract class but more straightforward sort class can be derived by 
''' overriding just the GetSortMethod function to load in the types of the parameters in each column of the table
''' </remarks>
<CLSCompliant(False)> _
Public MustInherit Class GridSort
    Implements IComparer

    ''' <summary>
    ''' SortStrings and SortSerialNumbers have no branch of their own in CompareItems; both fall
    ''' through to the case-insensitive text compare.
    ''' </summary>
    Public Enum SortType
        SortIntegers = 0
        SortDoubles = 1
        SortStrings = 2
        SortTimeStamps = 3
        SortSerialNumbers = 4
        SortAlgVersions = 5
    End Enum


    Protected nColumnToSort As Integer = -1
    Protected orderToSort As SortOrder = SortOrder.None
    ''' <summary>
    ''' Created with the current thread culture, so text order follows the culture the program
    ''' runs under.
    ''' </summary>
    Protected ObjectCompare As CaseInsensitiveComparer = New CaseInsensitiveComparer()

    ''' <summary>Get sort comparer method based on column index</summary>
    ''' <param name="nColToSort">column index of data</param>
    ''' <returns>sort comparer method of column</returns>
    Protected MustOverride Function GetSortMethod(ByVal nColToSort As Integer) As SortType


    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="nColSort">column index to sort</param>
    ''' <param name="order">ascending or descending sort</param>
    Sub New(ByVal nColSort As Integer, ByVal order As SortOrder)
        nColumnToSort = nColSort
        orderToSort = order
    End Sub

    ''' <summary>
    ''' Compare is the main comparison routine, called by system functions
    ''' </summary>
    ''' <param name="x">first object to compare</param>
    ''' <param name="y">second object to compare</param>
    ''' <returns>less than 0 if x is less than y, 0 if x equals y, greater than 0 if x is greater than y</returns>
    ''' <remarks>This routine sets up the variables for the CompareItems routine</remarks>
    Public Overridable Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' Both objects must be DataGridViewRow, and nColumnToSort must be a valid cell index
        ' in each row; anything else throws here.
        Dim xItem As Object = CType(x, DataGridViewRow).Cells(nColumnToSort).Value
        Dim yItem As Object = CType(y, DataGridViewRow).Cells(nColumnToSort).Value

        ' get the overall result
        Return CompareItems(xItem, yItem)
    End Function


    Protected Overridable Function CompareItems(ByVal x As Object, ByVal y As Object) As Integer
        ' get the type of sort algorithm depending on which column is being sorted
        Dim sortMethod As SortType = GetSortMethod(nColumnToSort)

        ' Every cell is compared through its text form, so the numeric and date branches parse
        ' that text again.
        Dim strX As String = CStr(x)
        Dim strY As String = CStr(y)

        ' check to see if either string is a null string
        Dim bItemXNull As Boolean = False
        ' A lone "-" or a blank cell counts as empty. Only the integer and double branches use
        ' this flag; the text and timestamp branches see the raw string.
        If strX = "-" OrElse strX.Trim = "" Then bItemXNull = True
        Dim bItemYNull As Boolean = False
        If strY = "-" OrElse strY.Trim = "" Then bItemYNull = True

        ' do the actual compare
        Dim result As Integer

        If sortMethod = SortType.SortTimeStamps Then
            Dim xDate As DateTime = GetDateTime(strX)
            Dim yDate As DateTime = GetDateTime(strY)

            result = DateTime.Compare(xDate, yDate)
        ElseIf sortMethod = SortType.SortIntegers Then
            ' Empty or unparseable cells keep -999999, so they sort before any larger value in
            ' ascending order and after it in descending order. A real value below -999999
            ' would sort ahead of them.
            Dim intX As Integer = -999999
            Dim intY As Integer = -999999

            Try
                ' CInt rounds half to even, so "2.5" gives 2 and "3.5" gives 4; equal rounded
                ' values compare as equal.
                If Not bItemXNull Then intX = CInt(strX)
            Catch excpt As Exception
            End Try
            Try
                If Not bItemYNull Then intY = CInt(strY)
            Catch excpt As Exception
            End Try

            result = intX.CompareTo(intY)
        ElseIf sortMethod = SortType.SortDoubles Then
            Dim dblX As Double = -999999.0
            Dim dblY As Double = -999999.0

            Try
                ' CDbl parses with the current culture, so the decimal separator in the cell
                ' must match it.
                If Not bItemXNull Then dblX = CDbl(strX)
            Catch excpt As Exception
            End Try
            Try
                If Not bItemYNull Then dblY = CDbl(strY)
            Catch excpt As Exception
            End Try

            result = dblX.CompareTo(dblY)
        ElseIf sortMethod = SortType.SortAlgVersions Then
            ' Versions compare by one packed number, not as text, so "1-v2.10" sorts after
            ' "1-v2.9".
            Dim intTotNumAlgX As Integer = GetAlgTotNum(strX)
            Dim intTotNumAlgY As Integer = GetAlgTotNum(strY)

            result = intTotNumAlgX.CompareTo(intTotNumAlgY)
        Else
            ' string, serial number or other sort, just call the main comparison
            result = ObjectCompare.Compare(strX, strY)
        End If


        ' With SortOrder.None every pair compares equal, so the grid is left with no defined
        ' order.
        If orderToSort = SortOrder.Ascending Then
            Return result
        ElseIf orderToSort = SortOrder.Descending Then
            Return (-result)
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Expects "type-vVersion.sub". For example, "3-v2.5" gives 5 + 256*2 + 65536*3 = 197125.
    ''' Text with no "-" gives 0, and any parts after the second "-" are ignored.
    ''' </summary>
    Protected Overridable Function GetAlgTotNum(ByVal strAlg As String) As Integer
        Dim arrStrAlg As String() = Split(strAlg, "-")
        If arrStrAlg.GetUpperBound(0) < 1 Then
            Return 0
        End If

        Dim intAlgType As Integer = 0
        Try
            intAlgType = Convert.ToInt32(arrStrAlg(0))
        Catch excpt As Exception
        End Try

        ' When there is no "." the sub-version read throws inside the Try. Version is already
        ' set by then, so "1-v4" packs as version 4, sub 0.
        Dim arrStrVers As String() = Split(arrStrAlg(1), ".")

        Dim intVers As Integer = 0
        Dim intSubVers As Integer = 0

        Try
            ' With no "v" InStr returns 0 and Right keeps the whole part, so "3-2.5" packs the
            ' same as "3-v2.5".
            Dim intIndex As Integer = InStr(arrStrVers(0).ToLower(), "v")
            Dim intLen As Integer = arrStrVers(0).Length
            Dim strNum As String = Right(arrStrVers(0).ToLower(), intLen - intIndex)
            intVers = Convert.ToInt32(strNum)
            intSubVers = Convert.ToInt32(arrStrVers(1))
        Catch excpt As Exception
        End Try

        ' The order only holds while sub-version and version stay below 256; 1.256 packs the
        ' same as 2.0. The type must stay below 32768 for the result to fit in Integer.
        Return intSubVers + 256 * intVers + 65536 * intAlgType
    End Function


    ''' <summary>converts the string version of the time (date) to a datetime object</summary>
    ''' <param name="strTime">timestamp string to be converted to (upload and creation timestamps)</param>
    ''' <returns>Datetime object. if invalid string, returns 2001,1,1 datetime value, ignored since 2001 is an invalid charger time</returns>
    Protected Overridable Function GetDateTime(ByVal strTime As String) As DateTime
        Dim sqlDateTime As DateTime = Nothing

        ' Unreadable timestamps become 1 Jan 2001, so they sort before any later time when
        ' ascending.
        If Not QuiQClubDataBase.ExtractTime(sqlDateTime, strTime) Then
            sqlDateTime = New DateTime(2001, 1, 1)
        End If

        Return sqlDateTime
    End Function

End Class

''' <summary>
''' Sorts the columns of the data displayed in table
''' </summary>
''' <remarks>
''' Based on an abstract class but more straightforward sort class can be derived by 
''' overriding just the GetSortMethod function to load in the types of the parameters in each column of the table
''' </remarks>
<CLSCompliant(False)> _
Public Class GridChargeSort : Inherits GridSort

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="nColSort">column index to sort</param>
    ''' <param name="order">ascending or descending sort</param>
    Public Sub New(ByVal nColSort As Integer, ByVal order As SortOrder)
        MyBase.New(nColSort, order)
    End Sub

    ''' <summary>Get sort comparer method based on column index</summary>
    ''' <param name="nColToSort">column index of data</param>
    ''' <returns>sort comparer method of column</returns>
    Protected Overrides Function GetSortMethod(ByVal nColToSort As Integer) As SortType
        ' Indices must match the charge table's column layout. Any column not listed here is
        ' parsed as an integer.
        Dim sortMethod As SortType = SortType.SortIntegers

        Select Case nColToSort
            Case 0
                sortMethod = SortType.SortSerialNumbers
            Case 5
                sortMethod = SortType.SortAlgVersions
            Case 13, 14, 15
                sortMethod = SortType.SortDoubles
            Case 12
                sortMethod = SortType.SortStrings
            Case 4
                sortMethod = SortType.SortDoubles
            Case Else
                sortMethod = SortType.SortIntegers
        End Select
        Return sortMethod
    End Function
End Class

''' <summary>
''' Sorts the columns of the data displayed in table
''' </summary>
''' <remarks>
''' Based on an abstract class but more straightforward sort class can be derived by 
''' overriding just the GetSortMethod function to load in the types of the parameters in each column of the table
''' </remarks>
<CLSCompliant(False)> _
Public Class GridSystemSort : Inherits GridSort

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="nColSort">column index to sort</param>
    ''' <param name="order">ascending or descending sort</param>
    Public Sub New(ByVal nColSort As Integer, ByVal order As SortOrder)
        MyBase.New(nColSort, order)
    End Sub

    ''' <summary>Get sort comparer method based on column index</summary>
    ''' <param name="nColToSort">column index of data</param>
    ''' <returns>sort comparer method of column</returns>
    Protected Overrides Function GetSortMethod(ByVal nColToSort As Integer) As SortType
        ' Indices must match the system table's column layout. Unlisted columns sort as
        ' integers.
        Dim sortMethod As SortType = SortType.SortIntegers

        Select Case nColToSort
            Case 0
                sortMethod = SortType.SortSerialNumbers
            Case 5
                sortMethod = SortType.SortTimeStamps
            Case 3
                sortMethod = SortType.SortStrings
            Case 4
                sortMethod = SortType.SortAlgVersions
            Case 7
                sortMethod = SortType.SortStrings
            Case Else
                sortMethod = SortType.SortIntegers
        End Select
        Return sortMethod
    End Function
End Class

''' <summary>
''' Sorts the columns of the data displayed in table
''' </summary>
''' <remarks>
''' Based on an abstract class but more straightforward sort class can be derived by 
''' overriding just the GetSortMethod function to load in the types of the parameters in each column of the table
''' </remarks>
<CLSCompliant(False)> _
Public Class GridAllSort : Inherits GridSort

    Protected m_bInit As Boolean = False

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="nColSort">column index to sort</param>
    ''' <param name="order">ascending or descending sort</param>
    Public Sub New(ByVal nColSort As Integer, ByVal order As SortOrder, Optional ByVal bInit As Boolean = False)
        MyBase.New(nColSort, order)
        m_bInit = bInit
    End Sub

    ''' <summary>Get sort comparer method based on column index</summary>
    ''' <param name="nColToSort">column index of data</param>
    ''' <returns>sort comparer method of column</returns>
    Protected Overrides Function GetSortMethod(ByVal nColToSort As Integer) As SortType
        Dim sortMethod As SortType = SortType.SortIntegers

        ' Select Case uses the first matching case. The explicit cases and the 10 To 16 range
        ' do not overlap, so no order between them matters.
        Select Case nColToSort
            Case 0
                sortMethod = SortType.SortSerialNumbers
            Case 5
                sortMethod = SortType.SortAlgVersions
            Case 2
                sortMethod = SortType.SortTimeStamps
            Case 6
                sortMethod = SortType.SortTimeStamps
            Case 7
                sortMethod = SortType.SortStrings
            Case 8
                sortMethod = SortType.SortStrings
            Case 9
                sortMethod = SortType.SortStrings
            Case 17
                sortMethod = SortType.SortDoubles
            Case 18
                sortMethod = SortType.SortDoubles
            Case 19
                sortMethod = SortType.SortStrings
            Case 10 To 16
                sortMethod = SortType.SortStrings
            Case 20, 3, 21, 4
                sortMethod = SortType.SortDoubles
            Case Else
                sortMethod = SortType.SortIntegers
        End Select
        Return sortMethod
    End Function
End Class

''' <summary>
''' Cell entry with its upload time used to find the cell to highlight
''' </summary>
Public Class HighlightMax
    Public nCell As Integer
    Public nEventID As Integer
    Public dTime As DateTime
    Public strTotalAH As String

    Public Sub New(ByVal nCell As Integer, ByVal nEventID As Integer, ByVal strUploadTime As String, ByVal strTotalAH As String)
        Me.nCell = nCell
        Me.nEventID = nEventID

        Dim uploadTime As DateTime = Nothing
        ' An unreadable upload time becomes 1 Jan 2001, so HighlightMaxComparer places the
        ' entry after every later one.
        If Not QuiQClubDataBase.ExtractTime(uploadTime, strUploadTime) Then
            uploadTime = New DateTime(2001, 1, 1)
        End If
        dTime = uploadTime

        Me.strTotalAH = strTotalAH
    End Sub

    ''' <summary>Gets the cell of the first entry that has a total AH value</summary>
    ''' <param name="listArr">sorted list of entries</param>
    ''' <returns>cell index, -1 if the list is empty</returns>
    Public Shared Function GetMaxCell(ByVal listArr As List(Of HighlightMax)) As Integer
        ' The list should already be sorted by HighlightMaxComparer so that the first usable
        ' entry is the latest.
        Dim nMaxCell As Integer = -1

        If listArr.Count > 0 Then
            For i As Integer = 0 To listArr.Count - 1
                ' The cell is taken before the check. If no entry has a total AH, the last
                ' entry's cell is returned, not -1.
                nMaxCell = listArr(i).nCell
                Dim strAH As String = listArr(i).strTotalAH.Trim()
                If strAH <> "-" AndAlso strAH <> "" Then
                    Exit For
                End If
            Next
        End If

        Return nMaxCell
    End Function
End Class

''' <summary>
''' Sorts highlight entries by time and event id, latest first
''' </summary>
Public Class HighlightMaxComparer
    Implements IComparer(Of HighlightMax)

    Public Sub New()

    End Sub

    Public Function Compare(ByVal x As HighlightMax, ByVal y As HighlightMax) As Integer Implements IComparer(Of HighlightMax).Compare
        Dim result As Integer = 0

        ' Entries are ordered by time, then by event ID when times are equal. The sign is
        ' flipped below so the latest comes first.
        If DateTime.Compare(x.dTime, y.dTime) = 0 Then
            If x.nEventID > y.nEventID Then
                result = 1
            ElseIf x.nEventID < y.nEventID Then
                result = -1
            End If
        ElseIf DateTime.Compare(x.dTime, y.dTime) > 0 Then
            result = 1
        Else
            result = -1
        End If

        If result <> 0 Then
            Return (-result)
        End If

        Return result
    End Function
End Class
