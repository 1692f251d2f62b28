Public Class BatteryCodeDlg

#Region "Private Member Variable(s)"
    Private prevText As String = ""

    Private bValidCode As Boolean = False
#End Region

#Region "Methods and Properties(s)"
    Private Sub BatteryCodeDlg_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        SetInstructions()
    End Sub
    Public ReadOnly Property IsValidCode() As Boolean
        Get
            Return bValidCode
        End Get
    End Property
    Public ReadOnly Property BatteryCode() As String
        Get
            Return Me.edtBattCode.Text
        End Get
    End Property
#End Region

#Region " Private Methods and Functions "
    ''' <summary>
    ''' On failed validation the dialog stays open and the flag stays False, so the user can correct
    ''' the entry.
    ''' </summary>
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        If ValidateEntry() Then
            bValidCode = True
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub SetInstructions()
        Me.txtBattCodeInstr.Text = "Starting a New Battery requires the entry of a six-character code (no spaces)."
    End Sub
    Private Function ValidateEntry() As Boolean
        Dim bIsValid As Boolean = False
        Dim strError As String = ""

        ' The length and inner spaces are checked. The edit handler has already trimmed and
        ' uppercased the text.
        If (Me.edtBattCode.TextLength <> 6) OrElse Me.edtBattCode.Text.Contains(" ") Then
            strError = "Please enter 6-characters (no spaces) for the battery code."
        Else
            bIsValid = True
        End If

        If Not bIsValid Then
            Dim msgResult As System.Windows.Forms.DialogResult = MessageBox.Show(strError,
                    "Error entering battery code",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation)
        End If
        Return bIsValid
    End Function
    Private Sub edtBattCode_TextChanged(sender As System.Object, e As System.EventArgs) Handles edtBattCode.TextChanged
        ' Assigning Text here raises TextChanged again; the nested call sees the already-trimmed
        ' text and settles it. For example, typing a seventh character into "ABCDEF" restores
        ' "ABCDEF" from prevText.
        Me.edtBattCode.Text = Me.edtBattCode.Text.Trim
        If (Me.edtBattCode.TextLength = 0) Then
            prevText = ""
        ElseIf (Me.edtBattCode.TextLength > 6) Then
            Me.edtBattCode.Text = prevText
        Else
            Me.edtBattCode.Text = Me.edtBattCode.Text.ToUpper
            prevText = Me.edtBattCode.Text
        End If
        Me.edtBattCode.Focus()
        ' Reassigning Text moves the caret, so it is put back at the end to let typing continue
        ' naturally.
        Me.edtBattCode.SelectionStart = Me.edtBattCode.TextLength
    End Sub
#End Region

End Class
