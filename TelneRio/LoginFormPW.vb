' Presents a password prompt that sets the operator mode at startup and shows the remaining
' license time. On OK, the trimmed entry is checked by SetPassword against the developer and
' technician passwords held in PassEncryption.m_passCrypt. A match stores the resulting mode in
' PassEncryption.OperatorType and closes the form; a miss clears the field for another try. Cancel
' closes without touching OperatorType. A timer started on load refreshes the countdown label.
Imports System.Drawing
Imports System.Windows.Forms
Public Class LoginFormPW
    ''' <summary>
    ''' Only SetStartAsDev sets this, and it must be called before OK is clicked for developer mode
    ''' to be reachable.
    ''' </summary>
    Private startAsDev As Boolean = False
    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub SetStartAsDev()
        startAsDev = True
    End Sub

    ''' <summary>
    ''' Returns True only on a match. operatorMode is reset to User first, so a failed attempt
    ''' leaves it User. With startAsDev set, either password yields Developer; without it, only the
    ''' technician password matches (as Technician), and the developer password fails.
    ''' </summary>
    Private Function SetPassword(ByVal strPassword As String, ByRef operatorMode As PassEncryption.StartupMode) As Boolean
        Dim bSuccess = False


        operatorMode = PassEncryption.StartupMode.User
        '
        If strPassword.Length > 0 Then

            If (strPassword = PassEncryption.m_passCrypt.strDevPW Or strPassword = PassEncryption.m_passCrypt.strTechPW) And startAsDev Then
                operatorMode = PassEncryption.StartupMode.Developer
                bSuccess = True
            ElseIf strPassword = PassEncryption.m_passCrypt.strTechPW Then
                operatorMode = PassEncryption.StartupMode.Technician
                bSuccess = True
            End If
        End If
        Return bSuccess


    End Function

    Private Sub OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK.Click
        Dim pen As New PassEncryption
        Me.Cursor = Cursors.WaitCursor
        Dim newType = PassEncryption.StartupMode.User

        If SetPassword(Me.edtTechPassword.Text.Trim, newType) Then
            PassEncryption.OperatorType = newType
            Me.Close()
        Else
            MessageBox.Show("Incorrect password.  Try again." + vbCrLf + "(If you do not know the password, you may press the Cancel button to start the default User-mode login)", "Incorrect Password", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            edtTechPassword.Text = ""
            edtTechPassword.Focus()
            Me.Refresh()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()

    End Sub

    Private Sub LoginFormPW_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pen As New PassEncryption
        ' The password field stays disabled unless IsValidTechPW returns True.
        Me.lblTechPW.Enabled = False
        Me.edtTechPassword.Enabled = False

        If pen.IsValidTechPW Then
            Me.lblTechPW.Enabled = True
            Me.edtTechPassword.Enabled = True
        End If
        Me.Text = "Please enter a valid password"

        Me.lblTimeRemain.Text = ""

        Dim logo As Bitmap = Nothing
        If MainDialog.IsRenviFen Then
            logo = New Bitmap(My.Resources.RenviFen_logo)
        Else
            logo = New Bitmap(My.Resources.Q_logo_yellow)
        End If


        ' Magenta pixels (255, 0, 255) in the logo become transparent.
        logo.MakeTransparent(Color.FromArgb(255, 0, 255))
        Me.LogoPictureBox.Image = logo

        timUpdate.Enabled = True

    End Sub

    Private Sub DisplayTimeRemaining()
        Dim days As Integer
        Dim hours As Integer
        Dim minutes As Integer
        Dim seconds As Integer
        Dim pen As New PassEncryption
        Dim strDays As String = "There are "
        Dim strIs As String = "are"
        Dim strDay As String = "days"
        If (pen.GetTimeRemaining(PassEncryption.m_passCrypt, days, hours, minutes, seconds)) Then
            ' Singular wording is used only for exactly one day. For example, 1 day, 2 h, 5 m and
            ' 9 s gives "There is 1 day and 02:05:09 of license time remaining."
            If days = 1 Then
                strIs = "is"
                strDay = "day"

            End If
            strDays = String.Format("There {0} {1:D} {2} and {3:D2}:{4:D2}:{5:D2} of license time remaining.", strIs, days, strDay, hours, minutes, seconds)
            Me.lblTimeRemain.Text = strDays
        Else
            Me.lblTimeRemain.Text = ""
        End If
        Me.lblTimeRemain.Refresh()

    End Sub

    Private Sub timUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timUpdate.Tick
        ' The first tick uses the designer interval; after that, ticks come once per second.
        If Me.timUpdate.Interval <> 1000 Then
            Me.timUpdate.Interval = 1000
        End If
        Me.DisplayTimeRemaining()
    End Sub
End Class
