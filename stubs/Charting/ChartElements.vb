' Stand-in for the chart elements of System.Windows.Forms.DataVisualization.Charting, the chart control
' of Windows Forms: chart areas with their axes, grids, tick marks and custom labels, legends, titles
' and the named collections that hold them. Mono's own assembly throws NotImplementedException on
' ChartAreas.Add, so TelneRio compiles this stand-in in its place when not building on Windows. Only
' the members TelneRio calls are here; Chart.vb paints them.
Imports System.Collections.ObjectModel
Imports System.Drawing

Namespace Global.System.Windows.Forms.DataVisualization.Charting

    ''' <summary>
    ''' Anything that holds chart elements. A change is passed up to the chart, which repaints.
    ''' </summary>
    Friend Interface IChartNode
        Sub NotifyChanged()
    End Interface

    ''' <summary>
    ''' Base of every element kept in a chart's collections. m_parent is the collection holding it.
    ''' </summary>
    Public MustInherit Class ChartElement
        Implements IChartNode

        Friend m_parent As IChartNode = Nothing

        Friend Sub NotifyChanged() Implements IChartNode.NotifyChanged
            If m_parent IsNot Nothing Then
                m_parent.NotifyChanged()
            End If
        End Sub
    End Class

    Public MustInherit Class ChartNamedElement
        Inherits ChartElement

        Public Property Name As String = ""
    End Class

    ''' <summary>
    ''' Elements in the order they were added. Adding, replacing or clearing repaints the chart.
    ''' </summary>
    Public Class ChartElementCollection(Of T As ChartElement)
        Inherits Collection(Of T)
        Implements IChartNode

        Private m_parent As IChartNode

        Friend Sub New(ByVal parent As IChartNode)
            m_parent = parent
        End Sub

        Friend Sub NotifyChanged() Implements IChartNode.NotifyChanged
            If m_parent IsNot Nothing Then
                m_parent.NotifyChanged()
            End If
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            item.m_parent = Me
            MyBase.InsertItem(index, item)
            NotifyChanged()
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As T)
            item.m_parent = Me
            MyBase.SetItem(index, item)
            NotifyChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            NotifyChanged()
        End Sub
    End Class

    ''' <summary>
    ''' Elements looked up by name. Names are unique: adding a second element under a name already
    ''' there, or asking for a name that is not there, throws ArgumentException.
    ''' </summary>
    Public Class ChartNamedElementCollection(Of T As {ChartNamedElement, New})
        Inherits ChartElementCollection(Of T)

        Friend Sub New(ByVal parent As IChartNode)
            MyBase.New(parent)
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As T
            Get
                Dim element As T = FindByName(name)
                If element Is Nothing Then
                    Throw New ArgumentException(String.Format("A chart element with the name '{0}' could not be found in the '{1}'.", name, Me.GetType().Name))
                End If
                Return element
            End Get
        End Property

        ''' <summary>
        ''' Creates an element with this name, adds it and returns it.
        ''' </summary>
        Public Overloads Function Add(ByVal name As String) As T
            Dim element As New T
            element.Name = name
            Add(element)
            Return element
        End Function

        ''' <summary>
        ''' Nothing when no element has this name.
        ''' </summary>
        Friend Function FindByName(ByVal name As String) As T
            For Each element As T In Me
                If element.Name = name Then
                    Return element
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The element with this name; for "" the first element (Nothing when there is none).
        ''' </summary>
        Friend Function FindByNameOrFirst(ByVal name As String) As T
            If name = "" Then
                Return If(Count > 0, Me(0), Nothing)
            End If
            Return FindByName(name)
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            If FindByName(item.Name) IsNot Nothing Then
                Throw New ArgumentException(String.Format("A chart element with the name '{0}' already exists in the '{1}'.", item.Name, Me.GetType().Name))
            End If
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class ChartAreaCollection
        Inherits ChartNamedElementCollection(Of ChartArea)

        Friend Sub New(ByVal parent As IChartNode)
            MyBase.New(parent)
        End Sub
    End Class

    Public Class LegendCollection
        Inherits ChartNamedElementCollection(Of Legend)

        Friend Sub New(ByVal parent As IChartNode)
            MyBase.New(parent)
        End Sub
    End Class

    Public Class TitleCollection
        Inherits ChartElementCollection(Of Title)

        Friend Sub New(ByVal parent As IChartNode)
            MyBase.New(parent)
        End Sub

        ''' <summary>
        ''' Adds a title showing this text and returns it.
        ''' </summary>
        Public Overloads Function Add(ByVal text As String) As Title
            Dim newTitle As New Title
            newTitle.Text = text
            Add(newTitle)
            Return newTitle
        End Function
    End Class

    ''' <summary>
    ''' Text centred above the chart areas, one line per title.
    ''' </summary>
    Public Class Title
        Inherits ChartElement

        Public Property Text As String = ""
    End Class

    ''' <summary>
    ''' The only layout the stand-in draws: one entry per line.
    ''' </summary>
    Public Enum LegendStyle
        Column
    End Enum

    ''' <summary>
    ''' A box on the right of the chart listing each series that names this legend (or names none,
    ''' for the first legend) and is visible in legends, with a sample of its line or point in its
    ''' colour.
    ''' </summary>
    Public Class Legend
        Inherits ChartNamedElement

        Public Property Title As String = ""
        Public Property LegendStyle As LegendStyle = LegendStyle.Column
    End Class

    ''' <summary>
    ''' A plotting area with its two axes. A series is drawn in the area it names (or in the first
    ''' area when it names none). An empty BackColor leaves the chart's own background.
    ''' </summary>
    Public Class ChartArea
        Inherits ChartNamedElement

        Private m_backColor As Color = Color.Empty

        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
        Public ReadOnly Property Area3DStyle As New ChartArea3DStyle

        Public Property BackColor As Color
            Get
                Return m_backColor
            End Get
            Set(ByVal value As Color)
                m_backColor = value
                NotifyChanged()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Kept as set; the stand-in always draws the area flat.
    ''' </summary>
    Public Class ChartArea3DStyle
        Public Property Enable3D As Boolean = False
        Public Property WallWidth As Integer = 7
    End Class

    ''' <summary>
    ''' Minimum or Maximum left at NaN is taken from the points of the area's series. With custom
    ''' labels the axis shows only those, each centred between its FromPosition and ToPosition;
    ''' otherwise it shows the value at each major grid line.
    ''' </summary>
    Public Class Axis
        Public Property Title As String = ""
        Public Property Minimum As Double = Double.NaN
        Public Property Maximum As Double = Double.NaN
        Public ReadOnly Property MajorGrid As New Grid(True)
        Public ReadOnly Property MinorGrid As New Grid(False)
        Public ReadOnly Property MajorTickMark As New TickMark(True)
        Public ReadOnly Property MinorTickMark As New TickMark(False)
        Public ReadOnly Property CustomLabels As New CustomLabelsCollection
    End Class

    ''' <summary>
    ''' Lines across the area at IntervalOffset + k * Interval from the axis minimum. An Interval left
    ''' at NaN uses the axis' own round step, about a fifth of its range.
    ''' </summary>
    Public Class Grid
        Public Property Enabled As Boolean
        Public Property LineColor As Color = Color.Black
        Public Property Interval As Double = Double.NaN
        Public Property IntervalOffset As Double = 0.0

        Friend Sub New(ByVal bEnabled As Boolean)
            Enabled = bEnabled
        End Sub
    End Class

    ''' <summary>
    ''' Short marks outside the axis line, placed as grid lines are.
    ''' </summary>
    Public Class TickMark
        Inherits Grid

        Friend Sub New(ByVal bEnabled As Boolean)
            MyBase.New(bEnabled)
        End Sub
    End Class

    Public Class CustomLabel
        Public Property FromPosition As Double
        Public Property ToPosition As Double
        Public Property Text As String = ""
    End Class

    Public Class CustomLabelsCollection
        Inherits Collection(Of CustomLabel)

        ''' <summary>
        ''' Adds a label shown centred between the two axis positions and returns it.
        ''' </summary>
        Public Overloads Function Add(ByVal fromPosition As Double, ByVal toPosition As Double, ByVal text As String) As CustomLabel
            Dim label As New CustomLabel
            label.FromPosition = fromPosition
            label.ToPosition = toPosition
            label.Text = text
            Add(label)
            Return label
        End Function
    End Class

End Namespace
