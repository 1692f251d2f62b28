' Stand-in for System.Windows.Forms.DataVisualization.Charting.Chart, the chart control of Windows
' Forms. Mono's own assembly throws NotImplementedException on ChartAreas.Add, so TelneRio compiles
' this stand-in in its place when not building on Windows. It keeps its chart areas, series, legends
' and titles and paints them plainly; only the members TelneRio calls are here.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace Global.System.Windows.Forms.DataVisualization.Charting

    ''' <summary>
    ''' Paints titles at the top, legends on the right and the chart areas, stacked, in the rest: each
    ''' area with its grid, tick marks, axis labels and axis titles, and its series clipped to the
    ''' plot. Any change to the collections, to a point, to a series colour or to an area colour
    ''' repaints the chart.
    ''' </summary>
    Public Class Chart
        Inherits Control
        Implements ISupportInitialize, IChartNode

        Private Const PAD As Integer = 4
        Private Const MAJOR_TICK As Integer = 5
        Private Const MINOR_TICK As Integer = 3
        Private Const MARKER_SIZE As Integer = 6
        Private Const SAMPLE_WIDTH As Integer = 24

        Public ReadOnly Property ChartAreas As ChartAreaCollection
        Public ReadOnly Property Series As SeriesCollection
        Public ReadOnly Property Legends As LegendCollection
        Public ReadOnly Property Titles As TitleCollection

        Public Sub New()
            MyBase.New()
            ChartAreas = New ChartAreaCollection(Me)
            Series = New SeriesCollection(Me)
            Legends = New LegendCollection(Me)
            Titles = New TitleCollection(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or _
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
        End Sub

        ''' <summary>
        ''' The designer brackets its settings with BeginInit and EndInit. The chart reads its
        ''' collections only when it paints, so there is nothing to hold back meanwhile.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Sub ElementChanged() Implements IChartNode.NotifyChanged
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim rect As Rectangle = Me.ClientRectangle
            rect.Inflate(-PAD, -PAD)
            g.SmoothingMode = SmoothingMode.AntiAlias

            PaintTitles(g, rect)
            For Each chartLegend As Legend In Legends
                PaintLegend(g, chartLegend, rect)
            Next
            If ChartAreas.Count > 0 Then
                Dim nAreaHeight As Integer = rect.Height \ ChartAreas.Count
                For n As Integer = 0 To ChartAreas.Count - 1
                    PaintChartArea(g, ChartAreas(n), New Rectangle(rect.Left, rect.Top + n * nAreaHeight, rect.Width, nAreaHeight))
                Next
            End If

            MyBase.OnPaint(e)
        End Sub

        ''' <summary>
        ''' Draws each title centred on its own line and takes the lines off the top of rect.
        ''' </summary>
        Private Sub PaintTitles(ByVal g As Graphics, ByRef rect As Rectangle)
            Using titleFont As New Font(Me.Font.FontFamily, Me.Font.Size + 3, FontStyle.Bold), _
                  format As New StringFormat
                format.Alignment = StringAlignment.Center
                For Each chartTitle As Title In Titles
                    Dim nHeight As Integer = CInt(Math.Ceiling(g.MeasureString(chartTitle.Text, titleFont).Height))
                    g.DrawString(chartTitle.Text, titleFont, Brushes.Black, New RectangleF(rect.Left, rect.Top, rect.Width, nHeight), format)
                    rect.Y += nHeight + PAD
                    rect.Height -= nHeight + PAD
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Draws the legend at the top right of rect and takes its width off rect. A legend with
        ''' no series to list is not drawn.
        ''' </summary>
        Private Sub PaintLegend(ByVal g As Graphics, ByVal chartLegend As Legend, ByRef rect As Rectangle)
            Dim entries As New List(Of Series)
            For Each chartSeries As Series In Series
                If chartSeries.IsVisibleInLegend AndAlso Legends.FindByNameOrFirst(chartSeries.Legend) Is chartLegend Then
                    entries.Add(chartSeries)
                End If
            Next
            If entries.Count = 0 Then
                Return
            End If

            Dim nLineHeight As Integer = Me.Font.Height + 2
            Dim dTextWidth As Single = g.MeasureString(chartLegend.Title, Me.Font).Width
            For Each chartSeries As Series In entries
                dTextWidth = Math.Max(dTextWidth, g.MeasureString(chartSeries.Name, Me.Font).Width)
            Next
            Dim nLines As Integer = entries.Count
            If chartLegend.Title <> "" Then
                nLines += 1
            End If
            Dim box As New Rectangle(rect.Right - (CInt(dTextWidth) + SAMPLE_WIDTH + 3 * PAD), rect.Top, _
                                     CInt(dTextWidth) + SAMPLE_WIDTH + 3 * PAD, nLines * nLineHeight + 2 * PAD)
            g.DrawRectangle(Pens.Gray, box)

            Dim nTop As Integer = box.Top + PAD
            If chartLegend.Title <> "" Then
                g.DrawString(chartLegend.Title, Me.Font, Brushes.Black, box.Left + PAD, nTop)
                nTop += nLineHeight
            End If
            For Each chartSeries As Series In entries
                Dim nMiddle As Integer = nTop + nLineHeight \ 2
                If chartSeries.ChartType = SeriesChartType.Point Then
                    PaintMarker(g, chartSeries.Color, box.Left + PAD + SAMPLE_WIDTH \ 2, nMiddle)
                Else
                    Using pen As New Pen(chartSeries.Color, chartSeries.BorderWidth)
                        g.DrawLine(pen, box.Left + PAD, nMiddle, box.Left + PAD + SAMPLE_WIDTH, nMiddle)
                    End Using
                End If
                g.DrawString(chartSeries.Name, Me.Font, Brushes.Black, box.Left + 2 * PAD + SAMPLE_WIDTH, nTop)
                nTop += nLineHeight
            Next

            rect.Width -= box.Width + PAD
        End Sub

        Private Sub PaintChartArea(ByVal g As Graphics, ByVal area As ChartArea, ByVal bounds As Rectangle)
            Dim areaSeries As New List(Of Series)
            For Each chartSeries As Series In Series
                If ChartAreas.FindByNameOrFirst(chartSeries.ChartArea) Is area Then
                    areaSeries.Add(chartSeries)
                End If
            Next

            Dim dXMin, dXMax, dYMin, dYMax As Double
            GetRange(area.AxisX, areaSeries, True, dXMin, dXMax)
            GetRange(area.AxisY, areaSeries, False, dYMin, dYMax)
            Dim dXStep As Double = RoundStep(dXMax - dXMin)
            Dim dYStep As Double = RoundStep(dYMax - dYMin)
            Dim xLabels As List(Of KeyValuePair(Of Double, String)) = GetLabels(area.AxisX, dXMin, dXMax, dXStep)
            Dim yLabels As List(Of KeyValuePair(Of Double, String)) = GetLabels(area.AxisY, dYMin, dYMax, dYStep)

            ' Room for the labels and titles left of and below the plot.
            Dim nFontHeight As Integer = Me.Font.Height
            Dim dYLabelWidth As Single = 0
            For Each label As KeyValuePair(Of Double, String) In yLabels
                dYLabelWidth = Math.Max(dYLabelWidth, g.MeasureString(label.Value, Me.Font).Width)
            Next
            Dim dXLabelWidth As Single = 0
            For Each label As KeyValuePair(Of Double, String) In xLabels
                dXLabelWidth = Math.Max(dXLabelWidth, g.MeasureString(label.Value, Me.Font).Width)
            Next
            Dim nLeft As Integer = bounds.Left + CInt(dYLabelWidth) + MAJOR_TICK + PAD
            If area.AxisY.Title <> "" Then
                nLeft += nFontHeight + PAD
            End If
            Dim nBottom As Integer = bounds.Bottom - nFontHeight - MAJOR_TICK - PAD
            If area.AxisX.Title <> "" Then
                nBottom -= nFontHeight + PAD
            End If
            Dim nTop As Integer = bounds.Top + nFontHeight \ 2
            Dim plot As New Rectangle(nLeft, nTop, bounds.Right - CInt(dXLabelWidth / 2) - nLeft, nBottom - nTop)
            If plot.Width <= 0 OrElse plot.Height <= 0 Then
                Return
            End If

            Dim toX As Func(Of Double, Single) = Function(v As Double) CSng(plot.Left + (v - dXMin) / (dXMax - dXMin) * plot.Width)
            Dim toY As Func(Of Double, Single) = Function(v As Double) CSng(plot.Bottom - (v - dYMin) / (dYMax - dYMin) * plot.Height)

            If area.BackColor <> Color.Empty Then
                Using brush As New SolidBrush(area.BackColor)
                    g.FillRectangle(brush, plot)
                End Using
            End If

            ' Grid lines across the plot, tick marks outside its left and bottom edges.
            For Each grid As Grid In New Grid() {area.AxisX.MinorGrid, area.AxisX.MajorGrid}
                PaintMarks(grid, dXMin, dXMax, dXStep, Sub(pen, dPos) g.DrawLine(pen, toX(dPos), plot.Top, toX(dPos), plot.Bottom))
            Next
            For Each grid As Grid In New Grid() {area.AxisY.MinorGrid, area.AxisY.MajorGrid}
                PaintMarks(grid, dYMin, dYMax, dYStep, Sub(pen, dPos) g.DrawLine(pen, plot.Left, toY(dPos), plot.Right, toY(dPos)))
            Next
            For Each tick As TickMark In New TickMark() {area.AxisX.MinorTickMark, area.AxisX.MajorTickMark}
                Dim nLength As Integer = If(tick Is area.AxisX.MajorTickMark, MAJOR_TICK, MINOR_TICK)
                PaintMarks(tick, dXMin, dXMax, dXStep, Sub(pen, dPos) g.DrawLine(pen, toX(dPos), plot.Bottom, toX(dPos), plot.Bottom + nLength))
            Next
            For Each tick As TickMark In New TickMark() {area.AxisY.MinorTickMark, area.AxisY.MajorTickMark}
                Dim nLength As Integer = If(tick Is area.AxisY.MajorTickMark, MAJOR_TICK, MINOR_TICK)
                PaintMarks(tick, dYMin, dYMax, dYStep, Sub(pen, dPos) g.DrawLine(pen, plot.Left - nLength, toY(dPos), plot.Left, toY(dPos)))
            Next
            g.DrawLine(Pens.Black, plot.Left, plot.Top, plot.Left, plot.Bottom)
            g.DrawLine(Pens.Black, plot.Left, plot.Bottom, plot.Right, plot.Bottom)

            ' Axis labels and titles.
            Using format As New StringFormat
                format.Alignment = StringAlignment.Center
                For Each label As KeyValuePair(Of Double, String) In xLabels
                    g.DrawString(label.Value, Me.Font, Brushes.Black, toX(label.Key), plot.Bottom + MAJOR_TICK + 1, format)
                Next
                If area.AxisX.Title <> "" Then
                    g.DrawString(area.AxisX.Title, Me.Font, Brushes.Black, _
                                 plot.Left + plot.Width / 2.0F, plot.Bottom + MAJOR_TICK + nFontHeight + PAD, format)
                End If
                If area.AxisY.Title <> "" Then
                    Dim state As GraphicsState = g.Save()
                    g.TranslateTransform(bounds.Left, plot.Top + plot.Height / 2.0F)
                    g.RotateTransform(-90)
                    g.DrawString(area.AxisY.Title, Me.Font, Brushes.Black, 0, 0, format)
                    g.Restore(state)
                End If
                format.Alignment = StringAlignment.Far
                format.LineAlignment = StringAlignment.Center
                For Each label As KeyValuePair(Of Double, String) In yLabels
                    g.DrawString(label.Value, Me.Font, Brushes.Black, plot.Left - MAJOR_TICK - 1, toY(label.Key), format)
                Next
            End Using

            ' The series, clipped to the plot so that points outside the axis ranges do not show.
            Dim clipState As GraphicsState = g.Save()
            g.SetClip(plot)
            For Each chartSeries As Series In areaSeries
                Dim points(chartSeries.Points.Count - 1) As PointF
                For n As Integer = 0 To chartSeries.Points.Count - 1
                    points(n) = New PointF(toX(chartSeries.Points(n).XValue), toY(chartSeries.Points(n).YValues(0)))
                Next
                If chartSeries.ChartType = SeriesChartType.Point Then
                    For Each pt As PointF In points
                        PaintMarker(g, chartSeries.Color, pt.X, pt.Y)
                    Next
                ElseIf points.Length > 1 Then
                    Using pen As New Pen(chartSeries.Color, chartSeries.BorderWidth)
                        g.DrawLines(pen, points)
                    End Using
                End If
            Next
            g.Restore(clipState)
        End Sub

        ''' <summary>
        ''' Draws one line per position of an enabled grid or tick mark, in its colour.
        ''' </summary>
        Private Sub PaintMarks(ByVal mark As Grid, ByVal dMin As Double, ByVal dMax As Double, ByVal dStep As Double, ByVal drawLine As Action(Of Pen, Double))
            If mark.Enabled Then
                Using pen As New Pen(mark.LineColor)
                    For Each dPos As Double In GetPositions(mark, dMin, dMax, dStep)
                        drawLine(pen, dPos)
                    Next
                End Using
            End If
        End Sub

        Private Sub PaintMarker(ByVal g As Graphics, ByVal markerColor As Color, ByVal x As Single, ByVal y As Single)
            Using brush As New SolidBrush(markerColor)
                g.FillEllipse(brush, x - MARKER_SIZE / 2.0F, y - MARKER_SIZE / 2.0F, MARKER_SIZE, MARKER_SIZE)
            End Using
        End Sub

        ''' <summary>
        ''' The axis' Minimum and Maximum; either one left at NaN comes from the points, with the
        ''' range starting at zero or below. A range with nothing in it becomes min to min + 1.
        ''' </summary>
        Private Sub GetRange(ByVal axis As Axis, ByVal areaSeries As List(Of Series), ByVal bX As Boolean, _
                             ByRef dMin As Double, ByRef dMax As Double)
            Dim dDataMin As Double = 0.0
            Dim dDataMax As Double = 0.0
            If Double.IsNaN(axis.Minimum) OrElse Double.IsNaN(axis.Maximum) Then
                For Each chartSeries As Series In areaSeries
                    For Each pt As DataPoint In chartSeries.Points
                        Dim dVal As Double = If(bX, pt.XValue, pt.YValues(0))
                        dDataMin = Math.Min(dDataMin, dVal)
                        dDataMax = Math.Max(dDataMax, dVal)
                    Next
                Next
            End If
            dMin = If(Double.IsNaN(axis.Minimum), dDataMin, axis.Minimum)
            dMax = If(Double.IsNaN(axis.Maximum), dDataMax, axis.Maximum)
            If dMax <= dMin Then
                dMax = dMin + 1
            End If
        End Sub

        ''' <summary>
        ''' A round step (1, 2 or 5 times a power of ten) giving about five steps over the range.
        ''' </summary>
        Private Shared Function RoundStep(ByVal dRange As Double) As Double
            Dim dRough As Double = dRange / 5
            Dim dPower As Double = Math.Pow(10, Math.Floor(Math.Log10(dRough)))
            Dim dFactor As Double = dRough / dPower
            If dFactor <= 1 Then
                Return dPower
            ElseIf dFactor <= 2 Then
                Return 2 * dPower
            ElseIf dFactor <= 5 Then
                Return 5 * dPower
            End If
            Return 10 * dPower
        End Function

        ''' <summary>
        ''' min + IntervalOffset + k * Interval for every k that stays within max.
        ''' </summary>
        Private Shared Function GetPositions(ByVal grid As Grid, ByVal dMin As Double, ByVal dMax As Double, ByVal dStep As Double) As List(Of Double)
            Dim positions As New List(Of Double)
            Dim dInterval As Double = If(grid.Interval > 0, grid.Interval, dStep)
            Dim dEpsilon As Double = (dMax - dMin) * 0.000001
            Dim dPos As Double = dMin + grid.IntervalOffset
            While dPos <= dMax + dEpsilon
                positions.Add(dPos)
                dPos += dInterval
            End While
            Return positions
        End Function

        ''' <summary>
        ''' The custom labels whose middle lies in the range, or else the value at each major grid
        ''' position.
        ''' </summary>
        Private Shared Function GetLabels(ByVal axis As Axis, ByVal dMin As Double, ByVal dMax As Double, ByVal dStep As Double) As List(Of KeyValuePair(Of Double, String))
            Dim labels As New List(Of KeyValuePair(Of Double, String))
            If axis.CustomLabels.Count > 0 Then
                Dim dEpsilon As Double = (dMax - dMin) * 0.000001
                For Each label As CustomLabel In axis.CustomLabels
                    Dim dMiddle As Double = (label.FromPosition + label.ToPosition) / 2
                    If dMiddle >= dMin - dEpsilon AndAlso dMiddle <= dMax + dEpsilon Then
                        labels.Add(New KeyValuePair(Of Double, String)(dMiddle, label.Text))
                    End If
                Next
            Else
                For Each dPos As Double In GetPositions(axis.MajorGrid, dMin, dMax, dStep)
                    labels.Add(New KeyValuePair(Of Double, String)(dPos, Math.Round(dPos, 10).ToString()))
                Next
            End If
            Return labels
        End Function

    End Class

End Namespace
