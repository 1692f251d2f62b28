' Subclasses Chart to draw a scrolling window of the latest eleven samples as a line plus a
' matching point series, with the rightmost point labeled "now". Init must run first: it builds
' both series under the caller's names and sets up the axes, and UpdateChart and EnableDisplay
' later find the series by those stored names. Each update shifts every value one slot left and
' writes the new pair at the right edge. EnableDisplay grays the chart, and re-enabling it clears
' the history.
Imports System.Windows.Forms.DataVisualization.Charting

<CLSCompliant(False)>
Public Class RunningDisplay
 Inherits Chart


    Private m_bGrayed As Boolean = False
    Private m_strSeriesID As String = "DataSeries"
    Private m_strSeriesRefID As String = "RefSeries"
    ''' <summary>
    ''' The chart must already contain a chart area with this name, because nothing here creates
    ''' one.
    ''' </summary>
    Private CHART_TAG As String = "ChartArea1"
    Private defaultLineColor As Color = Color.Black

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub

    Public Sub Init(ByVal strTitle As String, ByVal strXAxisTitle As String,
                    ByVal lineColor As Color,
                    ByVal strYAxisTitle As String, ByVal nYMin As Integer, ByVal nYMax As Integer,
                    ByVal strSeriesID As String, ByVal strSeriesRefID As String)
        Me.Enabled = True
        Me.Visible = True

        'set title
        Titles.Clear()
        Dim title As Title = Titles.Add(strTitle)
        ' Clearing first lets Init run again without leaving the old series names in place.
        Series.Clear()
        m_strSeriesID = strSeriesID
        Dim dataSeries As Series = Series.Add(strSeriesID)
        dataSeries.ChartArea = CHART_TAG
        dataSeries.ChartType = SeriesChartType.Line
        dataSeries.BorderWidth = 2
        defaultLineColor = lineColor
        dataSeries.Color = lineColor
        dataSeries.IsVisibleInLegend = False
        ' Eleven points at X 0 to 10 fix the window size; UpdateChart only rewrites these slots
        ' and never adds any.
        For n As Integer = 0 To 10
            dataSeries.Points.AddXY(n, -99) ' zero time based
        Next
        m_strSeriesRefID = strSeriesRefID
        Dim seriesRef As Series = Series.Add(strSeriesRefID)
        seriesRef.ChartArea = CHART_TAG
        seriesRef.ChartType = SeriesChartType.Point
        seriesRef.BorderWidth = 2
        seriesRef.Color = lineColor
        seriesRef.IsVisibleInLegend = False
        For n As Integer = 0 To 10
            seriesRef.Points.AddXY(n, -99) ' zero time based
        Next

        ' Each label spans half a unit on either side of an integer X, so it sits under exactly
        ' one point: X 0 reads "-10" and X 10 reads "now".
        ChartAreas.Item(CHART_TAG).AxisX.CustomLabels.Add(-0.5, 0.5, "-10")
        ChartAreas.Item(CHART_TAG).AxisX.CustomLabels.Add(0.5, 1.5, "-9")
        ChartAreas.Item(CHART_TAG).AxisX.CustomLabels.Add(1.5, 2.5, "-8")
        ChartAreas.Item(CHART_TAG).AxisX.CustomLabels.Add(2.5, 3.5, "-7")
        ChartAreas.Item(CHART_TAG).AxisX.CustomLabels.Add(3.5, 4.5, "-6")
        ChartAreas.Item(CHART_TAG).AxisX.CustomLabels.Add(4.5, 5.5, "-5")
        ChartAreas.Item(CHART_TAG).AxisX.CustomLabels.Add(5.5, 6.5, "-4")
        ChartAreas.Item(CHART_TAG).AxisX.CustomLabels.Add(6.5, 7.5, "-3")
        ChartAreas.Item(CHART_TAG).AxisX.CustomLabels.Add(7.5, 8.5, "-2")
        ChartAreas.Item(CHART_TAG).AxisX.CustomLabels.Add(8.5, 9.5, "-1")
        ChartAreas.Item(CHART_TAG).AxisX.CustomLabels.Add(9.5, 10.5, "now")

        ChartAreas.Item(CHART_TAG).Area3DStyle.Enable3D = False
        ChartAreas.Item(CHART_TAG).Area3DStyle.WallWidth = 7
        ChartAreas.Item(CHART_TAG).AxisX.Title = strXAxisTitle
        ChartAreas.Item(CHART_TAG).AxisX.Minimum = 0.0
        ChartAreas.Item(CHART_TAG).AxisX.Maximum = 10
        ChartAreas.Item(CHART_TAG).AxisY.Minimum = nYMin
        ChartAreas.Item(CHART_TAG).AxisY.Maximum = nYMax
        ChartAreas.Item(CHART_TAG).AxisY.Title = strYAxisTitle
    End Sub

    Public Sub UpdateChart(ByVal dblVal As Double, Optional ByVal dblRefVal As Double = 0)
        Dim dataSeries As Series = Series(m_strSeriesID)
        Dim seriesRef As Series = Series(m_strSeriesRefID)
        Dim n As Integer
        ' Walking up from index 0 copies each newer value onto its older neighbor before that
        ' newer value is overwritten. For example, values 1 to 11 become 2 to 11 followed by the
        ' new sample, and 1 is dropped.
        For n = 0 To 9
            dataSeries.Points(n).YValues = dataSeries.Points(n + 1).YValues
        Next
        dataSeries.Points(10) = New DataPoint(10, dblVal)
        For n = 0 To 9
            seriesRef.Points(n).YValues = seriesRef.Points(n + 1).YValues
        Next
        ' The reference series shifts the same way and gets 0 when no reference value is passed.
        seriesRef.Points(10) = New DataPoint(10, dblRefVal)
    End Sub

    Public Sub EnableDisplay(ByVal bEnabled As Boolean)
        Dim dataSeries As Series = Series(m_strSeriesID)
        Dim seriesRef As Series = Series(m_strSeriesRefID)
        If bEnabled Then
            ' Only a chart that was grayed has its history reset to -99, the value Init starts
            ' with, so samples from before it was disabled do not reappear.
            If (m_bGrayed) Then
                Dim data(1) As Double
                data.SetValue(-99.0, 0)
                For n As Integer = 0 To 10
                    dataSeries.Points(n).YValues = data
                    seriesRef.Points(n).YValues = data
                Next
                m_bGrayed = False
            End If
            ChartAreas.Item(CHART_TAG).BackColor = Control.DefaultBackColor
            dataSeries.Color = defaultLineColor
            seriesRef.Color = defaultLineColor
        Else
            ' Disabling only recolors the chart and sets the flag; UpdateChart still shifts values
            ' in while the chart is gray.
            dataSeries.Color = Color.DarkGray
            seriesRef.Color = Color.DarkGray
            ChartAreas.Item(CHART_TAG).BackColor = Color.LightGray
            m_bGrayed = True
        End If
    End Sub

End Class
