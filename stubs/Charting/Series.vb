' Stand-in for the series and data points of System.Windows.Forms.DataVisualization.Charting, the
' chart control of Windows Forms (Series, SeriesCollection, SeriesChartType, DataPoint,
' DataPointCollection). Mono's own assembly throws NotImplementedException on ChartAreas.Add, so
' TelneRio compiles this stand-in in its place when not building on Windows. Only the members
' TelneRio calls are here.
Imports System.Drawing

Namespace Global.System.Windows.Forms.DataVisualization.Charting

    ''' <summary>
    ''' Point draws a dot at each point; Line joins the points in their order.
    ''' </summary>
    Public Enum SeriesChartType
        Point
        Line
    End Enum

    ''' <summary>
    ''' A named run of points drawn in one colour in the chart area it names. A new series is a
    ''' black line, one pixel wide, shown in the legend.
    ''' </summary>
    Public Class Series
        Inherits ChartNamedElement

        Private m_color As Color = Color.Black

        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        Public Property ChartType As SeriesChartType = SeriesChartType.Line
        Public Property BorderWidth As Integer = 1
        Public Property IsVisibleInLegend As Boolean = True
        Public ReadOnly Property Points As DataPointCollection

        Public Sub New()
            Points = New DataPointCollection(Me)
        End Sub

        Public Property Color As Color
            Get
                Return m_color
            End Get
            Set(ByVal value As Color)
                m_color = value
                NotifyChanged()
            End Set
        End Property
    End Class

    Public Class SeriesCollection
        Inherits ChartNamedElementCollection(Of Series)

        Friend Sub New(ByVal parent As IChartNode)
            MyBase.New(parent)
        End Sub
    End Class

    ''' <summary>
    ''' One point: its X value and its Y values, of which the chart plots the first.
    ''' </summary>
    Public Class DataPoint
        Inherits ChartElement

        Private m_yValues() As Double

        Public Property XValue As Double

        Public Sub New(ByVal xValue As Double, ByVal yValue As Double)
            Me.XValue = xValue
            m_yValues = New Double() {yValue}
        End Sub

        Public Property YValues As Double()
            Get
                Return m_yValues
            End Get
            Set(ByVal value As Double())
                m_yValues = value
                NotifyChanged()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The points of one series, in the order they are drawn.
    ''' </summary>
    Public Class DataPointCollection
        Inherits ChartElementCollection(Of DataPoint)

        Friend Sub New(ByVal parent As IChartNode)
            MyBase.New(parent)
        End Sub

        ''' <summary>
        ''' Appends a point and returns its index.
        ''' </summary>
        Public Function AddXY(ByVal xValue As Double, ByVal yValue As Double) As Integer
            Add(New DataPoint(xValue, yValue))
            Return Count - 1
        End Function
    End Class

End Namespace
