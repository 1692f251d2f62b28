''' <summary>
''' List box whose Sort orders algorithm file names by number: ID, then major, then minor version.
''' For example, "algid5-v10_0.enc" sorts after "algid5-v9_2.enc".
''' </summary>
Public Class AlgListBox
    Inherits System.Windows.Forms.ListBox

    Private Const STR_ALGID As String = "algid"
    Private Const STR_DASHV As String = "-v"
    Private Const STR_UNDERV As String = "_v"
    Private Const STR_UNDER As String = "_"
    Private Const STR_PERIOD As String = "."
    Private Const STR_PERIODENC As String = ".enc"

    <System.Runtime.InteropServices.DllImport("user32")> _
    Private Shared Function GetWindow(ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
    End Function

    ''' <summary>
    ''' Sort is Protected, so this lets callers reorder the items when they choose.
    ''' </summary>
    Public Sub DoSort()
        Call Sort()
    End Sub
    'Sort function, which uses a Bubble Sort to sort the Items collection.
    Protected Overrides Sub Sort()
        If Me.Items.Count > 1 Then
            Dim nIndex As Integer
            Dim bSwapped As Boolean

            '--This is a Bubble sort
            'It moves through the Items collection from
            'the top.  It swaps a value with the one immediately
            'following it if the value is greater than the
            'one following it.  It continues to swap values if
            'needed until it has gotten to the end of the collection.
            'The logic is that, after each iteration, the last
            'value has to be the highest.
            'If no swap occurs, then the list is sorted.
            Do
                bSwapped = False
                For nIndex = 0 To Me.Items.Count - 2
                    ' Names that fail to parse never swap, so they keep their index and other
                    ' items cannot pass them.
                    If (Me.SwapIfNeeded(Me.Items.Item(nIndex).ToString _
                                 , Me.Items.Item(nIndex + 1).ToString, nIndex)) Then
                        bSwapped = True
                    End If 'SwapIfNeeded
                Next
            Loop Until bSwapped = False  'Keep looping until no swap occurs
        End If
    End Sub
    'Helper function that compares the two passed-in values
    'and swaps them if the first is greater than the second
    'Returns True if the values were swapped
    Private Function SwapIfNeeded(ByVal strFirst As String,
                                 ByVal strSecond As String,
                                 ByVal nIdx As Integer) As Boolean
        ' Equal keys never swap, which keeps their order and lets the loop end.
        If (Me.IsGreater(strFirst, strSecond)) Then
            Dim strHold As Object = Me.Items.Item(nIdx)
            Me.Items.Item(nIdx) = Me.Items.Item(nIdx + 1)
            Me.Items.Item(nIdx + 1) = strHold
            Return True
        Else
            Return False
        End If
    End Function
    Private Function IsGreater(ByVal strFirst As String,
                       ByVal strSecond As String) As Boolean
        Dim nFirstID As Integer = 0
        Dim nSecondID As Integer = 0
        Dim nFirstMaj As Integer = 0
        Dim nFirstMin As Integer = 0
        Dim nSecondMaj As Integer = 0
        Dim nSecondMin As Integer = 0

        nSecondID = 0
        nSecondMaj = 0
        nSecondMin = 0

        If (Me.GetAlgNumbers(strFirst, nFirstID, nFirstMaj, nFirstMin) AndAlso
                Me.GetAlgNumbers(strSecond, nSecondID, nSecondMaj, nSecondMin)) Then
            'First check algorithm number
            If (nFirstID > nSecondID) Then Return True
            If (nFirstID < nSecondID) Then Return False
            'Then check major version
            If (nFirstMaj > nSecondMaj) Then Return True
            If (nFirstMaj < nSecondMaj) Then Return False
            'Then check minor version
            If (nFirstMin > nSecondMin) Then Return True
            If (nFirstMin <= nSecondMin) Then Return False

        Else : Return False
        End If

    End Function
    Private Function GetAlgNumbers(ByVal strVal As String,
                        ByRef nID As Integer,
                        ByRef nMaj As Integer,
                        ByRef nMin As Integer) As Boolean
        Dim strAlg As String = LCase(strVal)

        ' "algid" may appear anywhere, but the ID is read from position 6, so the name must start
        ' with it.
        If (InStr(strAlg, STR_ALGID) < 1) Then Return False

        ' "-v" is tried before "_v". nPos1 is the 1-based position of its dash or underscore.
        Dim nPos1 As Integer = InStr(strAlg, STR_DASHV)
        If (nPos1 < 1) Then
            nPos1 = InStr(strAlg, STR_UNDERV)
            If (nPos1 < 1) Then Return False
        End If

        ' strSub starts at the "v", so positions in it are offset by nPos1. With
        ' "algid12-v3_4.enc", nPos1 is 8, strSub is "v3_4.enc", "_" is at 3 and nPos2 is 11.
        Dim strSub As String = Microsoft.VisualBasic.Right(strAlg, strAlg.Length - nPos1)
        Dim nPos2 As Integer = InStr(strSub, STR_UNDER)

        If (nPos2 < 1) Then
            nPos2 = InStr(strSub, STR_PERIOD)
            If (nPos2 < 1) Then Return False
        End If
        nPos2 += nPos1

        ' The minor version runs up to the first ".enc", at 13 in the example, which gives ID
        ' "12", major "3" and minor "4".
        Dim nPos3 As Integer = InStr(strAlg, STR_PERIODENC)
        If (nPos3 < 1) Then Return False


        Dim nIDPos As Integer = STR_ALGID.Length + 1
        ' Non-numeric parts, or a negative Mid length when ".enc" comes before the separator,
        ' raise here and give False.
        Try
            Dim strID As String = Microsoft.VisualBasic.Mid(strAlg, nIDPos, nPos1 - nIDPos)
            Dim strMaj As String = Microsoft.VisualBasic.Mid(strAlg, nPos1 + 2, nPos2 - (nPos1 + 2))
            Dim strMin As String = Microsoft.VisualBasic.Mid(strAlg, nPos2 + 1, nPos3 - (nPos2 + 1))

            If (IsNothing(strID) Or IsNothing(strMin) Or IsNothing(strMaj)) Then Return False
            If (strID = "" Or strMaj = "" Or strMin = "") Then Return False

            nID = Convert.ToInt32(strID)
            nMaj = Convert.ToInt32(strMaj)
            nMin = Convert.ToInt32(strMin)

        Catch ex As Exception
            Trace.WriteLine("Could not parse " & strVal & " - " & ex.Message)
            Return False
        End Try

        Return True
    End Function

End Class
