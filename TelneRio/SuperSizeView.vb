' Shows a resizable chart of logged voltage and current for one serial number, and opens extra
' NumberView and LEDIndicators windows on request. Load pulls the entries so far, fills both combo
' boxes, builds the chart, subscribes to the log's MoreDataAvailable event, lays out the controls
' and only then sets the initialized flag. Later log events are marshalled onto the UI thread, and
' each one appends newly fetched entries to m_data and redraws. GetData, ResetData and the handler
' removal at closing all take the same mutex. Changing either axis combo rebuilds the chart.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Windows.Forms.DataVisualization.Charting

Public Class SuperSizeView

#Region " Constructor "

    Public Sub New(ByRef dlg As MainDialog, ByRef binLog As BinaryLogging, ByVal strSN As String, ByVal bVoltFiltered As Boolean)
        MyBase.New()

        'This call is needed by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        m_dlgMain = dlg
        m_binLog = binLog
        m_bVoltFiltered = bVoltFiltered

        ' A null or blank serial number leaves m_strSN at "UNKNOWN", which then shows in the chart
        ' title.
        If ((Not IsNothing(strSN)) AndAlso (strSN.Trim <> "")) Then
            m_strSN = strSN
        End If
    End Sub

#End Region

#Region " Member Variables "

    Public Delegate Sub GetDataCallBack()
    Friend WithEvents m_dlgMain As MainDialog = Nothing
    Friend WithEvents m_binLog As BinaryLogging = Nothing
    Private shutDownMutex As New Threading.Mutex
    ''' <summary>
    ''' Passed to GetMoreData as the position to read from.
    ''' </summary>
    Private nNumPointsSoFar As Integer = 0

    ' for voltage num view
    Private m_voltDisplay As NumberView = Nothing
    Private m_ledIndicators As LEDIndicators = Nothing

    ' for chart sizing
    Private m_dBigRectF As RectangleF
    Private m_dSmallRectF As RectangleF

    ''' <summary>
    ''' Stays False until Load finishes, so size and combo events raised during setup skip layout
    ''' and rebuild work.
    ''' </summary>
    Private m_bDialogInitialized As Boolean = False
    Private m_bVoltFiltered As Boolean = True

    ''' <summary>
    ''' Every fetched entry is kept and the whole list is handed to the chart on each update; only
    ''' ResetData trims it.
    ''' </summary>
    Private m_data As New List(Of BinaryLogging.BinLogEntry)
    Private m_strSN As String = "UNKNOWN"

    Private m_dlgChargeTime As NumberView = Nothing
    Private m_dlgTempCompVoltage As NumberView = Nothing
    Private m_dlgFilteredVoltage As NumberView = Nothing
    Private m_dlgCurrent As NumberView = Nothing
    Private m_dlgAmpHours As NumberView = Nothing
    Private m_dlgTempInternal As NumberView = Nothing
    Private m_dlgTempBattery As NumberView = Nothing

#End Region

#Region " Inherited Functions "
#End Region

#Region " Interface Functions "

    Public Sub DisplayValue(ByVal dValue As Double)
    End Sub

    ''' <summary>
    ''' Log events may arrive on a non-UI thread; Invoke runs GetData on the UI thread and blocks
    ''' the caller until it finishes.
    ''' </summary>
    Public Sub MoreChartData(ByVal logEntry As BinaryLogging.BinLogEntry)
        If (Me.InvokeRequired) Then

            Dim d As New GetDataCallBack(AddressOf GetData)
            Me.Invoke(d, New Object() {})

        Else

            GetData()

        End If
    End Sub

#End Region

#Region " Member Functions "

    Private Sub SuperSizeView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetData()
        InitTimeComboBox()
        InitVAComboBox()
        InitChart()
        ' Subscribed only after the first GetData and InitChart, so no event can redraw a chart
        ' that is not yet set up.
        AddHandler m_binLog.MoreDataAvailable, AddressOf MoreChartData
        ResizeDisplay()
        DisplayLEDIndicators(True)
        m_bDialogInitialized = True
    End Sub

    ''' <summary>
    ''' Only the large chart's chart areas are cleared; footerChart is left as it is.
    ''' </summary>
    Private Sub ClearCharts()
        'for now just clear out the main one
        largeChart.ChartAreas.Clear()
    End Sub

    ''' <summary>
    ''' Clears first, then fetches, so InitChart rebuilds with the new axis limits and the current
    ''' proportions.
    ''' </summary>
    Private Sub ReInitChart()
        ClearCharts()
        GetData()
        InitChart()
    End Sub

    ''' <summary>
    ''' Stacks the controls upward from the large chart's bottom-right corner. For example, with the
    ''' chart bottom at 600, the reset button sits at 470, the time combo at 525 and the Y combo at
    ''' 580, and each label sits 20 pixels above its combo.
    ''' </summary>
    Private Sub RePositionComboBoxes(ByVal nTop As Integer, ByVal nLeft As Integer)
        btnReset.Top = nTop - 130
        btnReset.Left = nLeft + 10

        cbTimeAxis.Top = nTop - 75
        cbTimeAxis.Left = nLeft + 10

        lblSetXTime.Top = cbTimeAxis.Top - 20
        lblSetXTime.Left = cbTimeAxis.Left

        cbYAxis.Top = nTop - 20
        cbYAxis.Left = nLeft + 10

        lblSetY.Top = cbYAxis.Top - 20
        lblSetY.Left = cbYAxis.Left
    End Sub

    ''' <summary>
    ''' Turns fractions back into pixels using the outer form size. For example, the rectangle (0.1,
    ''' 0.05, 0.8, 0.6) on a 1000x800 form gives left 100, top 40, width 800 and height 480.
    ''' </summary>
    Private Sub ResizeChart(ByRef chart As Windows.Forms.DataVisualization.Charting.Chart, _
                            ByVal scaleRect As RectangleF)
        Dim resizeRect As New RectangleF(scaleRect.Left * Me.Size.Width, _
                                         scaleRect.Top * Me.Size.Height, _
                                         scaleRect.Width * Me.Size.Width, _
                                         scaleRect.Height * Me.Size.Height)

        chart.Top = CInt(resizeRect.Top)
        chart.Left = CInt(resizeRect.Left)
        chart.Width = CInt(resizeRect.Width)
        chart.Height = CInt(resizeRect.Height)
    End Sub

    ''' <summary>
    ''' The inverse of ResizeChart: a chart at left 100 and width 800 on a 1000-wide form yields a
    ''' left of 0.1 and a width of 0.8.
    ''' </summary>
    Private Function GetScaleRectangle(ByRef chart As Windows.Forms.DataVisualization.Charting.Chart) As RectangleF
        Dim displayRect As RectangleF = chart.Bounds
        Return New RectangleF(displayRect.Left / Me.Size.Width, _
                              displayRect.Top / Me.Size.Height, _
                              displayRect.Width / Me.Size.Width, _
                              displayRect.Height / Me.Size.Height)
    End Function

    ''' <summary>
    ''' Falls back to 2 hours if nothing is selected, because SelectedIndex -1 makes the Items
    ''' lookup throw, or if the item is not a number.
    ''' </summary>
    Private Function GetComboHours() As Integer
        Dim nHours As Integer = 2
        Try
            Dim strVal As String = CStr(cbTimeAxis.Items(cbTimeAxis.SelectedIndex))
            nHours = CInt(strVal)
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

        Return nHours
    End Function

    Private Sub InitTimeComboBox()
        cbTimeAxis.Items.Clear()
        cbTimeAxis.Items.Add("1")
        cbTimeAxis.Items.Add("2")
        cbTimeAxis.Items.Add("4")
        cbTimeAxis.Items.Add("8")
        cbTimeAxis.Items.Add("12")
        cbTimeAxis.Items.Add("24")
        ' Setting the index here raises SelectedIndexChanged, but the initialized flag is still
        ' False, so no rebuild happens.
        cbTimeAxis.SelectedIndex = 1
    End Sub

    Private Sub InitVAComboBox()
        cbYAxis.Items.Clear()
        cbYAxis.Items.Add("100V,20A")
        cbYAxis.Items.Add("50V,40A")
        cbYAxis.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Proportions are recaptured from the charts' current bounds on every build, including
    ''' rebuilds after an axis change.
    ''' </summary>
    Private Sub InitChart()
        m_dBigRectF = GetScaleRectangle((largeChart))
        m_dSmallRectF = GetScaleRectangle((footerChart))

        Dim strTitle As String = String.Format("Voltage and Current for {0}", _
                                               m_strSN)
        ' The time span is given in seconds: selecting "4" gives 4 * 3600 = 14400.
        largeChart.Init(strTitle, _
                        True, True, _
                        GetComboHours() * (60 * 60), _
                        GetVLimit(), GetALimit(), _
                        m_bVoltFiltered)
    End Sub

    ''' <summary>
    ''' Must match the combo text: index 0 ("100V,20A") gives 20 A and any other index gives 40 A.
    ''' GetVLimit follows the same pattern for volts.
    ''' </summary>
    Private Function GetALimit() As Integer
        If cbYAxis.SelectedIndex = 0 Then
            Return 20
        Else
            Return 40
        End If
    End Function

    Private Function GetVLimit() As Integer
        If cbYAxis.SelectedIndex = 0 Then
            Return 100
        Else
            Return 50
        End If
    End Function

    ''' <summary>
    ''' Each click makes a new window and overwrites the field, so an earlier window from the same
    ''' item stays open. The other menu handlers below work the same way, each with its own entry
    ''' type.
    ''' </summary>
    Private Sub ChargeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChargeToolStripMenuItem.Click
        m_dlgChargeTime = New NumberView(m_dlgMain, m_binLog, BinaryLogging.BinLogEntryType.ElapsedTime)
        m_dlgChargeTime.Show()
    End Sub

    Private Sub VoltageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VoltageToolStripMenuItem.Click
        m_dlgFilteredVoltage = New NumberView(m_dlgMain, m_binLog, BinaryLogging.BinLogEntryType.VoltBattFilt)
        m_dlgFilteredVoltage.Show()
    End Sub

    Private Sub VoltageTemperatureCompensatedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VoltageTemperatureCompensatedToolStripMenuItem.Click
        m_dlgTempCompVoltage = New NumberView(m_dlgMain, m_binLog, BinaryLogging.BinLogEntryType.VoltBattTemp)
        m_dlgTempCompVoltage.Show()
    End Sub

    Private Sub CurrentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CurrentToolStripMenuItem.Click
        m_dlgCurrent = New NumberView(m_dlgMain, m_binLog, BinaryLogging.BinLogEntryType.Current)
        m_dlgCurrent.Show()
    End Sub

    Private Sub AmpHoursToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AmpHoursToolStripMenuItem.Click
        m_dlgAmpHours = New NumberView(m_dlgMain, m_binLog, BinaryLogging.BinLogEntryType.AmpHours)
        m_dlgAmpHours.Show()
    End Sub

    Private Sub InternalTemperatureToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InternalTemperatureToolStripMenuItem.Click
        m_dlgTempInternal = New NumberView(m_dlgMain, m_binLog, BinaryLogging.BinLogEntryType.InternalTemp)
        m_dlgTempInternal.Show()
    End Sub

    Private Sub BatteryTemperatureToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BatteryTemperatureToolStripMenuItem.Click
        m_dlgTempBattery = New NumberView(m_dlgMain, m_binLog, BinaryLogging.BinLogEntryType.BatteryTemp)
        m_dlgTempBattery.Show()
    End Sub

    Private Sub ResetGraphs()
        largeChart.ResetGraph()
    End Sub

    Private Sub UpdateGraphs()
        ' Redraws from the full accumulated list, not just the latest batch.
        largeChart.UpdateGraph(m_data, m_bVoltFiltered)
    End Sub

