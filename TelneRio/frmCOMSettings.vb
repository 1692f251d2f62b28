Imports System
Imports System.Collections.Generic
Imports System.IO.Ports

Imports TorvaNo.Communications
Imports System.Windows.Forms

<CLSCompliant(False)> _
Public Class frmCOMSettings
    Private port As AbstractPort

    Private Function IsPortAvailable(ByVal ComPort As Int32) As Boolean
        Dim strPortName As String
        Dim bFound As Boolean

        bFound = False
        For Each strPortName In SerialPort.GetPortNames()
            ' Port 3 matches "COM3" exactly.
            If strPortName = "COM" & CStr(ComPort) Then
                bFound = True
            End If
        Next
        Return bFound

    End Function

#Region "Control Behavior"

    Private Sub AutoCompleteCombo_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cmbBaudrate.KeyUp, cmbParity.KeyUp, cmbPort.KeyUp
        Dim cmb As ComboBox = DirectCast(sender, ComboBox)

        Select Case e.KeyCode
            ' Editing and navigation keys are skipped. Otherwise Backspace would delete the
            ' selected suffix only for it to be completed again.
            Case Keys.Back, _
                        Keys.Delete, _
                        Keys.Left, _
                        Keys.Right, _
                        Keys.Up, _
                        Keys.Down
                'don't handle these events
                Return
        End Select

        Dim txt As String = cmb.Text
        ' Retrieve the index of the item found in the ComboBox.

        Dim findStringIndex As Integer = cmb.FindString(txt)

        ' If the search was successful, findStringIndex will not equal -1. 
        If findStringIndex >= 0 Then
            ' Retrieve the item found in the ComboBox.
            Dim foundItem As Object = cmb.Items(findStringIndex)

            ' Retrieve the entire string from the ComboBox.
            Dim foundText As String = cmb.GetItemText(foundItem)

            ' Create the string value of the characters from the new string that 
            ' were "added" (highlighted) by the autocompletion. 
            Dim stringDiff As String = foundText.Substring(txt.Length)

            ' Change the text to the found text and set the selectionStart to the position 
            ' after the text entered by the user to show the additional text as selected.
            ' The selectionStart is used by the UI to draw the highlighting (selection).

            cmb.Text = txt + stringDiff
            cmb.SelectionStart = txt.Length
            cmb.SelectionLength = stringDiff.Length
        End If

    End Sub


    Private Sub AutoCompleteCombo_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles cmbBaudrate.Leave, cmbParity.Leave, cmbPort.Leave
        Dim cmb As ComboBox = DirectCast(sender, ComboBox)

        ' Retrieve the index of the item found in the ComboBox.

        Dim findStringExactIndex As Integer = cmb.FindStringExact(cmb.Text)

        ' If the search was not successful, fall back to the first item.
        If findStringExactIndex < 0 Then
            findStringExactIndex = 0
        End If

        ' Leaving the box always snaps it to a listed item. Free text that matches no item becomes
        ' the first item.
        cmb.SelectedIndex = findStringExactIndex
    End Sub

    Private Sub NumericUpDown_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles nudData.Leave, nudStop.Leave
        Dim nud As NumericUpDown = DirectCast(sender, NumericUpDown)
        If nud.Value < nud.Minimum Then
            nud.Value = nud.Minimum
        End If
        If nud.Value > nud.Maximum Then
            nud.Value = nud.Maximum
        End If
    End Sub


