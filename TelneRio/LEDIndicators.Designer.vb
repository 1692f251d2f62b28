<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LEDIndicators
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
        Me.picPerc100 = New System.Windows.Forms.PictureBox()
        Me.picPerc80 = New System.Windows.Forms.PictureBox()
        Me.picAC = New System.Windows.Forms.PictureBox()
        Me.picFault = New System.Windows.Forms.PictureBox()
        Me.lblPerc100 = New System.Windows.Forms.Label()
        Me.lblPerc80 = New System.Windows.Forms.Label()
        Me.lblAC = New System.Windows.Forms.Label()
        Me.lblFault = New System.Windows.Forms.Label()
        Me.timerFlash = New System.Windows.Forms.Timer(Me.components)
        CType(Me.picPerc100, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPerc80, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFault, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picPerc100
        '
        Me.picPerc100.Location = New System.Drawing.Point(18, 12)
        Me.picPerc100.Name = "picPerc100"
        Me.picPerc100.Size = New System.Drawing.Size(48, 48)
        Me.picPerc100.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picPerc100.TabIndex = 0
        Me.picPerc100.TabStop = False
        '
        'picPerc80
        '
        Me.picPerc80.Location = New System.Drawing.Point(88, 12)
        Me.picPerc80.Name = "picPerc80"
        Me.picPerc80.Size = New System.Drawing.Size(48, 48)
        Me.picPerc80.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picPerc80.TabIndex = 1
        Me.picPerc80.TabStop = False
        '
        'picAC
        '
        Me.picAC.Location = New System.Drawing.Point(158, 12)
        Me.picAC.Name = "picAC"
        Me.picAC.Size = New System.Drawing.Size(48, 48)
        Me.picAC.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picAC.TabIndex = 2
        Me.picAC.TabStop = False
        '
        'picFault
        '
        Me.picFault.Location = New System.Drawing.Point(228, 12)
        Me.picFault.Name = "picFault"
        Me.picFault.Size = New System.Drawing.Size(48, 48)
        Me.picFault.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picFault.TabIndex = 3
        Me.picFault.TabStop = False
        '
        'lblPerc100
        '
        Me.lblPerc100.Location = New System.Drawing.Point(12, 64)
        Me.lblPerc100.Name = "lblPerc100"
        Me.lblPerc100.Size = New System.Drawing.Size(60, 13)
        Me.lblPerc100.TabIndex = 4
        Me.lblPerc100.Text = "100%"
        Me.lblPerc100.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblPerc80
        '
        Me.lblPerc80.Location = New System.Drawing.Point(82, 64)
        Me.lblPerc80.Name = "lblPerc80"
        Me.lblPerc80.Size = New System.Drawing.Size(60, 13)
        Me.lblPerc80.TabIndex = 5
        Me.lblPerc80.Text = "80%"
        Me.lblPerc80.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblAC
        '
        Me.lblAC.Location = New System.Drawing.Point(152, 64)
        Me.lblAC.Name = "lblAC"
        Me.lblAC.Size = New System.Drawing.Size(60, 13)
        Me.lblAC.TabIndex = 6
        Me.lblAC.Text = "AC"
        Me.lblAC.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblFault
        '
        Me.lblFault.Location = New System.Drawing.Point(222, 64)
        Me.lblFault.Name = "lblFault"
        Me.lblFault.Size = New System.Drawing.Size(60, 13)
        Me.lblFault.TabIndex = 7
        Me.lblFault.Text = "Fault"
        Me.lblFault.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'timerFlash
        '
        Me.timerFlash.Interval = 500
        '
        'LEDIndicators
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(294, 89)
        Me.Controls.Add(Me.lblFault)
        Me.Controls.Add(Me.lblAC)
        Me.Controls.Add(Me.lblPerc80)
        Me.Controls.Add(Me.lblPerc100)
        Me.Controls.Add(Me.picFault)
        Me.Controls.Add(Me.picAC)
        Me.Controls.Add(Me.picPerc80)
        Me.Controls.Add(Me.picPerc100)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "LEDIndicators"
        Me.Text = "Charger Indicators"
        CType(Me.picPerc100, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPerc80, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFault, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picPerc100 As System.Windows.Forms.PictureBox
    Friend WithEvents picPerc80 As System.Windows.Forms.PictureBox
    Friend WithEvents picAC As System.Windows.Forms.PictureBox
    Friend WithEvents picFault As System.Windows.Forms.PictureBox
    Friend WithEvents lblPerc100 As System.Windows.Forms.Label
    Friend WithEvents lblPerc80 As System.Windows.Forms.Label
    Friend WithEvents lblAC As System.Windows.Forms.Label
    Friend WithEvents lblFault As System.Windows.Forms.Label
    Friend WithEvents timerFlash As System.Windows.Forms.Timer
End Class