#End Region

#Region " Event Handlers for SuperView Window"

    Private Sub ResizeDisplay()
        ResizeChart((largeChart), m_dBigRectF)
        ResizeChart((footerChart), m_dSmallRectF)
        RePositionComboBoxes(largeChart.Bottom, largeChart.Right)
    End Sub

    ''' <summary>
    ''' A window closed by the user is disposed, so it is recreated when shown again; an existing
    ''' one is only brought to focus. Hiding closes it only if it is still open.
    ''' </summary>
    Private Sub DisplayLEDIndicators(ByVal bShow As Boolean)
        If (bShow = True) Then
            If (IsNothing(m_ledIndicators) OrElse m_ledIndicators.IsDisposed) Then
                m_ledIndicators = New LEDIndicators(m_dlgMain)
                m_ledIndicators.Show()
            End If
            m_ledIndicators.Focus()
        Else
            If ((Not IsNothing(m_ledIndicators)) AndAlso (Not m_ledIndicators.IsDisposed)) Then
                m_ledIndicators.Close()
            End If
        End If
    End Sub

    Private Sub SuperSizeView_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ResizeDisplay()
    End Sub

    ''' <summary>
    ''' Before Load, the scale rectangles are still empty, so resizing then would shrink both charts
    ''' to zero; the flag prevents that.
    ''' </summary>
    Private Sub SuperSizeView_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        If (m_bDialogInitialized) Then
            Me.Cursor = Cursors.WaitCursor
            ResizeDisplay()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub SuperSizeView_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Trace.WriteLine("Removing handlers for SuperSizeView...")
        ' Unsubscribes under the mutex so the handler is not removed while GetData is running
        ' under that same lock.
        shutDownMutex.WaitOne()
        RemoveHandler m_binLog.MoreDataAvailable, AddressOf MoreChartData
        shutDownMutex.ReleaseMutex()
        DisplayLEDIndicators(False)
        Trace.WriteLine("Finished removing handlers for SuperSizeView.")
    End Sub
