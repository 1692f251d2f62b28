Imports System.Globalization
Imports System.Text
Imports Microsoft.Win32

''' <summary>
''' The licence check (login, registration, About box) and the settings kept under the program's
''' key (online-database disclaimer, automatic download and upload). No registration exists here:
''' every test runs behind the check, in User mode.
''' </summary>
Public Class LicenceAndSettingsTests

    ' The program's key, spelled as the program spells it (Mono keeps one cache per spelling).
    Private Const KEY_PATH As String = "SOFTWARE\\TorvaNo Technologies Corp.\\QuiQChargeTracking"
    ''' <summary>
    ''' Every value a test here may change must be listed, because WithSettings puts back only these
    ''' names; a value left out would carry over into the next test.
    ''' </summary>
    Private Shared ReadOnly SETTINGS() As String = {"Registration", "OnlineDBDisclaimer", "UserAutoUpload", "UserAutoDownload"}

    ''' <summary>
    ''' xUnit makes a new instance for each test, so Prepare runs once before every test in this
    ''' class.
    ''' </summary>
    Public Sub New()
        Prepare()
    End Sub

    ''' <summary>
    ''' Runs the action on the program's key and puts the values it may change back afterwards,
    ''' through a new handle: when the program closes its handle to the key, Mono takes writing
    ''' away from every other handle to it.
    ''' </summary>
    Private Shared Sub WithSettings(ByVal action As Action(Of RegistryKey))
        ' CreateSubKey opens the key for writing, and creates it if it is absent, so the action
        ' can delete and set values on this handle.
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(KEY_PATH)
            ' GetValue gives Nothing for an absent value, so the snapshot records "was absent" as
            ' Nothing, and the Finally block deletes it rather than writing it back.
            Dim saved As Dictionary(Of String, Object) = SETTINGS.ToDictionary(Function(n) n, Function(n) key.GetValue(n))
            Try
                action(key)
            Finally
                Using restore As RegistryKey = Registry.LocalMachine.CreateSubKey(KEY_PATH)
                    For Each setting As KeyValuePair(Of String, Object) In saved
                        ' With False, DeleteValue does not throw when the action never created the
                        ' value, so restoring "absent" works in both cases.
                        If setting.Value Is Nothing Then
                            restore.DeleteValue(setting.Key, False)
                        Else
                            restore.SetValue(setting.Key, setting.Value)
                        End If
                    Next
                End Using
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A value of the program's key, read through a new handle (see WithSettings).
    ''' </summary>
    Private Shared Function Setting(ByVal name As String) As Object
        ' The key is opened read-only on a fresh handle, so a read made after the program has
        ' closed its own handle still sees what the program wrote.
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(KEY_PATH)
            Return key.GetValue(name)
        End Using
    End Function

    ''' <summary>
    ''' A text in the registration layout (PassEncryption's remarks) for a live licence with a
    ''' technician passcode, whose signature is not the maker's: it must never verify.
    ''' </summary>
    Private Shared Function UnsignedText() As String
        ' The start is a day back in UTC, and the second field is 365, so by date alone the
        ' licence is live and only the signature is left to refuse it; the fields are joined with
        ' line feeds.
        Dim fields As String = String.Join(vbLf, {Date.UtcNow.AddDays(-1).ToString("yyyy-MM-ddTHH:mm:ssZ", CultureInfo.InvariantCulture),
                                                  "365", "1", "Test", "", "", "", "", "", "", "", "tech"})
        ' Worked example: the bytes of "365" are 33, 36, 35; BitConverter gives "33-36-35", and
        ' dropping the dashes gives "333635". The text after the dot is 512 zeros.
        Return BitConverter.ToString(Encoding.UTF8.GetBytes(fields)).Replace("-", "") & "." & New String("0"c, 512)
    End Function

    ''' <summary>
    ''' Runs QuiQProgrammer.Main; atMain gets the main window once it shows, then it is closed.
    ''' No message box may show.
    ''' </summary>
    Private Shared Sub RunMain(ByVal onDisclaimer As Func(Of frmDisclaimer, Boolean), ByVal atMain As Action(Of MainDialog))
        RunOnUiThread(
            Sub()
                Using driver As New DialogDriver
                    ' The disclaimer handler's Boolean result goes straight to OnForm, so each
                    ' caller decides what the driver does after its answer.
                    driver.OnForm(onDisclaimer)
                    ' atMain runs before the Close, so it sees the main window as the program set
                    ' it up at start; the Close comes only after atMain returns.
                    driver.OnForm(Of MainDialog)(Function(dlg) Later(dlg, Sub()
                                                                             atMain(dlg)
                                                                             dlg.Close()
                                                                         End Sub))
                    QuiQProgrammer.Main(New String() {})
                    ' Any message box shown during the whole start fails the test, including one
                    ' shown after the disclaimer.
                    Assert.Empty(driver.Messages)
                End Using
            End Sub)
    End Sub

    ''' <summary>
    ''' Runs the action on the form's thread once the dialog driver's tick is over, so that the
    ''' driver can answer the dialogs it opens; True for DialogDriver.OnForm.
    ''' </summary>
    Private Shared Function Later(ByVal form As Form, ByVal action As Action) As Boolean
        ' BeginInvoke queues the action on the form's thread and returns at once, so the OnForm
        ' handler finishes before the action clicks anything.
        form.BeginInvoke(action)
        Return True
    End Function

    <Fact>
    Public Sub LoginGateStaysShutWithoutAValidRegistrationAndCancelGoesOnAsUser()
        WithSettings(
            Sub(key)
                ' The first check has no Registration value at all; the second has a well-formed
                ' text that fails only on its signature.
                key.DeleteValue("Registration", False)
                Assert.False(New PassEncryption().GetRegisterPasscodes())
                key.SetValue("Registration", UnsignedText())
                Assert.False(New PassEncryption().GetRegisterPasscodes())
            End Sub)
        ' Each flag starts at the opposite of the expected outcome, so the assertions pass only if
        ' the handler really ran and read the form.
        Dim boxEnabled As Boolean = True
        Dim openAfterWrongPassword As Boolean = False
        Dim messages As List(Of String) = Nothing
        RunOnUiThread(
            Sub()
                Using driver As New DialogDriver
                    driver.OnForm(Of LoginFormPW)(
                        Function(login) Later(login, Sub()
                                                         boxEnabled = login.edtTechPassword.Enabled
                                                         ' The passcode is typed into the box even though it
                                                         ' is disabled, to show that OK still refuses it.
                                                         login.edtTechPassword.Text = "tech"
                                                         login.OK.PerformClick()
                                                         ' Visible is read after OK and before Cancel: the
                                                         ' form must still be open after a wrong password.
                                                         openAfterWrongPassword = login.Visible
                                                         login.Cancel.PerformClick()
                                                     End Sub))
                    Using login As New LoginFormPW
                        login.ShowDialog()
                    End Using
                    messages = driver.Messages
                End Using
            End Sub)
        Assert.False(boxEnabled)
        Assert.True(openAfterWrongPassword)
        ' Assert.Single returns the only element, so exactly one message box showed, for the OK
        ' click; Cancel adds none.
        Assert.StartsWith("Incorrect password.", Assert.Single(messages))
        ' OperatorType is shared state; after Cancel the program carries on in User mode.
        Assert.Equal(PassEncryption.StartupMode.User, PassEncryption.OperatorType)
    End Sub

    <Fact>
    Public Sub RegisterRefusesEmptyUnmarkedAndUnsignedTextAndStoresNothing()
        Dim openAtEnd As Boolean = False
        Dim messages As List(Of String) = Nothing
        WithSettings(
            Sub(key)
                key.DeleteValue("Registration", False)
                RunOnUiThread(
                    Sub()
                        Using driver As New DialogDriver
                            driver.OnForm(Of RegisterAppDlg)(
                                Function(dlg) Later(dlg, Sub()
                                                             ' Five texts are tried: empty, no markers, markers
                                                             ' in the wrong order, markers around a malformed
                                                             ' sequence, and markers around an unsigned text.
                                                             For Each text As String In {"", "no markers here", "END 00.00 BEGIN", "BEGIN 414243.0102 END", "BEGIN " & UnsignedText() & " END"}
                                                                 dlg.edtRegister.Text = text
                                                                 CallPrivate(dlg, "btnRegister_Click", dlg.btnRegister, EventArgs.Empty)
                                                             Next
                                                             openAtEnd = dlg.Visible
                                                             dlg.Close()
                                                         End Sub))
                            Using dlg As New RegisterAppDlg
                                dlg.ShowDialog()
                            End Using
                            messages = driver.Messages
                        End Using
                    End Sub)
                ' This check runs inside WithSettings, before the Finally block puts the old value
                ' back, so it sees what the dialog stored.
                Assert.Null(key.GetValue("Registration"))
            End Sub)
        Assert.True(openAtEnd)
        ' There is one message per text, in the same order as the inputs; the malformed sequence
        ' and the unsigned one get the same message.
        Assert.Equal({"Missing any useful text in data.",
                      "Could not find BEGIN and END markers of encrypted sequence.",
                      "Could not find BEGIN and END markers of encrypted sequence.",
                      "The encrypted sequence was not valid.",
                      "The encrypted sequence was not valid."}, messages)
        ' The shared record's start is still Date.MinValue, the default for a Date, so no refused
        ' text reached the record.
        Assert.Equal(Date.MinValue, PassEncryption.m_passCrypt.timeStart)
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramAndNoLicenceForAnUnsignedTextAndRefreshes()
        Dim labels() As String = Nothing
        Dim description As String = Nothing
        WithSettings(
            Sub(key)
                key.SetValue("Registration", UnsignedText())
                RunOnUiThread(
                    Sub()
                        Using driver As New DialogDriver
                            ' First tick: read the labels and clear the text; then wait for the
                            ' dialog's own timer to fill it again.
                            Dim deadline As Date
                            driver.OnForm(Of AboutDlg)(
                                Function(dlg)
                                    ' Labels that are still Nothing mark the first tick.
                                    If labels Is Nothing Then
                                        labels = {dlg.LabelProductName.Text, dlg.LabelVersion.Text, dlg.LabelCopyright.Text, dlg.LabelCompanyName.Text}
                                        ' The description is cleared so that a later non-empty
                                        ' text can only have come from the dialog's own refresh.
                                        dlg.TextBoxDescription.Text = ""
                                        deadline = Date.Now.AddSeconds(5)
                                        Return False
                                    End If
                                    ' The handler keeps waiting while the text is empty and the
                                    ' five seconds have not passed; after the deadline it takes
                                    ' the text as it is, so a missing refresh fails the assertion
                                    ' instead of hanging.
                                    If dlg.TextBoxDescription.Text = "" AndAlso Date.Now < deadline Then Return False
                                    description = dlg.TextBoxDescription.Text
                                    dlg.Close()
                                    Return True
                                End Function)
                            Using dlg As New AboutDlg
                                dlg.ShowDialog()
                            End Using
                        End Using
                    End Sub)
            End Sub)
        Assert.Equal({"TelneRio Charge Tracking", "Version 3.0.0.0", "Copyright © TorvaNo Technologies Corp.", "TorvaNo Technologies Corp."}, labels)
        ' With an unsigned licence the description holds only the program's text and two line
        ' breaks, with no licence lines.
        Assert.Equal("Charger programming and charge event tracking for TorvaNo chargers." & vbCrLf & vbCrLf, description)
    End Sub

    <Fact>
    Public Sub DisclaimerAtStartShowsForAutomaticUploadAndRejectTurnsItOff()
        Dim shown As Boolean = False
        Dim autoChecked As Boolean = True
        WithSettings(
            Sub(key)
                ' With no disclaimer answer stored and automatic upload on, the disclaimer must
                ' show at start.
                key.DeleteValue("OnlineDBDisclaimer", False)
                key.SetValue("UserAutoUpload", "True")
                RunMain(Function(disclaimer)
                            shown = True
                            disclaimer.Button2.PerformClick()
                            Return True
                        End Function,
                        Sub(dlg) autoChecked = dlg.AutoUploadDBToolStripMenuItem.Checked)
                ' Both values are read after Main has returned, on new handles, and are stored as
                ' the strings "False".
                Assert.Equal("False", Setting("OnlineDBDisclaimer"))
                Assert.Equal("False", Setting("UserAutoUpload"))
            End Sub)
        Assert.True(shown)
        Assert.False(autoChecked)
    End Sub

    <Fact>
    Public Sub AutomaticChoicesAreStoredAndReadBackAtTheNextStart()
        Dim shown As Integer = 0
        Dim firstStart() As Boolean = Nothing
        Dim nextStart() As Boolean = Nothing
        WithSettings(
            Sub(key)
                ' All three settings start absent, so the first start shows the disclaimer and
                ' both menu items begin unchecked.
                For Each name As String In {"OnlineDBDisclaimer", "UserAutoUpload", "UserAutoDownload"}
                    key.DeleteValue(name, False)
                Next
                Dim submit As Func(Of frmDisclaimer, Boolean) =
                    Function(disclaimer)
                        shown += 1
                        disclaimer.Button1.PerformClick()
                        Return True
                    End Function
                RunMain(submit,
                        Sub(dlg)
                            firstStart = {dlg.AutoDownloadToolStripMenuItem.Checked, dlg.AutoUploadDBToolStripMenuItem.Checked}
                            ' Each click toggles its item from unchecked to checked; the second
                            ' start shows that both choices were stored.
                            dlg.AutoDownloadToolStripMenuItem.PerformClick()
                            dlg.AutoUploadDBToolStripMenuItem.PerformClick()
                        End Sub)
                RunMain(submit, Sub(dlg) nextStart = {dlg.AutoDownloadToolStripMenuItem.Checked, dlg.AutoUploadDBToolStripMenuItem.Checked})
                ' The three names are read in order through Setting and compared as one sequence
                ' against the strings "True".
                Assert.Equal({"True", "True", "True"}, {"OnlineDBDisclaimer", "UserAutoUpload", "UserAutoDownload"}.Select(Function(n) Setting(n)))
            End Sub)
        Assert.Equal({False, False}, firstStart)
        ' The disclaimer accepted at the first start leaves OnlineDBDisclaimer stored as "True",
        ' and the second start does not show it again.
        Assert.Equal(1, shown)
        Assert.Equal({True, True}, nextStart)
    End Sub

    <Fact>
    Public Sub TimeRemainingIsRefusedOnceTheLicenceHasRunOut()
        Dim pen As New PassEncryption
        Dim days, hours, minutes, seconds As Integer
        Dim expired As New PassEncryption.PassCryptRecord With {.timeStart = Date.UtcNow.AddDays(-31), .nLicenseDays = 30}
        ' Thirty days from a start 31 days ago ended a day ago, so the call returns False.
        Assert.False(pen.GetTimeRemaining(expired, days, hours, minutes, seconds))
        ' A default record, with a start of Date.MinValue and zero licence days, is also refused.
        Assert.False(pen.GetTimeRemaining(New PassEncryption.PassCryptRecord, days, hours, minutes, seconds))
        ' Worked example: a start 1 day 1 hour ago plus 30 days leaves 28 days and 23 hours, so
        ' days comes back as 28.
        Dim live As New PassEncryption.PassCryptRecord With {.timeStart = Date.UtcNow.AddDays(-1).AddHours(-1), .nLicenseDays = 30}
        Assert.True(pen.GetTimeRemaining(live, days, hours, minutes, seconds))
        Assert.Equal(28, days)
    End Sub

End Class
