' A dialog that reads a charge-state number from a text box, accepts whole numbers from -1 to 31
' on OK, and exposes the parsed value through State.
Imports System.Windows.Forms

Public Class SetChargeStateDlg
    Private m_nState As Integer = -1

    Public ReadOnly Property State As Integer
        Get
            Return m_nState
        End Get
    End Property

    Private Function ValidateValue() As Boolean
        Dim strVal As String = edtChargeStateSetting.Text
        ' Reset first so that a failed conversion leaves -1 instead of the previous entry.
        m_nState = -1
        Try
            m_nState = Convert.ToInt32(strVal)
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
            ' Text that is not a number is refused like a value out of range.
            Return False
        End Try

        ' For example, 32 or -2 is refused while -1, 0 and 31 pass, and a refused number still
        ' stays in m_nState.
        If m_nState < -1 Or m_nState > 31 Then
            Return False
        End If

        Return True

    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If ValidateValue() = True Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            ' The dialog stays open so the entry can be corrected.
            MessageBox.Show("Invalid Value!", "Error in entry", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
