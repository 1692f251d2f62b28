<CLSCompliant(False)> _
<global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NumberView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NumberView))
        Me.ledPoint = New TelneRio.LED
        Me.ledExtraLetter = New TelneRio.LED
        Me.ledLetter = New TelneRio.LED
        Me.ledHundredths = New TelneRio.LED
        Me.ledTenths = New TelneRio.LED
        Me.ledOnes = New TelneRio.LED
        Me.ledSign = New TelneRio.LED
        Me.ledTens = New TelneRio.LED
        Me.ledHundreds = New TelneRio.LED
        Me.SuspendLayout()
        '
        'ledPoint
        '
        Me.ledPoint.Location = New System.Drawing.Point(201, 12)
        Me.ledPoint.Name = "ledPoint"
        Me.ledPoint.Size = New System.Drawing.Size(40, 56)
        Me.ledPoint.TabIndex = 3
        '
        'ledExtraLetter
        '
        Me.ledExtraLetter.Location = New System.Drawing.Point(381, 12)
        Me.ledExtraLetter.Name = "ledExtraLetter"
        Me.ledExtraLetter.Size = New System.Drawing.Size(40, 56)
        Me.ledExtraLetter.TabIndex = 7
        '
        'ledLetter
        '
        Me.ledLetter.Location = New System.Drawing.Point(340, 12)
        Me.ledLetter.Name = "ledLetter"
        Me.ledLetter.Size = New System.Drawing.Size(40, 56)
        Me.ledLetter.TabIndex = 6
        '
        'ledHundredths
        '
        Me.ledHundredths.Location = New System.Drawing.Point(283, 12)
        Me.ledHundredths.Name = "ledHundredths"
        Me.ledHundredths.Size = New System.Drawing.Size(40, 56)
        Me.ledHundredths.TabIndex = 5
        '
        'ledTenths
        '
        Me.ledTenths.Location = New System.Drawing.Point(242, 12)
        Me.ledTenths.Name = "ledTenths"
        Me.ledTenths.Size = New System.Drawing.Size(40, 56)
        Me.ledTenths.TabIndex = 4
        '
        'ledOnes
        '
        Me.ledOnes.Location = New System.Drawing.Point(160, 12)
        Me.ledOnes.Name = "ledOnes"
        Me.ledOnes.Size = New System.Drawing.Size(40, 56)
        Me.ledOnes.TabIndex = 2
        '
        'ledSign
        '
        Me.ledSign.Location = New System.Drawing.Point(36, 12)
        Me.ledSign.Name = "ledSign"
        Me.ledSign.Size = New System.Drawing.Size(40, 56)
        Me.ledSign.TabIndex = 0
        '
        'ledTens
        '
        Me.ledTens.Location = New System.Drawing.Point(119, 12)
        Me.ledTens.Name = "ledTens"
        Me.ledTens.Size = New System.Drawing.Size(40, 56)
        Me.ledTens.TabIndex = 1
        '
        'ledHundreds
        '
        Me.ledHundreds.Location = New System.Drawing.Point(78, 12)
        Me.ledHundreds.Name = "ledHundreds"
        Me.ledHundreds.Size = New System.Drawing.Size(40, 56)
        Me.ledHundreds.TabIndex = 8
        '
        'NumberView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(457, 85)
        Me.Controls.Add(Me.ledHundreds)
        Me.Controls.Add(Me.ledPoint)
        Me.Controls.Add(Me.ledExtraLetter)
        Me.Controls.Add(Me.ledLetter)
        Me.Controls.Add(Me.ledHundredths)
        Me.Controls.Add(Me.ledTenths)
        Me.Controls.Add(Me.ledOnes)
        Me.Controls.Add(Me.ledSign)
        Me.Controls.Add(Me.ledTens)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "NumberView"
        Me.Text = "NumberView"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ledTens As LED
    Friend WithEvents ledOnes As LED
    Friend WithEvents ledTenths As LED
    Friend WithEvents ledHundredths As TelneRio.LED
    Friend WithEvents ledLetter As TelneRio.LED
    Friend WithEvents ledPoint As TelneRio.LED
    Friend WithEvents ledExtraLetter As TelneRio.LED
    Friend WithEvents ledSign As TelneRio.LED
    Friend WithEvents ledHundreds As TelneRio.LED
End Class
