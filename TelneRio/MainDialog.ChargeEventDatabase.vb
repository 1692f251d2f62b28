' Manages the main dialog's charge event database side: the automatic or manual upload preference,
' the summary of the connected charger's latest charge, owner-drawn orange and black tab headers,
' and download and upload jobs against the online charge event server. Download and upload start
' from menu items that stop the status timer, and download also stops statusApp work and hides the
' grids. Progress and completion events from deltaQDBApp run on the form's thread through Invoke
' with stored delegates. Progress values pass through the shared fields delegatedUpdateVal and
' delegatedStatusVal. The upload preference and the disclaimer flag share one LocalMachine
' registry key.
Imports TorvaNo
Imports TorvaNo.Communications
Imports TorvaNo.Communications.QuiqCharger
Imports System.Windows.Forms
Imports System.Drawing
Imports TorvaNo.Common
Imports TorvaNo.Communications.DeltaQAPI
Partial Public Class MainDialog
    Inherits System.Windows.Forms.Form

#Region "   Construct, Initialize, Shutdown"
    ''' <summary>
    ''' Reads the upload preference for the current operator type, writing a default first if none
    ''' is stored, then shows it in the two menu checks. User mode uses UserAutoUpload with default
    ''' "False", and every other mode uses TechAutoUpload with default "True". So a technician with
    ''' nothing stored starts with Auto checked.
    ''' </summary>
    Private Sub SetupAutoUpload()
        Dim AutoUpload As String
        Dim AutoUploadValue As String
        Dim reg As Microsoft.Win32.RegistryKey

        reg = Microsoft.Win32.Registry.LocalMachine
        ' The same key path is opened by the automatic-upload click handler, so the two strings
        ' must stay identical.
        Dim keyvalue = "SOFTWARE\\TorvaNo Technologies Corp.\\QuiQChargeTracking"
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim REGvalue As String

        If PassEncryption.OperatorType = PassEncryption.StartupMode.User Then
            REGvalue = "UserAutoUpload"
            AutoUploadValue = "False"
        Else
            REGvalue = "TechAutoUpload"
            AutoUploadValue = "True"
        End If

        '-- See if the value is in the registry, if not, set it to True
        regKey = reg.OpenSubKey(keyvalue, False)
        ' CreateSubKey both creates the missing key and returns a writable handle to it.
        If IsNothing(regKey) Then
            regKey = reg.CreateSubKey(keyvalue)
        End If

        ' The "" default makes a missing value come back empty, which is the test for writing the
        ' default below.
        AutoUpload = regKey.GetValue(REGvalue, "")
        If AutoUpload = "" Then
            regKey.Close()
            ' The key is reopened writable because OpenSubKey(keyvalue, False) gives a read-only
            ' handle, and SetValue on that handle would throw.
            regKey = reg.OpenSubKey(keyvalue, True)

            regKey.SetValue(REGvalue, AutoUploadValue)
            ' Reading the value back leaves AutoUpload holding exactly the stored string.
            AutoUpload = regKey.GetValue(REGvalue, "")
        End If
        regKey.Close()

        '-- Set Radio button checks for  Auto/Manual upload online
        If AutoUpload = "True" Then
            ' Only the exact string "True" selects automatic; any other stored text selects
            ' manual.
            AutoUploadDBToolStripMenuItem.Checked = True
            ManualUploadDBToolStripMenuItem.Checked = False
        Else
            AutoUploadDBToolStripMenuItem.Checked = False
            ManualUploadDBToolStripMenuItem.Checked = True
        End If

    End Sub
    ''' <summary>
    ''' Shows the newest charge record of the charger in lastStatus. GetLatestRecord returns the
    ''' record number as text, and CInt turns it into the argument for GetChargeEventRecordStruct.
    ''' An empty result means no charge record is stored for that serial number, and a message box
    ''' is shown instead.
    ''' </summary>
    Private Sub displayChargeSummary()
        '---- Display Charge Summary of last charge event.
        Dim serialNumber As String
        Dim strcheck As String
        Dim ChargeEventStruct As QuiQClubDataBase.ChargeEventStruct

        serialNumber = lastStatus.SerialNumber


        strcheck = m_db.GetLatestRecord(serialNumber, QuiQClubDataBase.QuiQClubRecordType.Charge)
        If strcheck <> "" Then
            '-- Messages recieved already from GalveNiaCharger Form, so GetLatestRecord should not return blank "".

            ChargeEventStruct = m_db.GetChargeEventRecordStruct(serialNumber, CInt(strcheck))
            If Not IsNothing(ChargeEventStruct) Then
                Dim chargerSummary As New frmChargerSummary()
                chargerSummary.InitializeValue(serialNumber, ChargeEventStruct)
                chargerSummary.ShowDialog()
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here.
                chargerSummary.Dispose()
            End If
        Else
            MsgBox("No Charge Summary to display.  Please select 'File/Receive Charge Event' to receive Charge Events from Charger", MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' The summary, or the no-record message, appears each time the tab is entered.
    ''' </summary>
    Private Sub tpChargeEventsUser_Enter(sender As System.Object, e As System.EventArgs) Handles tpChargeEventsUser.Enter
        '-- Display Charge Summary
        displayChargeSummary()
    End Sub
    Private Sub RegisterTechnicianModeToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RegisterTechnicianModeToolStripMenuItem.Click
        Dim technicianModeDlg As New RegisterAppDlg
        technicianModeDlg.ShowDialog()
    End Sub
    Private Sub HelpToolStripMenuItem_DropDownOpening(sender As Object, e As System.EventArgs) Handles HelpToolStripMenuItem.DropDownOpening

    End Sub
    Private Sub pictLogo_Click(sender As System.Object, e As System.EventArgs)

        Dim aboutDialog As New AboutDlg
        aboutDialog.ShowDialog()

    End Sub

    ''' <summary>
    ''' Owner-draw handler raised once per tab. The selected tab gets an orange fill with black
    ''' text, and the others get a black fill with orange text. It then blackens the area of the
    ''' header strip not covered by tabs.
    ''' </summary>
    Private Sub tabContain_DrawItem(sender As System.Object, e As System.Windows.Forms.DrawItemEventArgs) Handles tabContain.DrawItem
        'This code is used to color the tab in OrangeRed to help identify the selection
        'Change the tab color and reisng the selection
        Dim B As Brush
        Dim textRect As RectangleF
        Dim fillRect As RectangleF
        Dim g As Graphics = e.Graphics

        'Layout of the tab text
        Dim textFormat As New StringFormat

        Dim TabPg As TabPage = Me.tabContain.TabPages(e.Index)

        ' The text box is 2 px lower and 2 px shorter than the tab, and is centred horizontally.
        ' Bounds (0,2,80,20) give (0,4,80,18).
        textRect = New RectangleF(e.Bounds.X, e.Bounds.Y + 2, e.Bounds.Width, e.Bounds.Height - 2)
        textFormat.Alignment = StringAlignment.Center


        Dim sCurrentTabName As String = TabPg.Text
        If tabContain.SelectedIndex = e.Index Then
            ' With bounds (0,2,80,20), the selected tab's orange fill is (0,0,80,22), 2 px above
            ' and 2 px taller.
            B = New System.Drawing.SolidBrush(Color.Orange)
            'Only resize selected tab
            fillRect = New RectangleF(e.Bounds.X, e.Bounds.Y - 2, e.Bounds.Width, e.Bounds.Height + 2)
            'Fill the tab with the selection color
            g.FillRectangle(B, fillRect)
            B = New System.Drawing.SolidBrush(Color.Black)
            'Make size the same
            g.DrawString(sCurrentTabName, Me.tabContain.Font, B, textRect, textFormat)
        Else
            B = New System.Drawing.SolidBrush(Color.Black)
            ' With bounds (0,2,80,20) the black fill covers (0,-8,80,30), 10 px above the tab and
            ' 10 px taller.
            fillRect = New RectangleF(e.Bounds.X, e.Bounds.Y - 10, e.Bounds.Width, e.Bounds.Height + 10)
            g.FillRectangle(B, fillRect)
            B = New System.Drawing.SolidBrush(Color.Orange)
            g.DrawString(sCurrentTabName, Me.tabContain.Font, B, textRect, textFormat)
        End If

        Dim senderTabs As TabControl = CType(sender, TabControl)
        Dim tabControlArea As Rectangle = senderTabs.Bounds
        Dim tabHeaderArea As Rectangle = New Rectangle

        ' GetTabRect(0) needs at least one page; this event is raised for a page, so one exists.
        Dim tabAreaXPos As Integer = senderTabs.GetTabRect(0).X
        Dim tabAreaYPos As Integer = senderTabs.GetTabRect(0).Y
        Dim tabTotalWidth As Integer = 0
        Dim tabHeight As Integer = senderTabs.GetTabRect(0).Height

        For Each page As TabPage In senderTabs.TabPages
            ' Adds up the widths of all tabs, which is the length of the header strip.
            tabTotalWidth += senderTabs.GetTabRect(senderTabs.TabPages.IndexOf(page)).Width
        Next

        ' Tabs 80 and 100 wide and 20 high give a header of 180 by 20 at the first tab's position.
        ' The control area is cut to 22 high.
        tabControlArea.Height = tabHeight + 2
        tabHeaderArea.X = tabAreaXPos
        tabHeaderArea.Y = tabAreaYPos
        tabHeaderArea.Width = tabTotalWidth
        tabHeaderArea.Height = tabHeight

        Dim tabRegion As New Region(tabControlArea)
        ' Xor keeps only what lies in one rectangle but not both, so the black fill covers the
        ' strip beside and just below the tabs and leaves the tab faces as drawn. It is repeated
        ' for every tab drawn.
        tabRegion.Xor(tabHeaderArea)
        Dim bb As SolidBrush = New SolidBrush(Color.Black)
        e.Graphics.FillRegion(bb, tabRegion)

    End Sub

    Private Sub picTorvaNo_Click_1(sender As Object, e As System.EventArgs)
        Dim aboutDialog As New AboutDlg
        aboutDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Uses the same colour scheme for ActiveChargeChargeTabContain. Here the selected fill reaches
    ''' 10 px above the tab, and unselected tabs fill exactly their bounds.
    ''' </summary>
    Private Sub ActiveChargeChargeTab_DrawItem(sender As System.Object, e As System.Windows.Forms.DrawItemEventArgs) Handles ActiveChargeChargeTabContain.DrawItem

        Dim g As Graphics = e.Graphics

        Dim B As Brush

        Dim TabPg As TabPage = Me.ActiveChargeChargeTabContain.TabPages(e.Index)
        Dim textFormat As New StringFormat
        Dim textRect As RectangleF
        Dim fillRect As RectangleF

        textRect = New RectangleF(e.Bounds.X, e.Bounds.Y + 2, e.Bounds.Width, e.Bounds.Height - 2)
        textFormat.Alignment = StringAlignment.Center

        Dim sCurrentTabName As String = TabPg.Text
        If ActiveChargeChargeTabContain.SelectedIndex = e.Index Then
            B = New System.Drawing.SolidBrush(Color.Orange)
            'Only resize selected tab
            fillRect = New RectangleF(e.Bounds.X, e.Bounds.Y - 10, e.Bounds.Width, e.Bounds.Height + 10)
            'Fill the tab with the selection color
            g.FillRectangle(B, fillRect)
            B = New System.Drawing.SolidBrush(Color.Black)
            'Make size the same
            g.DrawString(sCurrentTabName, Me.ActiveChargeChargeTabContain.Font, B, textRect, textFormat)
        Else
            B = New System.Drawing.SolidBrush(Color.Black)
            fillRect = New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
            g.FillRectangle(B, fillRect)
            B = New System.Drawing.SolidBrush(Color.Orange)
            'Make size the same
            g.DrawString(sCurrentTabName, Me.ActiveChargeChargeTabContain.Font, B, textRect, textFormat)
        End If

        Dim tabControlArea As Rectangle = Me.ActiveChargeChargeTabContain.Bounds
        Dim tabHeaderArea As Rectangle = New Rectangle

        ' The first tab's rectangle replaces the empty one, and its height sets the height of the
        ' blackened strip.
        tabHeaderArea = Me.ActiveChargeChargeTabContain.GetTabRect(0)
        Dim tabAreaXPos As Integer = tabHeaderArea.X
        Dim tabAreaYPos As Integer = tabHeaderArea.Y
        Dim tabTotalWidth As Integer = 0

        For Each page As TabPage In Me.ActiveChargeChargeTabContain.TabPages
            ' The sum of all tab widths marks where the strip to the right of the last tab begins.
            tabTotalWidth += Me.ActiveChargeChargeTabContain.GetTabRect(Me.ActiveChargeChargeTabContain.TabPages.IndexOf(page)).Width
        Next

        tabControlArea.Height = tabHeaderArea.Height

        'this puts the graphics area the width of all the tabs previous.
        Dim NewZoneRect As RectangleF = New RectangleF(tabTotalWidth + 2, 0, Me.ActiveChargeChargeTabContain.Width - tabTotalWidth - 2, tabHeaderArea.Height)
        ' The zone starts 2 px after the summed widths at y 0. With a 400 px control and tabs 90
        ' and 110 wide, it is (202,0,198,height).
        Dim tabRegion As New Region(NewZoneRect)
        Dim bb As SolidBrush = New SolidBrush(Color.Black)

        'You can check for index of the page here
        If e.Index = 1 Then
            ' The strip is painted only while the page at index 1 is drawn; with a single page it
            ' is never painted.
            e.Graphics.FillRegion(bb, tabRegion)
        End If

    End Sub

    ''' <summary>
    ''' Stops statusApp work and the connection timer, and disables the grids and cbSeparate, so
    ''' nothing reads the local data while a download runs. The dialog lets the user pick serial
    ''' numbers, and then the asynchronous download starts with that list.
    ''' </summary>
    Private Sub GetFromDeltaQDBToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles GetFromDeltaQDBToolStripMenuItem.Click
        statusApp.StopWork()

        Dim frmDeltaQDBDownload As New frmDeltaQDBDownload

        cbSeparate.Enabled = False

        gridChargeView.Enabled = False
        gridChargeView.Visible = False

        gridAllView.Enabled = False
        gridAllView.Visible = False

        timerDBStatus.Enabled = False
        frmDeltaQDBDownload.Initialize()
        frmDeltaQDBDownload.ShowDialog()

        '-- Download from TorvaNo ONLINE Database
        deltaQDBApp.DownloadFromDeltaQDBAsync(frmDeltaQDBDownload.GetCheckedSN)
        ' The dialog is disposed only after GetCheckedSN has been read, because the list comes
        ' from it.
        frmDeltaQDBDownload.Dispose()
    End Sub

    ''' <summary>
    ''' Upload stops only the connection timer; the grids and statusApp keep working while the
    ''' asynchronous upload runs.
    ''' </summary>
    Private Sub UploadToDeltaQDBToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles UploadToDeltaQDBToolStripMenuItem.Click

        timerDBStatus.Enabled = False

        '-- Upload to TorvaNo Club ONLINE Database
        Me.deltaQDBApp.UploadFromDeltaQDBAsync()

    End Sub

    ''' <summary>
    ''' Runs on the form's thread and reads the shared fields set by the progress handler. A status
    ''' that starts with "Connection" is a connection result: exactly "ConnectionOK" enables the
    ''' three online menu items in orange, and any other such status disables them in gray. Any
    ''' other status is job progress.
    ''' </summary>
    Private Sub UpdateProgressBar()
        Dim strOnline As String
        If delegatedStatusVal.StartsWith("Connection") Then
            If delegatedStatusVal = "ConnectionOK" Then
                '-- To handle the shifting of the radio buttons.
                strOnline = "TorvaNo Charge Event Server Connection OK."
                lbDownInfo.Text = strOnline

                Me.DBOnlineToolStripMenuItem.Enabled = True
                Me.DBOnlineToolStripMenuItem.ForeColor = Color.DarkOrange

                Me.GetFromDeltaQDBToolStripMenuItem.Enabled = True
                Me.GetFromDeltaQDBToolStripMenuItem.ForeColor = Color.DarkOrange

                Me.UploadToDeltaQDBToolStripMenuItem.Enabled = True
                Me.UploadToDeltaQDBToolStripMenuItem.ForeColor = Color.DarkOrange
            Else
                strOnline = "No connection to TorvaNo Charge Event Server."
                lbDownInfo.Text = strOnline

                Me.DBOnlineToolStripMenuItem.Enabled = False
                Me.DBOnlineToolStripMenuItem.ForeColor = Color.DarkGray

                Me.GetFromDeltaQDBToolStripMenuItem.Enabled = False
                Me.GetFromDeltaQDBToolStripMenuItem.ForeColor = Color.DarkGray

                Me.UploadToDeltaQDBToolStripMenuItem.Enabled = False
                Me.UploadToDeltaQDBToolStripMenuItem.ForeColor = Color.DarkGray
            End If
        Else
            ' A ProgressBar throws if Value is outside its Minimum and Maximum, so percentComplete
            ' must stay in that range.
            barProgress.Value = delegatedUpdateVal
            lblProgramming.Text = delegatedStatusVal
        End If
    End Sub

    Private Sub DeltaQDBApp_ProgrammingCompleted(ByVal result As TorvaNo.Communications.ProgrammingResult) Handles deltaQDBApp.ProgrammingCompleted

        ' Invoke runs programmingCompletedDelegate on the form's thread and waits for it; the
        ' result argument is not passed on.
        Me.Invoke(programmingCompletedDelegate)

    End Sub

    ''' <summary>
    ''' Ends an online-database job on the UI thread: turns back on what the upload and Get From
    ''' TorvaNo DB stopped, and shows the grids with the records the job brought.
    ''' </summary>
    Private Sub DeltaQDBJobCompleted()
        ' The restore steps undo those of the download handler.
        statusApp.StartWork()
        cbSeparate.Enabled = True
        gridChargeView.Enabled = True
        gridChargeView.Visible = True
        gridAllView.Enabled = True
        RefreshGridViews()
        SetSystemChargerViews(cbSeparate.Checked)
        ' The timer restarts last, so connection checks resume only after the grids are back.
        timerDBStatus.Enabled = True
    End Sub

    ''' <summary>
    ''' Both values are stored before Invoke, which waits until UpdateProgressBar has read them.
    ''' Exceptions, such as Invoke failing while the form closes, are discarded.
    ''' </summary>
    Private Sub deltaQDBApp_ProgressReported(ByVal percentComplete As Integer, ByVal status As String) Handles deltaQDBApp.ProgressReported
        Try
            delegatedUpdateVal = percentComplete
            delegatedStatusVal = status
            Me.Invoke(updateDelegate)
        Catch ex As Exception

        End Try
    End Sub

#End Region

    Private Sub picLogo2_Click(sender As System.Object, e As System.EventArgs)

        Dim aboutDialog As New AboutDlg
        aboutDialog.ShowDialog()

    End Sub

    Private Sub picLogo2_Click_1(sender As System.Object, e As System.EventArgs) Handles picLogo2.Click

        Dim aboutDialog As New AboutDlg
        aboutDialog.ShowDialog()

    End Sub

    ''' <summary>
    ''' Each tick asks deltaQDBApp for the connection state. Any exception from the check is
    ''' discarded, so the handler never surfaces it.
    ''' </summary>
    Private Sub timerDBStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerDBStatus.Tick

        Try

            '-- Determine the connection to the database
            Me.deltaQDBApp.ConnectionStatusCheck()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ChargerSummaryButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChargerSummaryButton.Click

        '-- Display Charge Summary
        displayChargeSummary()

    End Sub

    Private Sub chargeEventFromField_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) _
                                              Handles chargeEventFromField.KeyPress, chargeEventToField.KeyPress
        ' Character 13 is Enter. Pressing it in either date field clears the charge grid and
        ' displays it again.
        If Asc(e.KeyChar) = 13 Then
            gridChargeView.ClearAll()
            gridChargeView.Display()
        End If

    End Sub

    Private Sub systemEventFromField_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) _
                                          Handles systemEventFromField.KeyPress, systemEventToField.KeyPress
        ' Enter in either system date field refreshes the system grid in the same way.
        If Asc(e.KeyChar) = 13 Then
            gridSystemView.ClearAll()
            gridSystemView.Display()
        End If

    End Sub

    ''' <summary>
    ''' Switches to automatic upload only after the online database disclaimer is accepted. If the
    ''' OnlineDBDisclaimer value under the shared key is not True, frmDisclaimer is shown modally.
    ''' The value is then read again, so what is stored when the dialog closes decides the outcome.
    ''' When it is not True, the menu checks stay as they were.
    ''' </summary>
    Private Sub AutomaticToolStripMenuItem_Click(ByVal sender As System.Object, e As System.EventArgs) Handles AutoUploadDBToolStripMenuItem.Click
        '-- Disclaimer for Online database in case a database catastrophy.
        Dim disclaimer As Boolean
        Dim DisclaimerName As String
        Dim reg As Microsoft.Win32.RegistryKey
        Dim regKey As Microsoft.Win32.RegistryKey

        reg = Microsoft.Win32.Registry.LocalMachine

        Dim keyvalue = "SOFTWARE\\TorvaNo Technologies Corp.\\QuiQChargeTracking"

        DisclaimerName = "OnlineDBDisclaimer"

        regKey = reg.OpenSubKey(keyvalue, True)

        disclaimer = False

        If Not IsNothing(regKey.GetValue(DisclaimerName)) Then
            ' CType turns a stored "True" or "False" string into the matching Boolean.
            disclaimer = CType(regKey.GetValue(DisclaimerName), Boolean)
        Else
            disclaimer = False
        End If
        '---- Tell the user the Disclaimer
        If disclaimer = False Then
            '-- Display the disclaimer
            frmDisclaimer.ShowDialog()
        End If

        If Not IsNothing(regKey.GetValue(DisclaimerName)) Then
            disclaimer = CType(regKey.GetValue(DisclaimerName), Boolean)
        Else
            disclaimer = False
        End If
        regKey.Close()

        If disclaimer = True Then

            AutoUploadDBToolStripMenuItem.Checked = True
            ManualUploadDBToolStripMenuItem.Checked = False

            SetAutoUpload(True)

        End If

    End Sub

    ''' <summary>
    ''' Manual upload needs no disclaimer and is stored straight away.
    ''' </summary>
    Private Sub ManualToolStripMenuItem_Click(ByVal sender As System.Object, e As System.EventArgs) Handles ManualUploadDBToolStripMenuItem.Click

        AutoUploadDBToolStripMenuItem.Checked = False
        ManualUploadDBToolStripMenuItem.Checked = True

        SetAutoUpload(False)

    End Sub

    Private Enum AlgMemReportType As Integer
        AlgOK = 0
        AlgMemCorrupt = 1
        AlgMemNoContact = 2
    End Enum

    Private Delegate Sub DelegateProgrammingCompleted()
    ''' <summary>
    ''' Parameterless signatures fit the Invoke calls above, which pass no arguments to the
    ''' UI-thread methods.
    ''' </summary>
    Private Delegate Sub DelegateUpdateProgressBar()
    Private Delegate Sub DelegateUploadChargeEvent(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Enum IconSelection As Integer
        CheckIt = 0
        HardStop = 1
        Connection = 2
        NoConnection = 3
        HourGlass = 4
    End Enum

    ''' <summary>
    ''' Handlers receive one LightActionSelection for each of four lights, in the order 100 percent,
    ''' 80 percent, AC and fault.
    ''' </summary>
    Public Delegate Sub NewChargerStatusValuesEventHandler(ByVal actionPerc100 As TorvaNo.Communications.QuiqCharger.LightActionSelection, ByVal actionPerc80 As TorvaNo.Communications.QuiqCharger.LightActionSelection, ByVal actionAC As TorvaNo.Communications.QuiqCharger.LightActionSelection, ByVal actionFault As TorvaNo.Communications.QuiqCharger.LightActionSelection)

End Class
