<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UploadCharger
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UploadCharger))
        Me.lblDatabase = New System.Windows.Forms.Label
        Me.lblCurrSN = New System.Windows.Forms.Label
        Me.gbSelection = New System.Windows.Forms.GroupBox
        Me.chkSelectDB = New System.Windows.Forms.CheckBox
        Me.edtSelect = New System.Windows.Forms.TextBox
        Me.btnNavigate = New System.Windows.Forms.Button
        Me.chkReplaceSN = New System.Windows.Forms.CheckBox
        Me.lblSelectSN = New System.Windows.Forms.Label
        Me.cbSerialNumber = New System.Windows.Forms.ComboBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.gbSelection.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatabase.Location = New System.Drawing.Point(17, 18)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(112, 16)
        Me.lblDatabase.TabIndex = 0
        Me.lblDatabase.Text = "Select Database:"
        '
        'lblCurrSN
        '
        Me.lblCurrSN.AutoSize = True
        Me.lblCurrSN.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrSN.Location = New System.Drawing.Point(17, 99)
        Me.lblCurrSN.Name = "lblCurrSN"
        Me.lblCurrSN.Size = New System.Drawing.Size(234, 16)
        Me.lblCurrSN.TabIndex = 4
        Me.lblCurrSN.Text = "Attached Charger Serial Number Here"
        '
        'gbSelection
        '
        Me.gbSelection.Controls.Add(Me.chkSelectDB)
        Me.gbSelection.Controls.Add(Me.edtSelect)
        Me.gbSelection.Controls.Add(Me.btnNavigate)
        Me.gbSelection.Controls.Add(Me.chkReplaceSN)
        Me.gbSelection.Controls.Add(Me.lblSelectSN)
        Me.gbSelection.Controls.Add(Me.cbSerialNumber)
        Me.gbSelection.Controls.Add(Me.lblCurrSN)
        Me.gbSelection.Controls.Add(Me.lblDatabase)
        Me.gbSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbSelection.Location = New System.Drawing.Point(12, 12)
        Me.gbSelection.Name = "gbSelection"
        Me.gbSelection.Size = New System.Drawing.Size(642, 237)
        Me.gbSelection.TabIndex = 2
        Me.gbSelection.TabStop = False
        '
        'chkSelectDB
        '
        Me.chkSelectDB.AutoSize = True
        Me.chkSelectDB.Location = New System.Drawing.Point(17, 65)
        Me.chkSelectDB.Name = "chkSelectDB"
        Me.chkSelectDB.Size = New System.Drawing.Size(232, 20)
        Me.chkSelectDB.TabIndex = 3
        Me.chkSelectDB.Text = "Use currently connected database"
        Me.chkSelectDB.UseVisualStyleBackColor = True
        '
        'edtSelect
        '
        Me.edtSelect.Location = New System.Drawing.Point(17, 37)
        Me.edtSelect.Name = "edtSelect"
        Me.edtSelect.Size = New System.Drawing.Size(572, 22)
        Me.edtSelect.TabIndex = 1
        '
        'btnNavigate
        '
        Me.btnNavigate.BackColor = System.Drawing.SystemColors.Control
        Me.btnNavigate.ForeColor = System.Drawing.Color.Black
        Me.btnNavigate.Location = New System.Drawing.Point(595, 36)
        Me.btnNavigate.Name = "btnNavigate"
        Me.btnNavigate.Size = New System.Drawing.Size(41, 23)
        Me.btnNavigate.TabIndex = 2
        Me.btnNavigate.Text = "..."
        Me.btnNavigate.UseVisualStyleBackColor = False
        '
        'chkReplaceSN
        '
        Me.chkReplaceSN.AutoSize = True
        Me.chkReplaceSN.Location = New System.Drawing.Point(17, 196)
        Me.chkReplaceSN.Name = "chkReplaceSN"
        Me.chkReplaceSN.Size = New System.Drawing.Size(519, 20)
        Me.chkReplaceSN.TabIndex = 7
        Me.chkReplaceSN.Text = "&Replace the Serial Number of the charger with the selected database serial number" & _
            ""
        Me.chkReplaceSN.UseVisualStyleBackColor = True
        Me.chkReplaceSN.Visible = False
        '
        'lblSelectSN
        '
        Me.lblSelectSN.AutoSize = True
        Me.lblSelectSN.Location = New System.Drawing.Point(17, 127)
        Me.lblSelectSN.Name = "lblSelectSN"
        Me.lblSelectSN.Size = New System.Drawing.Size(354, 16)
        Me.lblSelectSN.TabIndex = 5
        Me.lblSelectSN.Text = "Select the data in the database for the given serial number:"
        '
        'cbSerialNumber
        '
        Me.cbSerialNumber.FormattingEnabled = True
        Me.cbSerialNumber.Location = New System.Drawing.Point(17, 146)
        Me.cbSerialNumber.Name = "cbSerialNumber"
        Me.cbSerialNumber.Size = New System.Drawing.Size(315, 24)
        Me.cbSerialNumber.TabIndex = 6
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.ForeColor = System.Drawing.Color.Black
        Me.btnOK.Location = New System.Drawing.Point(486, 263)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(79, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.Black
        Me.btnCancel.Location = New System.Drawing.Point(575, 263)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'UploadCharger
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(666, 292)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.gbSelection)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "UploadCharger"
        Me.Text = "Upload Events from PC to Charger"
        Me.gbSelection.ResumeLayout(False)
        Me.gbSelection.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents lblCurrSN As System.Windows.Forms.Label
    Friend WithEvents gbSelection As System.Windows.Forms.GroupBox
    Friend WithEvents lblSelectSN As System.Windows.Forms.Label
    Friend WithEvents cbSerialNumber As System.Windows.Forms.ComboBox
    Friend WithEvents chkReplaceSN As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnNavigate As System.Windows.Forms.Button
    Friend WithEvents chkSelectDB As System.Windows.Forms.CheckBox
    Friend WithEvents edtSelect As System.Windows.Forms.TextBox
End Class
