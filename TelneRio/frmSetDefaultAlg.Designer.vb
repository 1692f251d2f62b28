<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSetDefaultAlg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetDefaultAlg))
        Me.listViewAlgs = New System.Windows.Forms.ListView()
        Me.FileNameHdr = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.chkIgnore = New System.Windows.Forms.CheckBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblDefAlgText = New System.Windows.Forms.Label()
        Me.pictWarn = New System.Windows.Forms.PictureBox()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.lblOK = New System.Windows.Forms.Label()
        CType(Me.pictWarn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'listViewAlgs
        '
        Me.listViewAlgs.BackColor = System.Drawing.Color.Black
        Me.listViewAlgs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.FileNameHdr})
        Me.listViewAlgs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(153,Byte),Integer), CType(CType(0,Byte),Integer))
        Me.listViewAlgs.Location = New System.Drawing.Point(18, 89)
        Me.listViewAlgs.MultiSelect = false
        Me.listViewAlgs.Name = "listViewAlgs"
        Me.listViewAlgs.Size = New System.Drawing.Size(258, 195)
        Me.listViewAlgs.TabIndex = 0
        Me.listViewAlgs.UseCompatibleStateImageBehavior = false
        Me.listViewAlgs.View = System.Windows.Forms.View.Details
        '
        'FileNameHdr
        '
        Me.FileNameHdr.Text = "Algorithm Filename"
        Me.FileNameHdr.Width = 231
        '
        'chkIgnore
        '
        Me.chkIgnore.AutoSize = true
        Me.chkIgnore.Location = New System.Drawing.Point(9, 384)
        Me.chkIgnore.Name = "chkIgnore"
        Me.chkIgnore.Size = New System.Drawing.Size(198, 17)
        Me.chkIgnore.TabIndex = 5
        Me.chkIgnore.Text = "&Do not show this dialog again."
        Me.chkIgnore.UseVisualStyleBackColor = true
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(128, 295)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(114, 46)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = false
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnOK.Image = CType(resources.GetObject("btnOK.Image"),System.Drawing.Image)
        Me.btnOK.Location = New System.Drawing.Point(64, 295)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(44, 46)
        Me.btnOK.TabIndex = 3
        Me.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.UseVisualStyleBackColor = false
        '
        'lblDefAlgText
        '
        Me.lblDefAlgText.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lblDefAlgText.AutoSize = true
        Me.lblDefAlgText.Location = New System.Drawing.Point(15, 73)
        Me.lblDefAlgText.Name = "lblDefAlgText"
        Me.lblDefAlgText.Size = New System.Drawing.Size(177, 13)
        Me.lblDefAlgText.TabIndex = 6
        Me.lblDefAlgText.Text = "Select New Default Algorithm:"
        '
        'pictWarn
        '
        Me.pictWarn.BackColor = System.Drawing.Color.White
        Me.pictWarn.Location = New System.Drawing.Point(18, 12)
        Me.pictWarn.Name = "pictWarn"
        Me.pictWarn.Size = New System.Drawing.Size(48, 48)
        Me.pictWarn.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pictWarn.TabIndex = 7
        Me.pictWarn.TabStop = false
        '
        'lblNote
        '
        Me.lblNote.AutoSize = true
        Me.lblNote.Location = New System.Drawing.Point(81, 21)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(45, 13)
        Me.lblNote.TabIndex = 8
        Me.lblNote.Text = "Label1"
        '
        'lblOK
        '
        Me.lblOK.AutoSize = true
        Me.lblOK.Location = New System.Drawing.Point(61, 348)
        Me.lblOK.Name = "lblOK"
        Me.lblOK.Size = New System.Drawing.Size(48, 26)
        Me.lblOK.TabIndex = 9
        Me.lblOK.Text = "&Set As" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Default"
        Me.lblOK.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmSetDefaultAlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(295, 408)
        Me.Controls.Add(Me.lblOK)
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.pictWarn)
        Me.Controls.Add(Me.lblDefAlgText)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkIgnore)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.listViewAlgs)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(153,Byte),Integer), CType(CType(0,Byte),Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Name = "frmSetDefaultAlg"
        Me.Text = "Deleting Default Algorithm"
        CType(Me.pictWarn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents listViewAlgs As System.Windows.Forms.ListView
    Friend WithEvents FileNameHdr As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkIgnore As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblDefAlgText As Label
    Friend WithEvents pictWarn As PictureBox
    Friend WithEvents lblNote As Label
    Friend WithEvents lblOK As Label
End Class
