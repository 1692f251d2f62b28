<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChargerSummary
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
        Me.tlpMain = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSerialNumber = New System.Windows.Forms.Label()
        Me.gbTotals = New System.Windows.Forms.GroupBox()
        Me.tlpTotals = New System.Windows.Forms.TableLayoutPanel()
        Me.gbLastCharge = New System.Windows.Forms.GroupBox()
        Me.tlpLastCharge = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.tlpMain.SuspendLayout()
        Me.gbTotals.SuspendLayout()
        Me.gbLastCharge.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpMain
        '
        Me.tlpMain.AutoSize = True
        Me.tlpMain.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpMain.ColumnCount = 2
        Me.tlpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpMain.Controls.Add(Me.lblSerialNumber, 0, 0)
        Me.tlpMain.Controls.Add(Me.gbTotals, 0, 1)
        Me.tlpMain.Controls.Add(Me.gbLastCharge, 1, 1)
        Me.tlpMain.Controls.Add(Me.OK_Button, 1, 2)
        Me.tlpMain.Location = New System.Drawing.Point(12, 12)
        Me.tlpMain.Name = "tlpMain"
        Me.tlpMain.RowCount = 3
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpMain.TabIndex = 0
        '
        'lblSerialNumber
        '
        Me.lblSerialNumber.AutoSize = True
        Me.tlpMain.SetColumnSpan(Me.lblSerialNumber, 2)
        Me.lblSerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSerialNumber.Margin = New System.Windows.Forms.Padding(3, 3, 3, 9)
        Me.lblSerialNumber.Name = "lblSerialNumber"
        Me.lblSerialNumber.TabIndex = 0
        '
        'gbTotals
        '
        Me.gbTotals.AutoSize = True
        Me.gbTotals.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.gbTotals.Controls.Add(Me.tlpTotals)
        Me.gbTotals.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbTotals.Name = "gbTotals"
        Me.gbTotals.TabIndex = 1
        Me.gbTotals.TabStop = False
        Me.gbTotals.Text = "Lifetime Totals"
        '
        'tlpTotals
        '
        Me.tlpTotals.AutoSize = True
        Me.tlpTotals.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpTotals.ColumnCount = 2
        Me.tlpTotals.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpTotals.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpTotals.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
        Me.tlpTotals.Location = New System.Drawing.Point(6, 19)
        Me.tlpTotals.Name = "tlpTotals"
        Me.tlpTotals.TabIndex = 0
        '
        'gbLastCharge
        '
        Me.gbLastCharge.AutoSize = True
        Me.gbLastCharge.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.gbLastCharge.Controls.Add(Me.tlpLastCharge)
        Me.gbLastCharge.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gbLastCharge.Name = "gbLastCharge"
        Me.gbLastCharge.TabIndex = 2
        Me.gbLastCharge.TabStop = False
        Me.gbLastCharge.Text = "Last Charge"
        '
        'tlpLastCharge
        '
        Me.tlpLastCharge.AutoSize = True
        Me.tlpLastCharge.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpLastCharge.ColumnCount = 2
        Me.tlpLastCharge.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpLastCharge.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpLastCharge.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
        Me.tlpLastCharge.Location = New System.Drawing.Point(6, 19)
        Me.tlpLastCharge.Name = "tlpLastCharge"
        Me.tlpLastCharge.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.OK_Button.BackColor = System.Drawing.SystemColors.Control
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.ForeColor = System.Drawing.Color.Black
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 3
        Me.OK_Button.Text = "&OK"
        Me.OK_Button.UseVisualStyleBackColor = False
        '
        'frmChargerSummary
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Black
        Me.CancelButton = Me.OK_Button
        Me.Controls.Add(Me.tlpMain)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChargerSummary"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 12, 12)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Charger Summary"
        Me.tlpMain.ResumeLayout(False)
        Me.tlpMain.PerformLayout()
        Me.gbTotals.ResumeLayout(False)
        Me.gbTotals.PerformLayout()
        Me.gbLastCharge.ResumeLayout(False)
        Me.gbLastCharge.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tlpMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSerialNumber As System.Windows.Forms.Label
    Friend WithEvents gbTotals As System.Windows.Forms.GroupBox
    Friend WithEvents tlpTotals As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents gbLastCharge As System.Windows.Forms.GroupBox
    Friend WithEvents tlpLastCharge As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button

End Class
