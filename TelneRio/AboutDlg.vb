Imports TelneRio.PassEncryption

Public NotInheritable Class AboutDlg

  '******************************************
  ' Function: AboutDlg_Load
  '   Fill in the title, application information and license text
  ' Arguments:
  '   sender
  '   e
  ' Returns:
  '******************************************
  Private Sub AboutDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Set the title of the form.
    Dim applicationTitle As String
    ' An empty title falls back to the assembly file name.
    If My.Application.Info.Title <> "" Then
      applicationTitle = My.Application.Info.Title
    Else
      applicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
    End If
    Me.Text = String.Format("About {0}", applicationTitle)
    ' Initialize all of the text displayed on the About Box.
    Me.LabelProductName.Text = My.Application.Info.ProductName
    Me.LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
    Me.LabelCopyright.Text = My.Application.Info.Copyright
    Me.LabelCompanyName.Text = My.Application.Info.CompanyName
    LoadLogo()
    TextBoxDescription.Text = GetLicenseInfo()
  End Sub

  '******************************************
  ' Function: GetLicenseInfo
  '   Build the description and license text
  ' Arguments:
  '   none
  ' Returns:
  '   license text
  '******************************************
  Private Function GetLicenseInfo() As String
    Dim strLicenseInfo As String = My.Application.Info.Description & vbCrLf & vbCrLf
    Dim passCrypt As New PassEncryption
    ' Any exception ends the licence block early. The text built so far is still returned, and at
    ' least the description always shows.
    Try
      Dim strLicensePath As String = passCrypt.ReadReg()  ' Get data from registry
      ' An empty registry value means there is no registration, so only the description is shown.
      If strLicensePath.Length > 0 Then
        passCrypt.ValidateRegistration(strLicensePath)
        ' Only a start year from 2010 to 2099 counts as a valid licence. Any other year leaves the
        ' text as the description alone.
        If m_passCrypt.timeStart.Year > 2009 AndAlso m_passCrypt.timeStart.Year < 2100 Then

          ' When no time is left this adds an empty line rather than a message.
          strLicenseInfo = strLicenseInfo & DisplayTimeRemaining() & vbCrLf
          strLicenseInfo = strLicenseInfo & "Number of licenses issued: " & m_passCrypt.nNumLicenses.ToString & vbCrLf & vbCrLf
          strLicenseInfo = strLicenseInfo & "Licensed to: " & m_passCrypt.strUserName & vbCrLf
          strLicenseInfo = strLicenseInfo & "    Address: " & m_passCrypt.strAddress1 & vbCrLf
          strLicenseInfo = strLicenseInfo & "             " & m_passCrypt.strAddress2 & vbCrLf
          strLicenseInfo = strLicenseInfo & " State/Prov: " & m_passCrypt.strState & vbCrLf
          strLicenseInfo = strLicenseInfo & "    Country: " & m_passCrypt.strCountry & vbCrLf
          strLicenseInfo = strLicenseInfo & "      Phone: " & m_passCrypt.strPhone & vbCrLf
          strLicenseInfo = strLicenseInfo & "      Email: " & m_passCrypt.strEmail & vbCrLf & vbCrLf
          ' Any non-empty developer or technician password counts as that mode being enabled.
          If m_passCrypt.strDevPW.Length > 0 Then
            strLicenseInfo = strLicenseInfo & "A developer-mode license is enabled." & vbCrLf
          End If
          If m_passCrypt.strTechPW.Length > 0 Then
            strLicenseInfo = strLicenseInfo & "A technician-mode license is enabled." & vbCrLf
          End If
        End If
      End If
    Catch ex As Exception
    End Try
    Return strLicenseInfo
  End Function

  '******************************************
  ' Function: OKButton_Click
  '   Close the dialog
  ' Arguments:
  '   sender
  '   e
  ' Returns:
  '******************************************
  Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
    Me.Close()
  End Sub

  '******************************************
  ' Function: btnRegister_Click
  '   Show the registration dialog
  ' Arguments:
  '   sender
  '   e
  ' Returns:
  '******************************************
  Private Sub btnRegister_Click(sender As Object, e As EventArgs) Handles btnRegister.Click
    Dim register As New RegisterAppDlg()

    register.ShowDialog()
  End Sub

  '******************************************
  ' Function: LoadLogo
  '   Load the logo for the current mode
  ' Arguments:
  '   none
  ' Returns:
  '******************************************
  Private Sub LoadLogo()
    Dim bmpLogo As Drawing.Bitmap

    ' This replaces the logo set in the designer, so the image matches the current mode.
    If MainDialog.IsRenviFen Then
      bmpLogo = New Drawing.Bitmap(My.Resources.RenviFen_logo)
    Else
      bmpLogo = New Drawing.Bitmap(My.Resources.Q_logo_yellow)
    End If

    ' Materialize these colors into transparent colors 
    bmpLogo.MakeTransparent(Drawing.Color.FromArgb(255, 0, 255))
    ' Pixels of pure magenta (255, 0, 255) become transparent before display.
    LogoPictureBox.Image = bmpLogo
  End Sub

  '******************************************
  ' Function: DisplayTimeRemaining
  '   Build the remaining license time text
  ' Arguments:
  '   none
  ' Returns:
  '   remaining time text, empty if none
  '******************************************
  Private Function DisplayTimeRemaining() As String
    Dim nDays As Integer
    Dim nHrs As Integer
    Dim nMins As Integer
    Dim nSecs As Integer
    Dim passCrypt As New PassEncryption
    Dim strTimeRemaining As String = "There are "
    If passCrypt.GetTimeRemaining(m_passCrypt, nDays, nHrs, nMins, nSecs) Then
      Dim verb As String = "are"
      Dim noun As String = "days"
      ' Only exactly one day takes the singular. Zero days still reads "are 0 days".
      If nDays = 1 Then
        verb = "is"
        noun = "day"
      End If
      ' D2 pads to two digits. For example, 1 day, 3 h, 7 m and 9 s gives "There is 1 day and
      ' 03:07:09 of license time remaining."
      strTimeRemaining = String.Format("There {0} {1:D} {2} and {3:D2}:{4:D2}:{5:D2} of license time remaining.", _
                                       verb, nDays, noun, nHrs, nMins, nSecs)
    Else
      strTimeRemaining = ""
    End If
    Return strTimeRemaining
  End Function

  '******************************************
  ' Function: timAbout_Tick
  '   Refresh the license text
  ' Arguments:
  '   sender
  '   e
  ' Returns:
  '******************************************
  Private Sub timAbout_Tick(sender As Object, e As EventArgs) Handles timAbout.Tick
    ' If the software times out, TextBoxDescription will need to be refreshed
    TextBoxDescription.Text = GetLicenseInfo()
    ' This repaints at once, so a licence that has just expired shows on the next 600 ms tick.
    TextBoxDescription.Refresh()
  End Sub
End Class