#End Region

    Private Sub frmCOMSettings_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If (Not AutoDetectSettings()) Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End If
        ' Restricted users get a narrowed form. At a width of 286 the Advanced group, placed at
        ' x=291, falls outside the window. Disabling it also keeps it out of the tab order, so
        ' only the port can be changed.
        If (PassEncryption.OperatorType = PassEncryption.StartupMode.User) Then
            Me.Width = WIDTH_SIMPLEDISPLAY
            grpAdvanced.Enabled = False
        End If
    End Sub

    Private Sub butOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butOk.Click
        SettingsOK()
    End Sub

    Private Sub picDeltaQ_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    ''' <summary>
    ''' The current configuration is taken before anything is applied, so a failed Configure can be
    ''' rolled back to it. DialogResult is set to OK only when Configure returns NONE.
    ''' </summary>
    Public Sub SettingsOK()
        Dim oldParams As ConfigureDictionary = port.GetConfiguration()
        Try
            Dim newparams As New ConfigureDictionary()
            newparams("PORTNAME") = cmbPort.Text
            newparams("BAUDRATE") = cmbBaudrate.Text
            ' Parity is sent as the upper-cased first letter, so "Even" becomes "E".
            ' AutoDetectSettings matches it back the same way, so the parity items must keep
            ' distinct initials. Empty parity text throws here, and the Catch then restores the
            ' old settings.
            newparams("PARITY") = UCase(cmbParity.Text.Chars(0))
            newparams("DATABITS") = nudData.Value
            newparams("STOPBITS") = nudStop.Value
            newparams("SINGLEWIRE") = chkSingleWire.Checked

            If (port.Configure(newparams) <> ErrorCodes.NONE) Then
                Throw New Exception("Error configuring port")
            End If

            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            port.Configure(oldParams)
        End Try
    End Sub

    Public Function AutoDetectSettings(Optional ByVal bWarningsOn As Boolean = True) As Boolean
        Dim params As ConfigureDictionary = port.GetConfiguration()
        Dim val As String = ""

        cmbPort.Items.Clear()
        cmbPort.Items.AddRange(port.GetPortNames().ToArray())

        If (cmbPort.Items.Count < 1) Then
            If bWarningsOn Then
                MsgBox("No available COM Ports.  Please close any programs that are currently using them, and try again.", MsgBoxStyle.Exclamation)
            End If
            Return False
        End If

        ' The stored PORTNAME is preselected when it is listed, else the last listed port.
        cmbPort.Text = CStr(cmbPort.Items(cmbPort.Items.Count - 1))
        If (params.TryGetValue("PORTNAME", val)) AndAlso cmbPort.Items.Contains(val) Then
            cmbPort.Text = val
        End If
        ' The text is cleared first, so a stored baud rate that matches no item leaves the box
        ' empty. A missing key falls back to the first item.
        cmbBaudrate.Text = ""
        If (params.TryGetValue("BAUDRATE", val)) Then
            For Each strBaudrate As String In cmbBaudrate.Items
                If (val = strBaudrate) Then
                    cmbBaudrate.Text = strBaudrate
                End If
            Next
        Else
            cmbBaudrate.Text = CStr(cmbBaudrate.Items(0))
        End If

        cmbParity.Text = ""
        If (params.TryGetValue("PARITY", val)) Then
            For Each strParity As String In cmbParity.Items
                If (val = UCase(strParity.Chars(0))) Then
                    cmbParity.Text = strParity
                End If
            Next
        Else
            cmbParity.Text = CStr(cmbParity.Items(0))
        End If

        If (params.TryGetValue("DATABITS", val)) Then
            ' A stored value outside 7..8 is ignored, and the control keeps its current value.
            If (CInt(val) >= nudData.Minimum) AndAlso (CInt(val) <= nudData.Maximum) Then
                nudData.Value = CInt(val)
            End If
        End If

        If (params.TryGetValue("STOPBITS", val)) Then
            If (CInt(val) >= nudStop.Minimum) AndAlso (CInt(val) <= nudStop.Maximum) Then
                nudStop.Value = CInt(val)
            End If
        End If

        If (params.TryGetValue("SINGLEWIRE", val)) Then
            chkSingleWire.Checked = CBool(val)
        End If

        Return True
    End Function
    Public Sub New(ByVal parentPort As AbstractPort)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        port = parentPort
    End Sub

    Private Const WIDTH_SIMPLEDISPLAY As Integer = 286
End Class
