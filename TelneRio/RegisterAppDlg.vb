' Takes pasted text, cuts out the part between the BEGIN and END markers, and hands it to
' PassEncryption to validate and store. The Register button runs ProcessText under a wait cursor
' and closes the form only when it returns True. Each failure shows an error box and leaves the
' dialog open for another try. The window title is chosen on load from a flag on MainDialog.
Imports System.Windows.Forms

Public Class RegisterAppDlg

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        Dim bRet As Boolean = False
        Me.Cursor = Cursors.WaitCursor
        bRet = ProcessText(edtRegister.Text)
        Me.Cursor = Cursors.Default

        ' Leaving the dialog open on failure lets the user correct the pasted text without
        ' reopening it.
        If (bRet) Then
            Me.Close()
        End If
    End Sub


    Private Function ProcessText(ByVal strSequence As String) As Boolean
        Dim nStart As Integer = 0
        Dim nEnd As Integer = 0
        Dim nLen As Integer = strSequence.Length
        If nLen < 1 Then
            PopUpMessage(REGMSG_ZEROLENGTH)
            Return False
        End If

        ' InStr is 1-based and returns 0 when a marker is absent; it finds the first END, so
        ' anything after it is ignored.
        nStart = InStr(strSequence, SRCH_BEGIN)
        nEnd = InStr(strSequence, SRCH_END)
        ' A missing END gives 0, which fails the second test just as an END placed before BEGIN
        ' does.
        If nStart < 1 OrElse nEnd <= nStart Then
            PopUpMessage(REGMSG_STARTENDERR)
            Return False
        End If
        Dim nStrPassStart As Integer = nStart + SRCH_BEGIN.Length
        ' Example: for "xxBEGIN abc END", nStart is 3, nStrPassStart is 8 and nEnd is 13, so Mid
        ' takes the 5 characters " abc " and Trim leaves "abc".
        Dim strTag As String = Mid(strSequence, nStrPassStart, nEnd - nStrPassStart).Trim()
        With New PassEncryption() ' construct helper
            ' WriteCipher is reached only after the tag validates, and only that path returns
            ' True.
            If .ValidateRegistration(strTag) Then
                .WriteCipher(strTag)
                PopUpGoodMessage(REGMSG_ACCEPTED)
            Else
                PopUpMessage(REGMSG_BADENCRYPTION)
                Return False
            End If
        End With
        Return True
    End Function

    Private Sub PopUpMessage(ByVal strTxt As String)
        MessageBox.Show(strTxt, "Error in Password Registration", _
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub PopUpGoodMessage(ByVal strTxt As String)
        MessageBox.Show(strTxt, "Password Sequence Registration", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub


    Private Const SRCH_BEGIN As String = "BEGIN"
    Private Const SRCH_END As String = "END"
    Private Const REGMSG_ZEROLENGTH As String = "Missing any useful text in data."
    Private Const REGMSG_ACCEPTED As String = "Registration Accepted."
    Private Const REGMSG_STARTENDERR As String = "Could not find BEGIN and END markers of encrypted sequence."
    Private Const REGMSG_BADENCRYPTION As String = "The encrypted sequence was not valid."
    Private Const STR_QUIQ As String = "Register QuiQ Charge Tracker Application"
    Private Const STR_QUIQCLUB As String = "Register QuiQ Club Charge Tracker Application"
    Private Sub edtRegister_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles edtRegister.TextChanged
        ' Empty text disables the button, though ProcessText still checks for zero length itself.
        btnRegister.Enabled = (edtRegister.Text.Length > 0)
    End Sub

    Private Sub RegisterAppDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = STR_QUIQ
        ' The club title replaces the default only when MainDialog.IsRenviFen is set.
        If (MainDialog.IsRenviFen) Then
            Me.Text = STR_QUIQCLUB
        End If
    End Sub
End Class
