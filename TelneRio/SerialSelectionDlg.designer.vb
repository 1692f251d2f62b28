Imports System.Windows.Forms.ListView

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<CLSCompliant(False)>
Partial Class SerialSelectionDlg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SerialSelectionDlg))
        Me.inputListView = New System.Windows.Forms.ListView()
        Me.gbList = New System.Windows.Forms.GroupBox()
        Me.lblListInstructions = New System.Windows.Forms.Label()
        Me.lblRightList = New System.Windows.Forms.Label()
        Me.lblLeftList = New System.Windows.Forms.Label()
        Me.btnLeft = New System.Windows.Forms.Button()
        Me.btnRight = New System.Windows.Forms.Button()
        Me.outputListView = New System.Windows.Forms.ListView()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gbDatabaseSel = New System.Windows.Forms.GroupBox()
        Me.lblFileInstructions = New System.Windows.Forms.Label()
        Me.btnFile = New System.Windows.Forms.Button()
        Me.edtFileName = New System.Windows.Forms.TextBox()
        Me.gbList.SuspendLayout()
        Me.gbDatabaseSel.SuspendLayout()
        Me.SuspendLayout()
        '
        'inputListView
        '
        Me.inputListView.Location = New System.Drawing.Point(6, 74)
        Me.inputListView.Name = "inputListView"
        Me.inputListView.Size = New System.Drawing.Size(211, 296)
        Me.inputListView.TabIndex = 2
        Me.inputListView.UseCompatibleStateImageBehavior = False
        Me.inputListView.View = System.Windows.Forms.View.List
        '
        'gbList
        '
        Me.gbList.Controls.Add(Me.lblListInstructions)
        Me.gbList.Controls.Add(Me.lblRightList)
        Me.gbList.Controls.Add(Me.lblLeftList)
        Me.gbList.Controls.Add(Me.btnLeft)
        Me.gbList.Controls.Add(Me.btnRight)
        Me.gbList.Controls.Add(Me.outputListView)
        Me.gbList.Controls.Add(Me.inputListView)
        Me.gbList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbList.Location = New System.Drawing.Point(14, 134)
        Me.gbList.Name = "gbList"
        Me.gbList.Size = New System.Drawing.Size(580, 379)
        Me.gbList.TabIndex = 3
        Me.gbList.TabStop = False
        '
        'lblListInstructions
        '
        Me.lblListInstructions.AutoSize = True
        Me.lblListInstructions.Location = New System.Drawing.Point(16, 18)
        Me.lblListInstructions.Name = "lblListInstructions"
        Me.lblListInstructions.Size = New System.Drawing.Size(170, 16)
        Me.lblListInstructions.TabIndex = 0
        Me.lblListInstructions.Text = "Context Instructions go here"
        '
        'lblRightList
        '
        Me.lblRightList.AutoSize = True
        Me.lblRightList.Location = New System.Drawing.Point(363, 51)
        Me.lblRightList.Name = "lblRightList"
        Me.lblRightList.Size = New System.Drawing.Size(101, 16)
        Me.lblRightList.TabIndex = 5
        Me.lblRightList.Text = "Right side label"
        '
        'lblLeftList
        '
        Me.lblLeftList.AutoSize = True
        Me.lblLeftList.Location = New System.Drawing.Point(16, 51)
        Me.lblLeftList.Name = "lblLeftList"
        Me.lblLeftList.Size = New System.Drawing.Size(91, 16)
        Me.lblLeftList.TabIndex = 1
        Me.lblLeftList.Text = "Left side label"
        '
        'btnLeft
        '
        Me.btnLeft.BackColor = System.Drawing.SystemColors.Control
        Me.btnLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLeft.ForeColor = System.Drawing.Color.Black
        Me.btnLeft.Location = New System.Drawing.Point(253, 242)
        Me.btnLeft.Name = "btnLeft"
        Me.btnLeft.Size = New System.Drawing.Size(75, 23)
        Me.btnLeft.TabIndex = 4
        Me.btnLeft.Text = "&<<"
        Me.btnLeft.UseVisualStyleBackColor = False
        '
        'btnRight
        '
        Me.btnRight.BackColor = System.Drawing.SystemColors.Control
        Me.btnRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRight.ForeColor = System.Drawing.Color.Black
        Me.btnRight.Location = New System.Drawing.Point(253, 201)
        Me.btnRight.Name = "btnRight"
        Me.btnRight.Size = New System.Drawing.Size(75, 23)
        Me.btnRight.TabIndex = 3
        Me.btnRight.Text = "&>>"
        Me.btnRight.UseVisualStyleBackColor = False
        '
        'outputListView
        '
        Me.outputListView.Location = New System.Drawing.Point(363, 74)
        Me.outputListView.Name = "outputListView"
        Me.outputListView.Size = New System.Drawing.Size(211, 296)
        Me.outputListView.TabIndex = 6
        Me.outputListView.UseCompatibleStateImageBehavior = False
        Me.outputListView.View = System.Windows.Forms.View.List
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.ForeColor = System.Drawing.Color.Black
        Me.btnOK.Location = New System.Drawing.Point(412, 519)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 31)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.Black
        Me.btnCancel.Location = New System.Drawing.Point(506, 519)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 31)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'gbDatabaseSel
        '
        Me.gbDatabaseSel.Controls.Add(Me.lblFileInstructions)
        Me.gbDatabaseSel.Controls.Add(Me.btnFile)
        Me.gbDatabaseSel.Controls.Add(Me.edtFileName)
        Me.gbDatabaseSel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbDatabaseSel.Location = New System.Drawing.Point(12, 12)
        Me.gbDatabaseSel.Name = "gbDatabaseSel"
        Me.gbDatabaseSel.Size = New System.Drawing.Size(581, 116)
        Me.gbDatabaseSel.TabIndex = 2
        Me.gbDatabaseSel.TabStop = False
        '
        'lblFileInstructions
        '
        Me.lblFileInstructions.AutoSize = True
        Me.lblFileInstructions.Location = New System.Drawing.Point(27, 27)
        Me.lblFileInstructions.Name = "lblFileInstructions"
        Me.lblFileInstructions.Size = New System.Drawing.Size(207, 16)
        Me.lblFileInstructions.TabIndex = 0
        Me.lblFileInstructions.Text = "File Selection instructions go here"
        '
        'btnFile
        '
        Me.btnFile.BackColor = System.Drawing.SystemColors.Control
        Me.btnFile.ForeColor = System.Drawing.Color.Black
        Me.btnFile.Location = New System.Drawing.Point(159, 80)
        Me.btnFile.Name = "btnFile"
        Me.btnFile.Size = New System.Drawing.Size(263, 30)
        Me.btnFile.TabIndex = 2
        Me.btnFile.Text = "File"
        Me.btnFile.UseVisualStyleBackColor = False
        '
        'edtFileName
        '
        Me.edtFileName.Location = New System.Drawing.Point(8, 52)
        Me.edtFileName.Name = "edtFileName"
        Me.edtFileName.Size = New System.Drawing.Size(567, 22)
        Me.edtFileName.TabIndex = 1
        '
        'SerialSelectionDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(606, 557)
        Me.Controls.Add(Me.gbDatabaseSel)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.gbList)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SerialSelectionDlg"
        Me.Text = "SerialSelectionDlg"
        Me.gbList.ResumeLayout(False)
        Me.gbList.PerformLayout()
        Me.gbDatabaseSel.ResumeLayout(False)
        Me.gbDatabaseSel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents inputListView As System.Windows.Forms.ListView
    Friend WithEvents gbList As System.Windows.Forms.GroupBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblRightList As System.Windows.Forms.Label
    Friend WithEvents lblLeftList As System.Windows.Forms.Label
    Friend WithEvents btnLeft As System.Windows.Forms.Button
    Friend WithEvents btnRight As System.Windows.Forms.Button
    Friend WithEvents outputListView As System.Windows.Forms.ListView
    Friend WithEvents lblListInstructions As System.Windows.Forms.Label
    Friend WithEvents gbDatabaseSel As System.Windows.Forms.GroupBox
    Friend WithEvents btnFile As System.Windows.Forms.Button
    Friend WithEvents edtFileName As System.Windows.Forms.TextBox
    Friend WithEvents lblFileInstructions As System.Windows.Forms.Label
End Class
