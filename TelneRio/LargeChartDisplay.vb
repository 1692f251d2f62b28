' Draws logged charge data on a chart as voltage and/or current curves against elapsed time, each
' with a reference curve. Both axes are fixed at 0 to 8 and 0 to 10 units, values are scaled into
' those units, and custom labels map each unit back to hours:minutes, volts and amps. Init must
' run first: it stores the view flags and full-scale values, then SetGraph rebuilds the area,
' title, legend, axes and series. UpdateGraph appends only log entries past those already plotted,
' and ResetGraph empties the series so the next update replots from the start.
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting

<CLSCompliant(False)> _
Partial Public Class LargeChartDisplay : Inherits DataVisualization.Charting.Chart

    ''' <summary>
    ''' Fixed max limit of X and Y axis (seconds and volts/amps)
    ''' </summary>
    ''' <remarks>all charts are represented with one of these values being the max</remarks>
    Private Const FIXED_MAX_X As Integer = 8
    ''' <summary>
    ''' Values are divided by their full scale and multiplied by these limits, so with the default
    ''' 48 V scale one Y unit stands for 4.8 V, and the custom labels translate the units back.
    ''' </summary>
    Private Const FIXED_MAX_Y As Integer = 10

    ''' <summary>
    ''' Name of the only chart area; AddSeries places every series in it, whatever chart area name
    ''' it is given.
    ''' </summary>
    Private Const CHART_TAG As String = "ChartArea1"
    Private Const CHART_XAXIS As String = "TimeSeries"
    Private Const LEGEND_NAME As String = "LegendColors"

    ' specify the legend names of all the series
    Private Const SERIES_VOLTREF As String = "VoltageRef"
    Private Const SERIES_CURRREF As String = "CurrentRef"
    ''' <summary>
    ''' Only one of the two battery voltage names is used at a time, chosen by m_bVoltFiltered in
    ''' GetSeriesVoltString.
    ''' </summary>
    Private Const SERIES_VOLTBATFILT As String = "VoltBattFilt"
    Private Const SERIES_VOLTTEMP As String = "VoltBattTemp"
    Private Const SERIES_CURRBAT As String = "CurrentBatt"

    ''' <summary>
    ''' Chooses between the filtered and the temperature-compensated battery voltage, for both the
    ''' series name and the plotted value; only Init changes it.
    ''' </summary>
    Private m_bVoltFiltered As Boolean = True


    Private m_strSeriesID As String = "DataSeries"
    Private m_strSeriesRefID As String = "RefSeries"
    Private defaultLineColor As Color = Color.Black
    ''' <summary>
    ''' Full-scale values until Init replaces them: seconds across the X axis, and volts and amps
    ''' across the Y axis; 7200 s over 8 units gives 900 s per unit.
    ''' </summary>
    Private xAxisTime As Integer = 7200
    Private yAxisVoltage As Integer = 48
    Private yAxisCurrent As Integer = 20
    ''' <summary>
    ''' Set by Init; UpdateGraph fills the current pair or the voltage pair of series only when the
    ''' matching flag is True.
    ''' </summary>
    Private m_bVoltage As Boolean = False
    Private m_bCurrent As Boolean = False

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As IContainer)
        MyClass.New()

        If container IsNot Nothing Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

#Region "Properties Methods"
    Public ReadOnly Property AxisVoltage() As Integer
        Get
            Return yAxisVoltage
        End Get
    End Property

    Public ReadOnly Property AxisCurrent() As Integer
        Get
            Return yAxisCurrent
        End Get
    End Property

    Public ReadOnly Property AxisTimeLength() As Integer
        Get
            Return xAxisTime
        End Get
    End Property