#End Region

#Region " Event Handlers for Controls on SuperView Window"

    ''' <summary>
    ''' Both axis combos rebuild the chart only after setup, because Load sets their initial
    ''' selection before the chart exists.
    ''' </summary>
    Private Sub cbTimeAxis_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTimeAxis.SelectedIndexChanged
        If (m_bDialogInitialized) Then
            Me.Cursor = Cursors.WaitCursor
            ReInitChart()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub cbYAxis_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbYAxis.SelectedIndexChanged
        If (m_bDialogInitialized) Then
            Me.Cursor = Cursors.WaitCursor
            ReInitChart()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Me.Cursor = Cursors.WaitCursor
        ResetData()
        Me.Cursor = Cursors.Default
    End Sub

#End Region

    ''' <summary>
    ''' Fetched entries are appended and the chart is redrawn only when GetMoreData returns True.
    ''' </summary>
    Private Sub GetData()
        If (Not IsNothing(m_binLog)) Then
            Trace.WriteLine("Starting GetData call in SuperSizeView...")

            shutDownMutex.WaitOne()
            Dim moreData As New List(Of BinaryLogging.BinLogEntry)
            If (m_binLog.GetMoreData(nNumPointsSoFar, moreData) = True) Then
                m_data.AddRange(moreData)
                UpdateGraphs()
            End If

            Trace.WriteLine("Finished GetData call in SuperSizeView.")
            shutDownMutex.ReleaseMutex()
        End If
    End Sub

    Private Sub ResetData()
        If (Not IsNothing(m_binLog)) Then
            Trace.WriteLine("ResetData call in SuperSizeView...")

            shutDownMutex.WaitOne()
            ' Starting at -999 means the first entry is normally accepted as the baseline.
            Dim nLastVal As Integer = -999
            Dim idx As Integer
            Dim nTimeVal As Integer
            ' Finds the first entry whose time offset drops below the one before it and drops
            ' everything before it. For example, offsets 10, 20, 5, 15 stop at index 2, and
            ' RemoveRange(0, 2) leaves 5, 15. If offsets never decrease, nothing is removed and
            ' the graph is not reset.
            For idx = 0 To m_data.Count - 1
                nTimeVal = m_data.Item(idx).nTimeOffset
                If nTimeVal >= nLastVal Then
                    nLastVal = nTimeVal
                Else
                    m_data.RemoveRange(0, idx)
                    ResetGraphs()
                    Exit For
                End If
            Next
            shutDownMutex.ReleaseMutex()

        End If
        Trace.WriteLine("Finished ResetData call in SuperSizeView.")
    End Sub

End Class
