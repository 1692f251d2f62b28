' Records the user's answer to the online-database disclaimer as the string "True" or "False"
' under the application's HKEY_LOCAL_MACHINE key. Declining also writes "False" to the auto-upload
' setting for the current operator type before recording the refusal. Both handlers open the
' subkey for writing, so the subkey must already exist and be writable, and both close the form
' afterwards.
Imports Microsoft.Win32


Public Class frmDisclaimer

    Private Sub Button1_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles Button1.Click

        Dim keyHKLM As RegistryKey = Registry.LocalMachine
        Dim appSubKey As String = ""
        Dim name As String = ""
        Dim regKey As RegistryKey
        Dim sDisclaimer As String

        appSubKey = "SOFTWARE\\TorvaNo Technologies Corp.\\QuiQChargeTracking"
        ' This is made up; can be anything.    
        name = "OnlineDBDisclaimer"

        sDisclaimer = "True"


        ' The second argument, True, opens the key for writing; OpenSubKey returns Nothing when
        ' the subkey is absent.
        regKey = keyHKLM.OpenSubKey(appSubKey, True)
        regKey.SetValue(name, sDisclaimer)
        Me.Close()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles Button2.Click

        Dim keyHKLM As RegistryKey = Registry.LocalMachine
        Dim appSubKey As String = ""
        Dim name As String = ""
        Dim autoUploadName As String = ""
        Dim sAutoUpload As String = ""
        Dim regKey As RegistryKey
        Dim sDisclaimer As String

        appSubKey = "SOFTWARE\\TorvaNo Technologies Corp.\\QuiQChargeTracking"
        ' StartupMode.User selects UserAutoUpload; every other operator type selects
        ' TechAutoUpload.
        If PassEncryption.OperatorType = PassEncryption.StartupMode.User Then
            autoUploadName = "UserAutoUpload"
        Else
            autoUploadName = "TechAutoUpload"
        End If
        sAutoUpload = "False"

        ' The key is opened and closed separately for each of the two writes.
        regKey = keyHKLM.OpenSubKey(appSubKey, True)
        regKey.SetValue(autoUploadName, sAutoUpload)
        regKey.Close()

        ' This is made up; can be anything.    
        name = "OnlineDBDisclaimer"

        sDisclaimer = "False"


        regKey = keyHKLM.OpenSubKey(appSubKey, True)
        regKey.SetValue(name, sDisclaimer)
        regKey.Close()
        Me.Close()


    End Sub

End Class
