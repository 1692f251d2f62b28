<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GenerateCSVDlg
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
        Me.gbTables = New System.Windows.Forms.GroupBox()
        Me.chkChargeEvents = New System.Windows.Forms.CheckBox()
        Me.chkSystemEvents = New System.Windows.Forms.CheckBox()
        Me.gbFile = New System.Windows.Forms.GroupBox()
        Me.edtFileName = New System.Windows.Forms.TextBox()
        Me.btnFile = New System.Windows.Forms.Button()
        Me.lblFileInstructions = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gbTables.SuspendLayout()
        Me.gbFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbTables
        '
        Me.gbTables.Controls.Add(Me.chkChargeEvents)
        Me.gbTables.Controls.Add(Me.chkSystemEvents)
        Me.gbTables.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbTables.Location = New System.Drawing.Point(12, 12)
        Me.gbTables.Name = "gbTables"
        Me.gbTables.Size = New System.Drawing.Size(476, 56)
        Me.gbTables.TabIndex = 0
        Me.gbTables.TabStop = False
        Me.gbTables.Text = "Events to Save"
        '
        'chkChargeEvents
        '
        Me.chkChargeEvents.AutoSize = True
        Me.chkChargeEvents.Checked = True
        Me.chkChargeEvents.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkChargeEvents.Location = New System.Drawing.Point(15, 24)
        Me.chkChargeEvents.Name = "chkChargeEvents"
        Me.chkChargeEvents.TabIndex = 0
        Me.chkChargeEvents.Text = "Charge Events"
        '
        'chkSystemEvents
        '
        Me.chkSystemEvents.AutoSize = True
        Me.chkSystemEvents.Checked = True
        Me.chkSystemEvents.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSystemEvents.Location = New System.Drawing.Point(200, 24)
        Me.chkSystemEvents.Name = "chkSystemEvents"
        Me.chkSystemEvents.TabIndex = 1
        Me.chkSystemEvents.Text = "System Events"
        '
        'gbFile
        '
        Me.gbFile.Controls.Add(Me.edtFileName)
        Me.gbFile.Controls.Add(Me.btnFile)
        Me.gbFile.Controls.Add(Me.lblFileInstructions)
        Me.gbFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFile.Location = New System.Drawing.Point(12, 80)
        Me.gbFile.Name = "gbFile"
        Me.gbFile.Size = New System.Drawing.Size(476, 96)
        Me.gbFile.TabIndex = 1
        Me.gbFile.TabStop = False
        Me.gbFile.Text = "CSV Filename to Save"
        '
        'edtFileName
        '
        Me.edtFileName.Location = New System.Drawing.Point(8, 24)
        Me.edtFileName.Name = "edtFileName"
        Me.edtFileName.Size = New System.Drawing.Size(420, 22)
        Me.edtFileName.TabIndex = 0
        '
        'btnFile
        '
        Me.btnFile.BackColor = System.Drawing.SystemColors.Control
        Me.btnFile.ForeColor = System.Drawing.Color.Black
        Me.btnFile.Location = New System.Drawing.Point(434, 23)
        Me.btnFile.Name = "btnFile"
        Me.btnFile.Size = New System.Drawing.Size(34, 24)
        Me.btnFile.TabIndex = 1
        Me.btnFile.Text = "..."
        Me.btnFile.UseVisualStyleBackColor = False
        '
        'lblFileInstructions
        '
        Me.lblFileInstructions.Location = New System.Drawing.Point(8, 54)
        Me.lblFileInstructions.Name = "lblFileInstructions"
        Me.lblFileInstructions.Size = New System.Drawing.Size(460, 36)
        Me.lblFileInstructions.TabIndex = 2
        Me.lblFileInstructions.Text = "With both kinds chosen, each is saved to its own file:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "the name above with -Charge or -System added."
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.SystemColors.Control
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Black
        Me.btnSave.Location = New System.Drawing.Point(306, 188)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(88, 31)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "&Save"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.Black
        Me.btnCancel.Location = New System.Drawing.Point(400, 188)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 31)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'GenerateCSVDlg
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(500, 231)
        Me.Controls.Add(Me.gbTables)
        Me.Controls.Add(Me.gbFile)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GenerateCSVDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Save Records as CSV file from the Database"
        Me.gbTables.ResumeLayout(False)
        Me.gbTables.PerformLayout()
        Me.gbFile.ResumeLayout(False)
        Me.gbFile.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbTables As System.Windows.Forms.GroupBox
    Friend WithEvents chkChargeEvents As System.Windows.Forms.CheckBox
    Friend WithEvents chkSystemEvents As System.Windows.Forms.CheckBox
    Friend WithEvents gbFile As System.Windows.Forms.GroupBox
    Friend WithEvents edtFileName As System.Windows.Forms.TextBox
    Friend WithEvents btnFile As System.Windows.Forms.Button
    Friend WithEvents lblFileInstructions As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
