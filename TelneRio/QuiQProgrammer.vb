' Entry point that builds a charger over a Modbus protocol and walks the user through startup
' before the main window. It shows a login form when registered passcodes exist, then shows the
' COM settings dialog only if a dongle-like port is listed, and otherwise accepts the current
' settings. After an OK result it reads -SLAVE and -STARTDIR arguments and registry flags, may
' show the disclaimer, and runs MainDialog modally. Any exception is shown in a message box and
' its error number becomes the return value.
Imports System.Windows.Forms
Imports TorvaNo
Imports TorvaNo.Communications
Imports TorvaNoLibrary
Imports System.Data.Odbc
Imports System.Environment
Imports Microsoft.Win32

Module QuiQProgrammer

    ''' <summary>
    ''' Scans every entry in the dialog's port list and returns True if any name contains "DQ" or
    ''' "X"; an empty list gives False.
    ''' </summary>
    Private Function DongleConnected(ByRef dlg As frmCOMSettings) As Boolean
        Dim connected As Boolean = False
        For Each port As String In dlg.cmbPort.Items
            If InStr(port, "DQ") > 0 OrElse InStr(port, "X") > 0 Then
                connected = True
            End If
        Next
        Return connected
    End Function


    ''' <summary>
    ''' The Main function for the QuiQProgrammer
    ''' </summary>
    ''' <param name="CmdArgs">Commandline arguments</param>
    ''' <returns>Windows error value, 0 if OK</returns>
    Function Main(ByVal CmdArgs() As String) As Integer

        Dim chgr As AbstractCharger = Nothing
        Dim connDlg As frmCOMSettings = Nothing
        Dim mainDlg As MainDialog = Nothing

        Dim errValue As Integer = 0
        Dim devMode As Boolean = False

        For i = 0 To CmdArgs.Length - 1
            If UCase(CmdArgs(i)) = "-DEVMODE" Then
            End If
        Next

        Try
            chgr = New QuiqCharger(New ModbusProtocol)
            connDlg = New frmCOMSettings(chgr.Protocol.Port)

            Dim passwds As New PassEncryption

            If passwds.GetRegisterPasscodes Then
                Dim LoginPW As New LoginFormPW
                If devMode Then LoginPW.SetStartAsDev()
                LoginPW.ShowDialog()
            End If

            ' Runs before DongleConnected, which reads the port names from this dialog's cmbPort
            ' list.
            connDlg.AutoDetectSettings(False)
            ' Defaults to OK so that the path without a dongle still reaches the main dialog.
            Dim connRes As DialogResult = DialogResult.OK
            If DongleConnected(connDlg) Then    'if the Dongle is connected, provide the option to change COM settings,
                connRes = connDlg.ShowDialog()  '   else continue with last known COM settings
            Else
                connDlg.SettingsOK()
            End If

            If connRes = DialogResult.OK Then
                Dim StartDir As String = ""
                Dim StartSlave As Byte = 0

                ' -SLAVE and -STARTDIR each consume the next argument by advancing i. For "-SLAVE
                ' 7 -STARTDIR C:\x", i moves from 0 to 1 and reads 7, then Next moves to 2 and i
                ' becomes 3 for the path. The i < Length checks below matter because i may already
                ' be past the end.
                For i = 0 To CmdArgs.Length - 1
                    If UCase(CmdArgs(i)) = "-SLAVE" Then
                        i += 1
                        If i < CmdArgs.Length Then
                            If IsNumeric(CmdArgs(i)) Then
                                ' A numeric value goes through Saturate with bounds 0 and 255
                                ' before it is stored in a Byte.
                                StartSlave = Saturate(CInt(CmdArgs(i)), 0, 255)
                            End If
                        End If
                    End If
                    If i < CmdArgs.Length AndAlso UCase(CmdArgs(i)) = "-STARTDIR" Then
                        i += 1
                        If i < CmdArgs.Length Then
                            StartDir = CmdArgs(i)
                        End If
                    End If
                    If i < CmdArgs.Length AndAlso UCase(CmdArgs(i)) = "-DEVMODE" Then
                    End If
                Next
                ' A slave of 0, whether missing or given, leaves the charger's own Slave
                ' unchanged.
                If StartSlave > 0 Then chgr.Slave = StartSlave


                Dim Key As RegistryKey
                Dim SubKey As String = "SOFTWARE\\TorvaNo Technologies Corp.\\QuiQChargeTracking"
                Dim ValueName As String = "OnlineDBDisclaimer"
                Dim localMachine As RegistryKey = Registry.LocalMachine

                ' Open the subKey, creating it on a first start.
                Key = localMachine.CreateSubKey(SubKey)
                Dim DontShowDisclaimerAgain As Boolean = False
                ' A stored value is converted to Boolean, and a missing value means the disclaimer
                ' was never dismissed.
                If Not IsNothing(Key.GetValue(ValueName)) Then
                    DontShowDisclaimerAgain = Key.GetValue(ValueName)
                Else
                    DontShowDisclaimerAgain = False
                End If

                Dim strUploadKey As String = ""
                Dim AutoUpload As Boolean = False
                ' User and technician operators each have their own auto-upload flag in the same
                ' key.
                If PassEncryption.OperatorType = PassEncryption.StartupMode.User Then
                    strUploadKey = "UserAutoUpload"
                Else
                    strUploadKey = "TechAutoUpload"
                End If
                If Not IsNothing(Key.GetValue(strUploadKey)) Then
                    AutoUpload = Key.GetValue(strUploadKey)
                Else
                    AutoUpload = False
                End If
                ' The disclaimer appears only when auto-upload is on and it has not been
                ' dismissed.
                If AutoUpload And Not DontShowDisclaimerAgain Then
                    frmDisclaimer.ShowDialog()
                End If

                'Continue with the main program
                mainDlg = New MainDialog(chgr, StartDir)
                mainDlg.ShowDialog()
            End If

        Catch ex As Exception
            ' Err.Number reflects the caught exception and is returned as the process exit code.
            errValue = Err.Number
            MsgBox("Unhandled Exception: " & ex.ToString, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "QuiQ Programmer Unhandled Exception")
        Finally
            ' Finally disposes both dialogs on success and on failure, but only if they were
            ' created.
            If mainDlg IsNot Nothing Then mainDlg.Dispose()
            If connDlg IsNot Nothing Then connDlg.Dispose()
        End Try

        Return errValue

    End Function

End Module
