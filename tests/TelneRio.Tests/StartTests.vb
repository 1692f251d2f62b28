''' <summary>
''' The start: QuiQProgrammer.Main up to the shown main window.
''' </summary>
Public Class StartTests

    Public Sub New()
        Prepare()
    End Sub

    <Fact>
    Public Sub MainShowsTheMainWindowReadingTheConnectedCharger()
        UseCharger(CONNECTED_CHARGER)
        Dim status As String = Nothing
        Dim algorithms As String() = Nothing
        Dim exitCode As Integer = -1
        RunOnUiThread(
            Sub()
                Using driver As New DialogDriver
                    ' The handler returns False while lstCharger is empty, so the driver retries
                    ' it on each tick until the window has read the charger; closing the window
                    ' then lets Main return.
                    driver.OnForm(Of MainDialog)(
                        Function(dlg)
                            If dlg.lstCharger.Items.Count = 0 Then Return False
                            status = dlg.txtStatus.Text
                            algorithms = Items(dlg.lstCharger)
                            dlg.Close()
                            Return True
                        End Function)
                    ' Main blocks here on the UI thread until that close.
                    exitCode = QuiQProgrammer.Main(New String() {})
                    Assert.Empty(driver.Messages)
                End Using
            End Sub)
        Assert.Equal(0, exitCode)
        Assert.Contains("DQCM01234", status)
        Assert.Contains("3.1.0.12", status)
        ' Each slot's id, hi and lo give one entry, in slot order: id=12 hi=3 lo=4 gives
        ' AlgID12-v3.04.
        Assert.Equal({"AlgID12-v3.04", "AlgID17-v2.05", "AlgID40-v1.10"}, algorithms)
        Assert.Equal(PassEncryption.StartupMode.User, PassEncryption.OperatorType)
    End Sub

End Class