#End Region

    ''' <summary>
    ''' BaseClass Paint method that does nothing - forces system to call OnPaint event 
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks>For some reason not calling the OnPaint event when called overidden Repaint</remarks>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>
    ''' Initialize the graph on the dialog but leave out the series since not included yet
    ''' </summary>
    ''' <remarks>must be called to specify the axes</remarks>
    Public Sub Init(ByVal strTitle As String, ByVal bViewVoltage As Boolean, ByVal bViewCurrent As Boolean, _
                    ByVal xTimeLength As Integer, ByVal yVoltageLength As Integer, ByVal yCurrentLength As Integer, ByVal bVoltFiltered As Boolean)

        ' Fields are stored before SetGraph because GetSeriesVoltString reads m_bVoltFiltered
        ' while the series are added, and the conversion methods later divide by these scales.
        m_bVoltFiltered = bVoltFiltered

        m_bVoltage = bViewVoltage
        m_bCurrent = bViewCurrent

        xAxisTime = xTimeLength
        yAxisVoltage = yVoltageLength
        yAxisCurrent = yCurrentLength

        SetGraph(strTitle, bViewVoltage, bViewCurrent, xTimeLength, yVoltageLength, yCurrentLength)

        Refresh()
    End Sub

    ''' <summary>
    ''' Clears the series and the Axes of the chart 
    ''' </summary>
    ''' <param name="bViewVoltage">show voltage</param>
    ''' <param name="bViewCurrent">show current</param>
    ''' <remarks></remarks>
    Public Sub SetGraph(ByVal strTitle As String, ByVal bViewVoltage As Boolean, ByVal bViewCurrent As Boolean, _
                        ByVal xTimeLength As Integer, ByVal yVoltageLength As Integer, ByVal yCurrentLength As Integer)

        Me.Enabled = True
        Me.Visible = True

        ' if calling twice then need to delete the chartareas

        ' first clear all the series and axes so they can be re-established
        ChartAreas.Clear()
        Titles.Clear()
        Series.Clear()
        Legends.Clear()

        ' Re-added after the clears above so SetGraph can run again with a fresh area;
        ' SetXYAxisLabels and AddSeries look the area up by this name.
        ChartAreas.Add(CHART_TAG)

        ' add title this way
        Dim chartTitle As Title = Titles.Add(strTitle)

        ' add legend by name above the chart
        SetLegend(LEGEND_NAME)

        ' determine what y axis values will be displayed
        SetXYAxisLabels(xTimeLength, yVoltageLength, yCurrentLength, CHART_TAG, bViewVoltage, bViewCurrent)

        ' add the reference first, so it is on top of other series when data comes in
        If (bViewVoltage) Then

            AddSeries(SERIES_VOLTREF, CHART_TAG, Color.DarkBlue, LEGEND_NAME)
            ' The voltage data series is named by GetSeriesVoltString, so changing the filter flag
            ' gives it a different name and legend entry.
            AddSeries(GetSeriesVoltString, CHART_TAG, Color.Blue, LEGEND_NAME)

        End If

        If (bViewCurrent) Then

            AddSeries(SERIES_CURRREF, CHART_TAG, Color.DarkRed, LEGEND_NAME)
            AddSeries(SERIES_CURRBAT, CHART_TAG, Color.Red, LEGEND_NAME)

        End If
    End Sub

    Private Function GetSeriesVoltString() As String
        Dim strSeries As String = ""
        If m_bVoltFiltered Then
            strSeries = SERIES_VOLTBATFILT
        Else
            strSeries = SERIES_VOLTTEMP
        End If
        Return (strSeries)
    End Function

    ''' <summary>
    ''' Series attach to this legend by its name in AddSeries; the Column style stacks the entries
    ''' vertically.
    ''' </summary>
    Private Sub SetLegend(ByVal strLegendName As String)
        Dim leg As System.Windows.Forms.DataVisualization.Charting.Legend = New Legend
        leg.Name = strLegendName
        leg.Title = ""
        leg.LegendStyle = LegendStyle.Column
        Legends.Add(leg)
    End Sub

    Private Sub SetXYAxisLabels(ByVal xTimeLength As Integer, ByVal yVoltageLength As Integer, ByVal yCurrentLength As Integer, _
                                ByVal chartTag As String, ByVal bViewVoltage As Boolean, ByVal bViewCurrent As Boolean)

        ' Set the minimum and maximum axis values and the interval and offset
        ChartAreas(chartTag).AxisX.Title = "Elapsed Time (hours:minutes)"
        ' Axes are fixed to 0..8 and 0..10 units; the real time, voltage and current ranges appear
        ' only through the custom labels added below.
        ChartAreas(chartTag).AxisX.Minimum = 0
        ChartAreas(chartTag).AxisX.Maximum = FIXED_MAX_X

        ChartAreas(chartTag).AxisY.Minimum = 0
        ChartAreas(chartTag).AxisY.Maximum = FIXED_MAX_Y

        ' add the label to the legend
        Dim strAxisLabel As String = ""
        ' Builds the axis title from the view flags: both True gives "Voltage & Current", and only
        ' current gives "Current".
        If bViewVoltage Then
            strAxisLabel += "Voltage"
        End If
        If (bViewVoltage) Then
            If bViewCurrent Then
                strAxisLabel += " & "
            End If
        End If
        If bViewCurrent Then
            strAxisLabel += "Current"
        End If

        ChartAreas(chartTag).AxisY.Title = strAxisLabel

        ' interval between hours marked on x-axis
        Dim xAxisInterval As Integer = CInt(xTimeLength / FIXED_MAX_X)
        ChartAreas(chartTag).AxisX.MajorGrid.LineColor = Color.Black
        ChartAreas(chartTag).AxisX.MajorGrid.IntervalOffset = 0.0
        ' Major grid lines and ticks fall on every second unit (every 1800 s at the default
        ' scale); minor ticks are offset by 1 so they mark the odd units.
        ChartAreas(chartTag).AxisX.MajorGrid.Interval = 2.0
        ChartAreas(chartTag).AxisX.MajorGrid.Enabled = True

        ChartAreas(chartTag).AxisX.MajorTickMark.LineColor = Color.Black
        ChartAreas(chartTag).AxisX.MajorTickMark.IntervalOffset = 0.0
        ChartAreas(chartTag).AxisX.MajorTickMark.Interval = 2.0
        ChartAreas(chartTag).AxisX.MajorTickMark.Enabled = True

        ChartAreas(chartTag).AxisX.MinorGrid.LineColor = Color.Black
        ChartAreas(chartTag).AxisX.MinorGrid.IntervalOffset = 1.0
        ChartAreas(chartTag).AxisX.MinorGrid.Interval = 2.0
        ' The minor grid stays off, so odd units get tick marks but no grid line.
        ChartAreas(chartTag).AxisX.MinorGrid.Enabled = False

        ChartAreas(chartTag).AxisX.MinorTickMark.LineColor = Color.Black
        ChartAreas(chartTag).AxisX.MinorTickMark.IntervalOffset = 1.0
        ChartAreas(chartTag).AxisX.MinorTickMark.Interval = 2.0
        ChartAreas(chartTag).AxisX.MinorTickMark.Enabled = True

        ' set the y-axis labels
        ChartAreas(chartTag).AxisY.MajorGrid.LineColor = Color.Black
        ChartAreas(chartTag).AxisY.MajorGrid.IntervalOffset = 0.0
        ChartAreas(chartTag).AxisY.MajorGrid.Interval = 2.0
        ChartAreas(chartTag).AxisY.MajorGrid.Enabled = True

        ChartAreas(chartTag).AxisY.MajorTickMark.LineColor = Color.Black
        ChartAreas(chartTag).AxisY.MajorTickMark.IntervalOffset = 0.0
        ChartAreas(chartTag).AxisY.MajorTickMark.Interval = 2.0
        ChartAreas(chartTag).AxisY.MajorTickMark.Enabled = True

        ChartAreas(chartTag).AxisY.MinorTickMark.LineColor = Color.Black
        ChartAreas(chartTag).AxisY.MinorTickMark.IntervalOffset = 1.0
        ChartAreas(chartTag).AxisY.MinorTickMark.Interval = 2.0
        ChartAreas(chartTag).AxisY.MinorTickMark.Enabled = True

        ' Nine time labels, one per unit from 0 to 8, each spanning i - 0.5 to i + 0.5 so it is
        ' centred on its unit; at 7200 s, i = 3 gives 2700 s, which is 0 hours and 45 minutes,
        ' shown as "0:45".
        For i As Integer = 0 To FIXED_MAX_X

            Dim nTotalSecs As Integer = i * xAxisInterval

            Dim nHrs As Integer = nTotalSecs \ 3600

            Dim nMins As Integer = CInt((nTotalSecs Mod 3600) / 60)

            Dim strX As String = ""
            strX = [String].Format("{0:D}:{1:D2}", nHrs, nMins)

            Dim minX As Double = i - 0.5
            Dim maxX As Double = CDbl(i) + 0.5

            ChartAreas(chartTag).AxisX.CustomLabels.Add(minX, maxX, strX)
        Next

        ' the y-axis labels show both the voltage and the current scale
        Dim voltInterval As Double = yVoltageLength / FIXED_MAX_Y
        Dim currInterval As Double = yCurrentLength / FIXED_MAX_Y

        ' Eleven labels, each centred on unit i and showing both scales when both are viewed; i =
        ' 2 with the defaults gives "9.6V, 4A".
        For i As Integer = 0 To FIXED_MAX_Y

            Dim strY As String = (i * voltInterval).ToString()
            Dim strCurr As String = (i * currInterval).ToString()

            Dim minY As Double = i - 0.5
            Dim maxY As Double = CDbl(i) + 0.5

            Dim strLabel As String = ""

            If bViewVoltage Then
                strLabel += strY + "V"
            End If
            If (bViewVoltage) Then
                If bViewCurrent Then
                    strLabel += ", "
                End If
            End If
            If bViewCurrent Then
                strLabel += strCurr + "A"
            End If

            ChartAreas(chartTag).AxisY.CustomLabels.Add(minY, maxY, strLabel)
        Next

    End Sub

    ''' <summary>
    ''' add a series to the existing chart and create it if its not found
    ''' </summary>
    ''' <param name="strSeriesID">name of new series</param>
    ''' <param name="chartTag">chart area of the series</param>
    ''' <param name="lineColor">color of the chart</param>
    Public Sub AddSeries(ByVal strSeriesID As String, _
                         ByVal chartTag As String, ByVal lineColor As Color, ByVal strLegendName As String)

        ' The local name shadows the chart's Series collection, which is why the collection is
        ' reached through Me below.
        Dim Series As System.Windows.Forms.DataVisualization.Charting.Series = Nothing
        Try


            ' Any exception from adding or configuring the series is only written to the trace
            ' output, so the caller cannot tell whether the series exists.
            Series = Me.Series.Add(strSeriesID)
            Series.Legend = strLegendName
            Series.Name = strSeriesID
            Series.ChartArea = CHART_TAG
            Series.ChartType = SeriesChartType.Line
            Series.BorderWidth = 2
            Series.IsVisibleInLegend = True
            Series.Color = lineColor
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Each of these four lookups relies on the name indexer throwing when the series is missing,
    ''' then adds the series and looks it up again; a series recreated here gets a different colour
    ''' from the one SetGraph gives it.
    ''' </summary>
    Private Function GetSeriesCurrBat() As System.Windows.Forms.DataVisualization.Charting.Series
        Dim SeriesCurrBat As System.Windows.Forms.DataVisualization.Charting.Series = Nothing
        Try
            SeriesCurrBat = Me.Series(SERIES_CURRBAT)
        Catch ex As Exception
            AddSeries(SERIES_CURRBAT, CHART_TAG, Color.DarkBlue, LEGEND_NAME)
            SeriesCurrBat = Me.Series(SERIES_CURRBAT)
        End Try
        Return (SeriesCurrBat)
    End Function

    Private Function GetSeriesCurrRef() As System.Windows.Forms.DataVisualization.Charting.Series
        Dim SeriesCurrRef As System.Windows.Forms.DataVisualization.Charting.Series = Nothing
        Try
            SeriesCurrRef = Me.Series(SERIES_CURRREF)
        Catch ex As Exception
            AddSeries(SERIES_CURRREF, CHART_TAG, Color.Blue, LEGEND_NAME)
            SeriesCurrRef = Me.Series(SERIES_CURRREF)
        End Try
        Return (SeriesCurrRef)
    End Function

    Private Function GetSeriesVoltBat() As System.Windows.Forms.DataVisualization.Charting.Series
        Dim SeriesVoltBat As System.Windows.Forms.DataVisualization.Charting.Series = Nothing
        Try
            SeriesVoltBat = Me.Series(GetSeriesVoltString())
        Catch ex As Exception
            ' GetSeriesVoltString is called on each use, so the name follows m_bVoltFiltered as it
            ' is at that moment.
            AddSeries(GetSeriesVoltString(), CHART_TAG, Color.Red, LEGEND_NAME)
            SeriesVoltBat = Me.Series(GetSeriesVoltString())
        End Try
        Return (SeriesVoltBat)
    End Function

    Private Function GetSeriesVoltRef() As System.Windows.Forms.DataVisualization.Charting.Series
        Dim SeriesVoltRef As System.Windows.Forms.DataVisualization.Charting.Series = Nothing
        Try
            SeriesVoltRef = Me.Series(SERIES_VOLTREF)
        Catch ex As Exception
            AddSeries(SERIES_VOLTREF, CHART_TAG, Color.DarkRed, LEGEND_NAME)
            SeriesVoltRef = Me.Series(SERIES_VOLTREF)
        End Try
        Return (SeriesVoltRef)
    End Function

    ''' <summary>
    ''' Fetching through the helpers creates any of the four series that is missing, including those
    ''' for a quantity not being viewed; clearing the points makes the next UpdateGraph replot the
    ''' log from its first entry.
    ''' </summary>
    Public Sub ResetGraph()
        Dim SeriesCurrRef As System.Windows.Forms.DataVisualization.Charting.Series = GetSeriesCurrRef()
        Dim SeriesCurrBat As System.Windows.Forms.DataVisualization.Charting.Series = GetSeriesCurrBat()

        Dim SeriesVoltRef As System.Windows.Forms.DataVisualization.Charting.Series = GetSeriesVoltRef()
        Dim SeriesVoltBat As System.Windows.Forms.DataVisualization.Charting.Series = GetSeriesVoltBat()


        SeriesCurrRef.Points.Clear()
        SeriesCurrBat.Points.Clear()
        SeriesVoltRef.Points.Clear()
        SeriesVoltBat.Points.Clear()
        Refresh()
    End Sub


    ''' <summary>
    ''' Get the current and voltage values and plot them
    ''' </summary>
    ''' <param name="data">binary data from charger</param>
    ''' <remarks>Assumes the series have been created beforehand</remarks>
    Public Sub UpdateGraph(ByRef data As List(Of BinaryLogging.BinLogEntry), ByVal bVoltFiltered As Boolean)
        ' Check to see if empty
        If Not IsNothing(data) AndAlso data.Count > 0 Then
            ' Entries are taken by position, so the log is expected to grow by appending; the
            ' point count of each reference series marks how far it has already been plotted.
            Dim totalLen As Integer = data.Count

            Dim xVal As Double, yRefVal As Double, yCurrBatVal As Double

            If m_bCurrent Then

                Dim SeriesCurrRef As System.Windows.Forms.DataVisualization.Charting.Series = GetSeriesCurrRef
                Dim SeriesCurrBat As System.Windows.Forms.DataVisualization.Charting.Series = GetSeriesCurrBat

                ' With 120 points plotted and 150 entries, only entries 120 to 149 are converted
                ' and added; if the log shrank, nothing is added until ResetGraph clears the
                ' points.
                Dim nOrigCount As Integer = SeriesCurrRef.Points.Count
                If nOrigCount < 0 Then nOrigCount = 0

                ' only add new points that have not been plotted before to save process time
                If nOrigCount < totalLen Then

                    For i As Integer = nOrigCount To totalLen - 1

                        ' convert the binary values to the charting points
                        ConvertPointToCurrent(data(i), xVal, yRefVal, yCurrBatVal)

                        SeriesCurrRef.Points.AddXY(xVal, yRefVal)
                        SeriesCurrBat.Points.AddXY(xVal, yCurrBatVal)
                    Next
                End If
            End If


            If m_bVoltage Then

                Dim SeriesVoltRef As System.Windows.Forms.DataVisualization.Charting.Series = GetSeriesVoltRef()
                Dim SeriesVoltBat As System.Windows.Forms.DataVisualization.Charting.Series = GetSeriesVoltBat()

                ' Counted from the voltage reference series, independently of the current pair, so
                ' each pair resumes from its own last plotted entry.
                Dim nOrigCount As Integer = SeriesVoltRef.Points.Count
                If nOrigCount < 0 Then nOrigCount = 0

                ' only add new points that have not been plotted before to save process time
                If nOrigCount < totalLen Then

                    For i As Integer = nOrigCount To totalLen - 1

                        ' convert the binary values to the charting points
                        ConvertPointToVoltage(data(i), xVal, yRefVal, yCurrBatVal)

                        SeriesVoltRef.Points.AddXY(xVal, yRefVal)
                        SeriesVoltBat.Points.AddXY(xVal, yCurrBatVal)
                    Next
                End If
            End If

            Refresh()

        End If

    End Sub

    Public Sub ConvertPointToCurrent(ByVal entry As BinaryLogging.BinLogEntry, ByRef valX As Double, ByRef valRefY As Double, ByRef valBatY As Double)
        ' Maps seconds to X units: 3600 s on the default 7200 s scale gives 3600 / 7200 * 8 = 4.0,
        ' where the "1:00" label sits.
        valX = CDbl(entry.nTimeOffset) / xAxisTime * FIXED_MAX_X

        ' Currents are scaled the same way: 5 A on a 20 A scale gives 2.5 units, midway between
        ' the 4A and 6A labels.
        valRefY = (entry.dRefCurrent / yAxisCurrent) * FIXED_MAX_Y
        valBatY = (entry.dCurrent / yAxisCurrent) * FIXED_MAX_Y
    End Sub

    Public Sub ConvertPointToVoltage(ByVal entry As BinaryLogging.BinLogEntry, ByRef valX As Double, ByRef valRefY As Double, ByRef valBatY As Double)
        valX = CDbl(entry.nTimeOffset) / xAxisTime * FIXED_MAX_X

        ' 24 V on the default 48 V scale gives 5.0 units, at the "24V" label.
        valRefY = (entry.dRefVoltage / yAxisVoltage) * FIXED_MAX_Y
        Dim dVolt As Double = 0.0
        ' Uses the same flag as GetSeriesVoltString, so the plotted value matches the series name.
        If m_bVoltFiltered Then
            dVolt = entry.dVoltFilt
        Else
            dVolt = entry.dVoltTempComp
        End If
        valBatY = (dVolt / yAxisVoltage) * FIXED_MAX_Y

    End Sub


End Class
