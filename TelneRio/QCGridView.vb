' Shared base for the event grids. Subclasses supply Display and GetFromDB, and Init wires them
' together: it stores the database and charger, stops users adding or deleting rows, clears the
' grid and loads data. The database, charger and event lists are Shared, so every grid instance
' uses the objects from the latest Init and the data from the latest load. SetupDataGridView and
' the Refresh methods only write a trace line unless a subclass overrides them.
Imports TorvaNo.QuiqUtilities
Imports TorvaNo.Communications
Imports TelneRio.QuiQClubDataBase

''' <summary>
''' Base class for the event grid views
''' </summary>
''' <remarks>Abstract base class</remarks>
<CLSCompliant(False)>
Public MustInherit Class QCGridView

    Protected m_nSortColumn As Integer = -1

    Public Enum GeneralEventType
        EVT_CHARGEEVENT = 0
        EVT_SYSTEMEVENT
    End Enum


#Region "Db Utilities"
    Public Delegate Sub RefreshCallBack()
    Public Const FIELD_NOTAPPLICABLE = "-"

    ''' <summary>
    ''' Shared by all instances. A GetFromDB override replaces the whole list, so a reload in one
    ''' grid changes what any other grid shows on its next Display.
    ''' </summary>
    Protected Shared m_listSystemEvents As List(Of SystemEventStruct)
    Protected Shared m_listChargeEvents As List(Of ChargeEventStruct)
    Protected Shared m_db As QuiQClubDataBase = Nothing
    Protected Shared m_charger As AbstractCharger = Nothing

#End Region

    Protected Const CWIDTH_SERIALNUM As Integer = 170
    Protected Const CWIDTH_TIMESTAMP As Integer = 160
    Protected Const CWIDTH_EVENTTYPE As Integer = 100

    Public MustOverride Sub Display()
    Public MustOverride Function GetFromDB() As Boolean

    Public Overridable Sub SetupDataGridView()
        Trace.WriteLine("No Setup Datagrid functionality")
    End Sub

    ''' <summary>
    ''' m_db is set before GetFromDB because the overrides query it, and ClearAll runs first so old
    ''' rows are gone. Nothing is drawn here, so callers must run Display afterwards.
    ''' </summary>
    Public Overridable Sub Init(ByRef db As QuiQClubDataBase, ByRef charger As AbstractCharger)
        m_db = db
        m_charger = charger
        AllowUserToAddRows = False
        AllowUserToDeleteRows = False
        ClearAll()
        GetFromDB()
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
        Rows.Clear()
    End Sub

    ''' <summary>
    ''' Get string representing Alg ID-version
    ''' </summary>
    ''' <param name="nID">ID number</param>
    ''' <param name="nVer">Version stored as 256 * major + minor, eg. Version 3.05 would be written as 3 * 256 + 5 = 0x305</param>
    Protected Function GetAlgIDVerString(ByVal nID As Integer, ByVal nVer As Integer) As String
        Dim strRet As String = "ERROR"
        Try
            ' An ID and version that are both zero show the same "-" placeholder as
            ' FIELD_NOTAPPLICABLE.
            If nID = 0 AndAlso nVer = 0 Then
                strRet = "-"
            Else
                ' The major part is nVer \ 256 and the minor part is the low byte. For example,
                ' nID 7 with nVer 773 (0x305) gives 3 and 5, so the text is "7-v3.05". D2 pads the
                ' minor part to two digits.
                strRet = String.Format("{0:D}-v{1:D1}.{2:D2}", nID, nVer \ 256, nVer And &HFF)
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

        Return strRet

    End Function

    Private Sub DataGridView1_ColumnHeaderMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Me.ColumnHeaderMouseClick
        Try
            Trace.WriteLine("GridView base handler")
        Catch ex As Exception
            Trace.WriteLine("GridView base handler exception - " & ex.Message.ToString)
        End Try
    End Sub
End Class
