Partial Class frmCOMSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOk As System.Windows.Forms.Button
    Friend WithEvents chkSingleWire As System.Windows.Forms.CheckBox
    Friend WithEvents cmbPort As System.Windows.Forms.ComboBox
    Friend WithEvents lblBaud As System.Windows.Forms.Label
    Friend WithEvents lblParity As System.Windows.Forms.Label
    Friend WithEvents lblStop As System.Windows.Forms.Label
    Friend WithEvents lblData As System.Windows.Forms.Label
    Friend WithEvents nudData As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbParity As System.Windows.Forms.ComboBox
    Friend WithEvents nudStop As System.Windows.Forms.NumericUpDown
    Friend WithEvents grpAdvanced As System.Windows.Forms.GroupBox
    Friend WithEvents lstBaud As System.Windows.Forms.ListBox
    Friend WithEvents cmbBaudrate As System.Windows.Forms.ComboBox
    Friend WithEvents lblConnect As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCOMSettings))
        Me.butOk = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.chkSingleWire = New System.Windows.Forms.CheckBox()
        Me.cmbPort = New System.Windows.Forms.ComboBox()
        Me.lblBaud = New System.Windows.Forms.Label()
        Me.cmbParity = New System.Windows.Forms.ComboBox()
        Me.lblParity = New System.Windows.Forms.Label()
        Me.lblStop = New System.Windows.Forms.Label()
        Me.lblData = New System.Windows.Forms.Label()
        Me.nudData = New System.Windows.Forms.NumericUpDown()
        Me.nudStop = New System.Windows.Forms.NumericUpDown()
        Me.grpAdvanced = New System.Windows.Forms.GroupBox()
        Me.cmbBaudrate = New System.Windows.Forms.ComboBox()
        Me.lblConnect = New System.Windows.Forms.Label()
        Me.lstBaud = New System.Windows.Forms.ListBox()
        CType(Me.nudData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAdvanced.SuspendLayout()
        Me.SuspendLayout()
        '
        'butOk
        '
        Me.butOk.BackColor = System.Drawing.SystemColors.Control
        Me.butOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butOk.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.butOk.Location = New System.Drawing.Point(65, 168)
        Me.butOk.Name = "butOk"
        Me.butOk.Size = New System.Drawing.Size(73, 32)
        Me.butOk.TabIndex = 1
        Me.butOk.Text = "&OK"
        Me.butOk.UseVisualStyleBackColor = False
        '
        'butCancel
        '
        Me.butCancel.BackColor = System.Drawing.SystemColors.Control
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.butCancel.Location = New System.Drawing.Point(144, 168)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(73, 32)
        Me.butCancel.TabIndex = 2
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = False
        '
        'chkSingleWire
        '
        Me.chkSingleWire.BackColor = System.Drawing.Color.Black
        Me.chkSingleWire.Checked = True
        Me.chkSingleWire.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSingleWire.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSingleWire.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSingleWire.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.chkSingleWire.Location = New System.Drawing.Point(16, 151)
        Me.chkSingleWire.Name = "chkSingleWire"
        Me.chkSingleWire.Size = New System.Drawing.Size(146, 31)
        Me.chkSingleWire.TabIndex = 7
        Me.chkSingleWire.Text = "Single Wire Link"
        Me.chkSingleWire.UseVisualStyleBackColor = False
        '
        'cmbPort
        '
        Me.cmbPort.BackColor = System.Drawing.Color.Gray
        Me.cmbPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPort.ForeColor = System.Drawing.SystemColors.Info
        Me.cmbPort.ItemHeight = 16
        Me.cmbPort.Location = New System.Drawing.Point(12, 56)
        Me.cmbPort.Name = "cmbPort"
        Me.cmbPort.Size = New System.Drawing.Size(258, 24)
        Me.cmbPort.TabIndex = 0
        '
        'lblBaud
        '
        Me.lblBaud.BackColor = System.Drawing.Color.Black
        Me.lblBaud.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBaud.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblBaud.Location = New System.Drawing.Point(15, 29)
        Me.lblBaud.Name = "lblBaud"
        Me.lblBaud.Size = New System.Drawing.Size(73, 16)
        Me.lblBaud.TabIndex = 12
        Me.lblBaud.Text = "Baudrate:"
        Me.lblBaud.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbParity
        '
        Me.cmbParity.BackColor = System.Drawing.Color.Gray
        Me.cmbParity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbParity.ForeColor = System.Drawing.SystemColors.Info
        Me.cmbParity.ItemHeight = 16
        Me.cmbParity.Items.AddRange(New Object() {"Even", "None", "Odd", "Mark", "Space"})
        Me.cmbParity.Location = New System.Drawing.Point(92, 91)
        Me.cmbParity.Name = "cmbParity"
        Me.cmbParity.Size = New System.Drawing.Size(93, 24)
        Me.cmbParity.TabIndex = 5
        Me.cmbParity.Text = "Even"
        '
        'lblParity
        '
        Me.lblParity.BackColor = System.Drawing.Color.Black
        Me.lblParity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblParity.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblParity.Location = New System.Drawing.Point(15, 95)
        Me.lblParity.Name = "lblParity"
        Me.lblParity.Size = New System.Drawing.Size(73, 16)
        Me.lblParity.TabIndex = 14
        Me.lblParity.Text = "Parity:"
        Me.lblParity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStop
        '
        Me.lblStop.BackColor = System.Drawing.Color.Black
        Me.lblStop.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStop.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblStop.Location = New System.Drawing.Point(15, 127)
        Me.lblStop.Name = "lblStop"
        Me.lblStop.Size = New System.Drawing.Size(73, 16)
        Me.lblStop.TabIndex = 16
        Me.lblStop.Text = "Stop Bits:"
        Me.lblStop.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblData
        '
        Me.lblData.BackColor = System.Drawing.Color.Black
        Me.lblData.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblData.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblData.Location = New System.Drawing.Point(15, 61)
        Me.lblData.Name = "lblData"
        Me.lblData.Size = New System.Drawing.Size(73, 16)
        Me.lblData.TabIndex = 19
        Me.lblData.Text = "Data bits:"
        Me.lblData.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudData
        '
        Me.nudData.BackColor = System.Drawing.Color.Gray
        Me.nudData.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudData.ForeColor = System.Drawing.SystemColors.Info
        Me.nudData.Location = New System.Drawing.Point(92, 59)
        Me.nudData.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.nudData.Minimum = New Decimal(New Integer() {7, 0, 0, 0})
        Me.nudData.Name = "nudData"
        Me.nudData.Size = New System.Drawing.Size(93, 22)
        Me.nudData.TabIndex = 4
        Me.nudData.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'nudStop
        '
        Me.nudStop.BackColor = System.Drawing.Color.Gray
        Me.nudStop.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudStop.ForeColor = System.Drawing.SystemColors.Info
        Me.nudStop.Location = New System.Drawing.Point(92, 125)
        Me.nudStop.Maximum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.nudStop.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudStop.Name = "nudStop"
        Me.nudStop.Size = New System.Drawing.Size(93, 22)
        Me.nudStop.TabIndex = 6
        Me.nudStop.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'grpAdvanced
        '
        Me.grpAdvanced.BackColor = System.Drawing.Color.Black
        Me.grpAdvanced.Controls.Add(Me.chkSingleWire)
        Me.grpAdvanced.Controls.Add(Me.lblBaud)
        Me.grpAdvanced.Controls.Add(Me.cmbBaudrate)
        Me.grpAdvanced.Controls.Add(Me.cmbParity)
        Me.grpAdvanced.Controls.Add(Me.lblParity)
        Me.grpAdvanced.Controls.Add(Me.lblStop)
        Me.grpAdvanced.Controls.Add(Me.lblData)
        Me.grpAdvanced.Controls.Add(Me.nudData)
        Me.grpAdvanced.Controls.Add(Me.nudStop)
        Me.grpAdvanced.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpAdvanced.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.grpAdvanced.Location = New System.Drawing.Point(291, 12)
        Me.grpAdvanced.Name = "grpAdvanced"
        Me.grpAdvanced.Size = New System.Drawing.Size(205, 188)
        Me.grpAdvanced.TabIndex = 22
        Me.grpAdvanced.TabStop = False
        Me.grpAdvanced.Text = "Advanced"
        '
        'cmbBaudrate
        '
        Me.cmbBaudrate.BackColor = System.Drawing.Color.Gray
        Me.cmbBaudrate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbBaudrate.ForeColor = System.Drawing.SystemColors.Info
        Me.cmbBaudrate.ItemHeight = 16
        Me.cmbBaudrate.Items.AddRange(New Object() {"9600", "14400", "19200", "38400", "57600"})
        Me.cmbBaudrate.Location = New System.Drawing.Point(92, 25)
        Me.cmbBaudrate.Name = "cmbBaudrate"
        Me.cmbBaudrate.Size = New System.Drawing.Size(91, 24)
        Me.cmbBaudrate.TabIndex = 3
        Me.cmbBaudrate.Text = "9600"
        '
        'lblConnect
        '
        Me.lblConnect.BackColor = System.Drawing.Color.Black
        Me.lblConnect.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConnect.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblConnect.Location = New System.Drawing.Point(12, 16)
        Me.lblConnect.Name = "lblConnect"
        Me.lblConnect.Size = New System.Drawing.Size(223, 32)
        Me.lblConnect.TabIndex = 23
        Me.lblConnect.Text = "QuiQ Charger is connected to:"
        Me.lblConnect.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lstBaud
        '
        Me.lstBaud.Location = New System.Drawing.Point(0, 0)
        Me.lstBaud.Name = "lstBaud"
        Me.lstBaud.Size = New System.Drawing.Size(120, 95)
        Me.lstBaud.TabIndex = 0
        '
        'frmCOMSettings
        '
        Me.AcceptButton = Me.butOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Black
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(506, 212)
        Me.Controls.Add(Me.lblConnect)
        Me.Controls.Add(Me.grpAdvanced)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOk)
        Me.Controls.Add(Me.cmbPort)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCOMSettings"
        Me.Text = "COM Settings"
        CType(Me.nudData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAdvanced.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
