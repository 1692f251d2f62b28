<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDeleteAllAlg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDeleteAllAlg))
        Me.chkIgnore = New System.Windows.Forms.CheckBox()
        Me.btnNo = New System.Windows.Forms.Button()
        Me.btnYes = New System.Windows.Forms.Button()
        Me.rtextConfirm = New System.Windows.Forms.RichTextBox()
        Me.pictWarn = New System.Windows.Forms.PictureBox()
        CType(Me.pictWarn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkIgnore
        '
        Me.chkIgnore.AutoSize = True
        Me.chkIgnore.Location = New System.Drawing.Point(14, 137)
        Me.chkIgnore.Name = "chkIgnore"
        Me.chkIgnore.Size = New System.Drawing.Size(256, 17)
        Me.chkIgnore.TabIndex = 2
        Me.chkIgnore.Text = "&Do not display this warning dialog again."
        Me.chkIgnore.UseVisualStyleBackColor = True
        '
        'btnNo
        '
        Me.btnNo.BackColor = System.Drawing.SystemColors.Control
        Me.btnNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnNo.Location = New System.Drawing.Point(213, 104)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(94, 26)
        Me.btnNo.TabIndex = 0
        Me.btnNo.Text = "&No"
        Me.btnNo.UseVisualStyleBackColor = False
        '
        'btnYes
        '
        Me.btnYes.BackColor = System.Drawing.SystemColors.Control
        Me.btnYes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnYes.Location = New System.Drawing.Point(93, 104)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(94, 26)
        Me.btnYes.TabIndex = 1
        Me.btnYes.Text = "&Yes"
        Me.btnYes.UseVisualStyleBackColor = False
        '
        'rtextConfirm
        '
        Me.rtextConfirm.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.rtextConfirm.BackColor = System.Drawing.Color.Black
        Me.rtextConfirm.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtextConfirm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtextConfirm.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.rtextConfirm.Location = New System.Drawing.Point(93, 37)
        Me.rtextConfirm.Name = "rtextConfirm"
        Me.rtextConfirm.ReadOnly = True
        Me.rtextConfirm.Size = New System.Drawing.Size(275, 36)
        Me.rtextConfirm.TabIndex = 3
        Me.rtextConfirm.Text = "Are you SURE you want to remove all of the algorithms from the charger?"
        '
        'pictWarn
        '
        Me.pictWarn.BackColor = System.Drawing.Color.White
        Me.pictWarn.Location = New System.Drawing.Point(26, 30)
        Me.pictWarn.Name = "pictWarn"
        Me.pictWarn.Size = New System.Drawing.Size(48, 48)
        Me.pictWarn.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pictWarn.TabIndex = 5
        Me.pictWarn.TabStop = False
        Me.pictWarn.Tag = ""
        '
        'frmDeleteAllAlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(399, 159)
        Me.Controls.Add(Me.pictWarn)
        Me.Controls.Add(Me.chkIgnore)
        Me.Controls.Add(Me.btnNo)
        Me.Controls.Add(Me.btnYes)
        Me.Controls.Add(Me.rtextConfirm)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDeleteAllAlg"
        Me.Text = "WARNING"
        CType(Me.pictWarn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkIgnore As System.Windows.Forms.CheckBox
    Friend WithEvents btnNo As System.Windows.Forms.Button
    Friend WithEvents btnYes As System.Windows.Forms.Button
    Friend WithEvents rtextConfirm As System.Windows.Forms.RichTextBox
    Friend WithEvents pictWarn As System.Windows.Forms.PictureBox
End Class
