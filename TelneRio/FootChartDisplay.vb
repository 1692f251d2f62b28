Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' The small chart at the foot of SuperSizeView, beside its LargeChartDisplay. The form's designer
''' gives it its chart area, legend and series, and the form scales it with the window together with
''' the large chart; everything it draws comes from the chart itself.
''' </summary>
Public Class FootChartDisplay
    Inherits Chart

    ''' <summary>
    ''' Joins the form's component container, so the chart is disposed with the form's components.
    ''' </summary>
    Public Sub New(ByVal container As IContainer)
        MyBase.New()

        If container IsNot Nothing Then
            container.Add(Me)
        End If
    End Sub

End Class
