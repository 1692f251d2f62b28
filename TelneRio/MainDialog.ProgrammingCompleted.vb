' Handles the end of a charger programming run by resetting the cursor and progress bar, then
' branching on the result to update the programming label and warn the user. On success it stores
' the events just read in the local database, and then either starts the timer-driven
' default-algorithm step or, if enabled, uploads the events to the server. A helper classifies the
' charger's algorithm memory from its Modbus good flags.
Imports TorvaNo.Communications
Imports System.Threading
Imports TorvaNo

Partial Public Class MainDialog
    Inherits System.Windows.Forms.Form


    Private Sub ProgrammerApp_ProgrammingCompleted(ByVal result As ProgrammingResult) Handles programmerApp.ProgrammingCompleted

        Me.Cursor = Cursors.Default()
        barProgress.Value = 0
        statusApp.StartWork()

        Select Case result

            Case ProgrammingResult.Full

                pictBoxDownload.Visible = False
                lblProgramming.Text = "FULL"
                MsgBox("The charger is full.  Please delete an algorithm and try again.", MsgBoxStyle.Exclamation)

            Case ProgrammingResult.NoChargerConnected

                pictBoxDownload.Visible = False
                lblProgramming.Text = "NO CHARGER"
                MsgBox("No charger connected.  Please connect a charger and try again.", MsgBoxStyle.Exclamation)

            Case ProgrammingResult.InvalidCharger

                ' The upload flag is cleared only when a default algorithm was requested; unlike
                ' Full and NoChargerConnected, this case shows no message box.
                If DoSetDefaultAlg Then
                    bAlgUploadDef = False
                End If
                lblProgramming.Text = "ERROR"

            Case ProgrammingResult.Success

                ' After an event read (GetEvents) the events received go into the local database.
                If lastStatus.ChargerState = ChargerStatus.ChargerConnect.ChargerCommunicating Then
                    ' Events are stored only when the last status shows the charger communicating,
                    ' and the grids are refreshed right after so they show the new rows.
                    m_db.AddEvents(CType(charger, QuiqCharger), DateTime.Now, lastStatus.SerialNumber, Application.ProductVersion, False, False, False)
                    RefreshGridViews()
                End If
                If DoSetDefaultAlg Then
                    ' This replaces the default cursor set at entry; setting bAlgUploadDef and
                    ' starting timerAlg leaves the default-algorithm step to the timer.
                    Me.Cursor = Cursors.WaitCursor()
                    Me.bAlgUploadDef = True
                    Me.timerAlg.Start()
                    lblProgramming.Text = "WAIT..."
                Else
                    lblProgramming.Text = "Done."
                    ' The upload is gated on the label text UpdateProgressBar shows for a good
                    ' connection.
                    If AutoUploadDBToolStripMenuItem.Checked AndAlso lbDownInfo.Text = "TorvaNo Charge Event Server Connection OK." Then
                        ' Invoke runs the upload delegate synchronously on the form's thread,
                        ' passing Nothing for both arguments.
                        Me.Invoke(uploadChargeEventDelegate, New Object() {Nothing, Nothing})
                    End If


                End If
            Case ProgrammingResult.WrongKeyEncrypt

                lblProgramming.Text = "WRONG KEY"
                MsgBox("This QuiQ Programmer CT cannot be used to read charge events from the connected charger.  Contact Northwind Power Systems if you are eligible to access charge information from the connected charger.", MsgBoxStyle.Exclamation)
                ' This handler only sets the flag and never clears it.
                m_wrongkeyDetected = True

            Case Else

                ' The label is not updated here, so it keeps its previous text.
                MsgBox("UNKNOWN ERROR", MsgBoxStyle.Critical)

        End Select

    End Sub

    Private Function CheckAlgMemory() As AlgMemReportType
        Dim Flags As New List(Of UInt16)
        Dim GoodFlag As Boolean = False

        ' If GoodFlag is False, the result is NoContact whatever the call returns; if it is True,
        ' the result is OK when the call succeeds and Corrupt when it fails.
        If Not CType(charger.Protocol, ModbusProtocol).GetGoodFlags(charger.Slave, Flags, GoodFlag) Then
            If GoodFlag Then
                Return AlgMemReportType.AlgMemCorrupt
            Else
                Return AlgMemReportType.AlgMemNoContact
            End If
        Else
            If GoodFlag Then
                Return AlgMemReportType.AlgOK
            Else
                Return AlgMemReportType.AlgMemNoContact
            End If
        End If

    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)

    End Sub

End Class
