<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.CLSCompliant(False)> _
Partial Class SuperSizeView
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend2 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SuperSizeView))
        Me.SuperMenuStrip = New System.Windows.Forms.MenuStrip()
        Me.DisplayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChargeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VoltageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VoltageTemperatureCompensatedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CurrentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AmpHoursToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InternalTemperatureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BatteryTemperatureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cbTimeAxis = New System.Windows.Forms.ComboBox()
        Me.lblSetXTime = New System.Windows.Forms.Label()
        Me.lblSetY = New System.Windows.Forms.Label()
        Me.cbYAxis = New System.Windows.Forms.ComboBox()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.largeChart = New TelneRio.LargeChartDisplay(Me.components)
        Me.footerChart = New TelneRio.FootChartDisplay(Me.components)
        Me.SuperMenuStrip.SuspendLayout()
        CType(Me.largeChart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.footerChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SuperMenuStrip
        '
        Me.SuperMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DisplayToolStripMenuItem})
        Me.SuperMenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.SuperMenuStrip.Name = "SuperMenuStrip"
        Me.SuperMenuStrip.Size = New System.Drawing.Size(969, 24)
        Me.SuperMenuStrip.TabIndex = 1
        Me.SuperMenuStrip.Text = "MenuStrip1"
        '
        'DisplayToolStripMenuItem
        '
        Me.DisplayToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChargeToolStripMenuItem, Me.VoltageToolStripMenuItem, Me.VoltageTemperatureCompensatedToolStripMenuItem, Me.CurrentToolStripMenuItem, Me.AmpHoursToolStripMenuItem, Me.InternalTemperatureToolStripMenuItem, Me.BatteryTemperatureToolStripMenuItem})
        Me.DisplayToolStripMenuItem.Name = "DisplayToolStripMenuItem"
        Me.DisplayToolStripMenuItem.Size = New System.Drawing.Size(53, 20)
        Me.DisplayToolStripMenuItem.Text = "&Display"
        '
        'ChargeToolStripMenuItem
        '
        Me.ChargeToolStripMenuItem.Name = "ChargeToolStripMenuItem"
        Me.ChargeToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.ChargeToolStripMenuItem.Text = "Char&ge Time"
        '
        'VoltageToolStripMenuItem
        '
        Me.VoltageToolStripMenuItem.Name = "VoltageToolStripMenuItem"
        Me.VoltageToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.VoltageToolStripMenuItem.Text = "&Voltage - Filtered"
        '
        'VoltageTemperatureCompensatedToolStripMenuItem
        '
        Me.VoltageTemperatureCompensatedToolStripMenuItem.Name = "VoltageTemperatureCompensatedToolStripMenuItem"
        Me.VoltageTemperatureCompensatedToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.VoltageTemperatureCompensatedToolStripMenuItem.Text = "Voltage - &Temperature Compensated"
        '
        'CurrentToolStripMenuItem
        '
        Me.CurrentToolStripMenuItem.Name = "CurrentToolStripMenuItem"
        Me.CurrentToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.CurrentToolStripMenuItem.Text = "&Current"
        '
        'AmpHoursToolStripMenuItem
        '
        Me.AmpHoursToolStripMenuItem.Name = "AmpHoursToolStripMenuItem"
        Me.AmpHoursToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.AmpHoursToolStripMenuItem.Text = "&Amp-Hours"
        '
        'InternalTemperatureToolStripMenuItem
        '
        Me.InternalTemperatureToolStripMenuItem.Name = "InternalTemperatureToolStripMenuItem"
        Me.InternalTemperatureToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.InternalTemperatureToolStripMenuItem.Text = "&Internal Temperature"
        '
        'BatteryTemperatureToolStripMenuItem
        '
        Me.BatteryTemperatureToolStripMenuItem.Name = "BatteryTemperatureToolStripMenuItem"
        Me.BatteryTemperatureToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.BatteryTemperatureToolStripMenuItem.Text = "&Battery Temperature"
        '
        'cbTimeAxis
        '
        Me.cbTimeAxis.FormattingEnabled = True
        Me.cbTimeAxis.Items.AddRange(New Object() {"1", "2", "4", "8", "12", "24"})
        Me.cbTimeAxis.Location = New System.Drawing.Point(882, 436)
        Me.cbTimeAxis.Name = "cbTimeAxis"
        Me.cbTimeAxis.Size = New System.Drawing.Size(75, 21)
        Me.cbTimeAxis.TabIndex = 4
        '
        'lblSetXTime
        '
        Me.lblSetXTime.AutoSize = True
        Me.lblSetXTime.Location = New System.Drawing.Point(882, 420)
        Me.lblSetXTime.Name = "lblSetXTime"
        Me.lblSetXTime.Size = New System.Drawing.Size(74, 13)
        Me.lblSetXTime.TabIndex = 3
        Me.lblSetXTime.Text = "X Axis (hours):"
        '
        'lblSetY
        '
        Me.lblSetY.AutoSize = True
        Me.lblSetY.Location = New System.Drawing.Point(882, 487)
        Me.lblSetY.Name = "lblSetY"
        Me.lblSetY.Size = New System.Drawing.Size(68, 13)
        Me.lblSetY.TabIndex = 5
        Me.lblSetY.Text = "Y Axis (V, A):"
        '
        'cbYAxis
        '
        Me.cbYAxis.FormattingEnabled = True
        Me.cbYAxis.Location = New System.Drawing.Point(882, 503)
        Me.cbYAxis.Name = "cbYAxis"
        Me.cbYAxis.Size = New System.Drawing.Size(75, 21)
        Me.cbYAxis.TabIndex = 6
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(882, 372)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(75, 23)
        Me.btnReset.TabIndex = 2
        Me.btnReset.Text = "&Reset"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'largeChart
        '
        ChartArea1.Name = "ChartArea1"
        Me.largeChart.ChartAreas.Add(ChartArea1)
        Legend1.Name = "Legend1"
        Me.largeChart.Legends.Add(Legend1)
        Me.largeChart.Location = New System.Drawing.Point(108, 27)
        Me.largeChart.Name = "largeChart"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Me.largeChart.Series.Add(Series1)
        Me.largeChart.Size = New System.Drawing.Size(768, 496)
        Me.largeChart.TabIndex = 0
        Me.largeChart.Text = "LargeChartDisplay1"
        '
        'footerChart
        '
        ChartArea2.Name = "ChartArea1"
        Me.footerChart.ChartAreas.Add(ChartArea2)
        Legend2.Name = "Legend1"
        Me.footerChart.Legends.Add(Legend2)
        Me.footerChart.Location = New System.Drawing.Point(12, 472)
        Me.footerChart.Name = "footerChart"
        Series2.ChartArea = "ChartArea1"
        Series2.Legend = "Legend1"
        Series2.Name = "Series1"
        Me.footerChart.Series.Add(Series2)
        Me.footerChart.Size = New System.Drawing.Size(134, 51)
        Me.footerChart.TabIndex = 7
        Me.footerChart.Text = "FootChartDisplay1"
        Me.footerChart.Visible = False
        '
        'SuperSizeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(969, 535)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.cbYAxis)
        Me.Controls.Add(Me.lblSetY)
        Me.Controls.Add(Me.lblSetXTime)
        Me.Controls.Add(Me.cbTimeAxis)
        Me.Controls.Add(Me.largeChart)
        Me.Controls.Add(Me.footerChart)
        Me.Controls.Add(Me.SuperMenuStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.SuperMenuStrip
        Me.Name = "SuperSizeView"
        Me.Text = "Chart Display View"
        Me.SuperMenuStrip.ResumeLayout(False)
        Me.SuperMenuStrip.PerformLayout()
        CType(Me.largeChart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.footerChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents footerChart As TelneRio.FootChartDisplay
    Friend WithEvents largeChart As TelneRio.LargeChartDisplay
    Friend WithEvents SuperMenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents DisplayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChargeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VoltageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CurrentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AmpHoursToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InternalTemperatureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BatteryTemperatureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cbTimeAxis As System.Windows.Forms.ComboBox
    Friend WithEvents lblSetXTime As System.Windows.Forms.Label
    Friend WithEvents VoltageTemperatureCompensatedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblSetY As System.Windows.Forms.Label
    Friend WithEvents cbYAxis As System.Windows.Forms.ComboBox
    Friend WithEvents btnReset As System.Windows.Forms.Button
End Class
