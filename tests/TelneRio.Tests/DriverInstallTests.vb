Imports System.Configuration.Install

''' <summary>
''' DriverHelper's Install, called as setup calls it. Here kernel32 is not to be had, so the start of
''' the driver installer fails and Install reports it through its own Catch.
''' </summary>
Public Class DriverInstallTests

    Public Sub New()
        Prepare()
    End Sub

    <Fact>
    Public Sub InstallReportsTheFailedDriverStartWithItsMessage()
        Dim messages As New List(Of String)
        RunOnUiThread(
            Sub()
                Using driver As New DialogDriver
                    Dim installer As New DriverHelper.DriverInstall()
                    installer.Context = New InstallContext(Nothing, New String() {})
                    installer.Context.Parameters("MESSAGE") = "TorvaNo USB driver"
                    installer.Context.Parameters("DRIVERPATH") = NewFolder("drivers")
                    installer.Context.Parameters("TIMEOUTMS") = "60000"
                    installer.Install(New Hashtable())
                    messages.AddRange(driver.Messages)
                End Using
            End Sub)
        Assert.Single(messages)
        Assert.StartsWith("TorvaNo USB driver" & vbCrLf & "Failed: " & vbCrLf, messages(0))
    End Sub

End Class
