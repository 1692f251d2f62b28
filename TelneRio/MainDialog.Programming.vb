Imports TorvaNo
Imports TorvaNo.Communications
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.IO

Partial Public Class MainDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The headings turn orange in every case except one: bActive is True and the status shows an
    ''' algorithm state past Init, in which case the colours are left as they are. With bActive
    ''' False the status argument is ignored, so the call from UpdateActiveCharge's else branch
    ''' always recolours.
    ''' </summary>
    Private Sub SetChargeGroupHeadingsActive(ByVal bActive As Boolean, Optional ByVal status As ChargerStatus = Nothing)
        If bActive Then
            If Not IsNothing(status) Then
                If status.nAlgState > ChargerStatus.AlgorithmState.Init Then
                    Return
                End If
            End If
        End If
        ActiveChargeChargeTabContain.ForeColor = Color.Orange
        gbChgStatus.ForeColor = Color.Orange
    End Sub

    ' Changes the main dlg way that active charge is 
    ' going to look
    Private Function UpdateActiveCharge(ByVal status As ChargerStatus) As Boolean
        ' Returns True only when the status carries a valid active charge, after enabling the
        ' active-charge charts, showing the panel and writing both the charge values and the
        ' charge state to the screen.
        If status.bValidActiveCharge Then
            SetEnActiveChgCharts(True)
            ActiveChargeChargeTabContain.Visible = True

            SetChargeGroupHeadingsActive(True, status)
            ScreenWriteActiveCharge(status)
            ScreenWriteChargeState(status)

            Return True
        Else
            ' The panels are hidden and the version warning shown only when the charger is Idle;
            ' in any other connection state they keep their current visibility. The headings are
            ' recoloured in both cases.
            If status.ChargerState = ChargerStatus.ChargerConnect.Idle Then
                gbChgStatus.Visible = False
                ActiveChargeChargeTabContain.Visible = False
                lblViewWarning.Text = "The Active Charge page is blank because the charger needs to have software version 3 or higher."
            End If
            SetChargeGroupHeadingsActive(False)

            Return False
        End If
    End Function

    ' Sets the file list box in the alg/software programming dialog
    Private Function GetFileList(ByVal path As String) As Boolean
        ' Scans one folder for *.enc files and sorts them by content into software or algorithm
        ' files, then refreshes both list boxes. The folder is also stored in algPath, which
        ' picRight_Click later joins with the selected file names to open the files it uploads.
        Dim algList As New List(Of String)
        Dim softwareList As New List(Of String)

        Dim bUpdated As Boolean = False

        ' algPath keeps the trimmed text, but the untrimmed path is what Directory.Exists and
        ' GetFiles use below.
        algPath = path.Trim

        ' check for root directories.
        If path.Length = 2 AndAlso path(1) = ":"c Then
            ' is it a root directory
            ' then just add the slash
            path += "\"
            ' A bare drive such as "C:" becomes "C:\" in both variables, so the scan looks at the
            ' drive root rather than a drive-relative path.
            algPath = path
        ElseIf (algPath.Length > 3) Then
            ' Longer paths lose trailing backslashes, so "D:\algs\" becomes "D:\algs". A
            ' three-character root such as "C:\" is left alone because trimming it would leave the
            ' bare drive.
            algPath = algPath.TrimEnd("\"c)
        End If

        ' A missing folder leaves both lists empty, and the updates below then clear both list
        ' boxes.
        If (Directory.Exists(path)) Then
            ' try to parse the directory
            Dim files As String() = Directory.GetFiles(path, "*.enc")
            Dim file As String

            For Each file In files
                Dim strFileName As String = IO.Path.GetFileName(file)

                Dim fi As New EncFile

                ' The full name is rebuilt with exactly one separator, so a folder given with or
                ' without a trailing backslash opens the same file. Files that ReadENC rejects are
                ' skipped without any message.
                If fi.ReadENC(path.TrimEnd("\"c) + "\" + strFileName) Then

                    ' A file with any software rows counts as software even if it also holds
                    ' algorithms. Only files with no software and at least one algorithm go to the
                    ' algorithm list, and files with neither are dropped.
                    If fi.Software.Count > 0 Then
                        softwareList.Add(strFileName)
                    ElseIf fi.Algorithm.Count > 0 Then
                        algList.Add(strFileName)
                    End If

                End If
            Next

        End If

        ' Or, unlike OrElse, evaluates both calls, so the algorithm box is refreshed even when the
        ' software box already changed. The result is True if either box was rewritten.
        bUpdated = UpdateFileList(softwareList, lstSoftware) Or UpdateAlgFileList(algList, lstAlgorithm)

        ' for now lets make the selection have to be 1
        ' until this can be handled better by the inteface.
        If (lstCharger.Items.Count > 0) Then
            ' picRight_Click uploads every entry in lstAlgorithm.SelectedItems, so this switch
            ' decides whether a batch of algorithms can be uploaded at once. A batch is possible
            ' only while the charger list is empty.
            lstAlgorithm.SelectionMode = SelectionMode.One
        Else
            lstAlgorithm.SelectionMode = SelectionMode.MultiExtended
        End If

        Return bUpdated
    End Function

    ''' <summary>
    ''' Compares by position, so the same names in a different order also count as a change. For
    ''' example, a list of ["a.enc","b.enc"] against a box holding ["b.enc","a.enc"] causes a full
    ''' rewrite. Returns whether the box was rewritten.
    ''' </summary>
    Private Function UpdateFileList(ByVal fileList As List(Of String), ByRef listBox As ListBox) As Boolean
        Dim bUpdated As Boolean = False

        ' A count mismatch, including an empty list against a filled box, forces a rewrite without
        ' checking the items.
        If fileList.Count = listBox.Items.Count Then
            ' the counts match lets check them all
            Dim iter As Integer

            For iter = 0 To fileList.Count - 1
                If fileList(iter) <> CStr(listBox.Items(iter)) Then
                    bUpdated = True
                    Exit For
                End If
            Next
        Else
            bUpdated = True
        End If

        ' The box is only touched when something differs, so an unchanged folder keeps the user's
        ' current selection.
        If bUpdated Then
            ' resort and rewrite the entire list box
            listBox.Items.Clear()

            For Each file As String In fileList
                listBox.Items.Add(file)
            Next

        End If

        Return bUpdated
    End Function

    ''' <summary>
    ''' Unlike UpdateFileList, this checks membership rather than position. For example, a list of
    ''' ["b","a"] against a box holding ["a","b"] is not treated as changed. Returns whether the box
    ''' was rewritten.
    ''' </summary>
    Private Function UpdateAlgFileList(ByVal fileList As List(Of String), ByRef algBox As AlgListBox) As Boolean
        Dim bUpdated As Boolean = False

        If fileList.Count = algBox.Items.Count Then
            ' the counts match lets check them all
            Dim iterList As Integer

            ' Each file name is searched for anywhere in the box; the first name that cannot be
            ' found marks the box as changed and ends the search.
            For iterList = 0 To fileList.Count - 1
                Dim bFound As Boolean = False

                For iterBox As Integer = 0 To algBox.Items.Count - 1
                    If fileList(iterList) = CStr(algBox.Items(iterBox)) Then
                        bFound = True
                        Exit For
                    End If
                Next

                If Not bFound Then
                    ' this one doesn't match
                    bUpdated = True
                    Exit For
                End If
            Next
        Else
            bUpdated = True
        End If

        If bUpdated Then
            ' resort and rewrite the entire list box
            algBox.Items.Clear()

            For Each item As String In fileList
                algBox.Items.Add(item)
            Next

        End If

        ' The box is re-sorted on every call, whether or not it was rewritten, so its order need
        ' not follow the file order. This is why the check above tests membership and not
        ' position.
        algBox.DoSort()

        Return bUpdated
    End Function

    ''' <summary>
    ''' Sets the picture's enabled state and image together, so a picture used as a button also
    ''' looks disabled. EnablePictureButton does the reverse.
    ''' </summary>
    Private Sub DisablePictureButton(ByRef picturebox As PictureBox, ByRef image As Image)
        picturebox.Enabled = False
        picturebox.Image = image
    End Sub

    Private Sub EnablePictureButton(ByRef picturebox As PictureBox, ByRef image As Image)
        picturebox.Enabled = True
        picturebox.Image = image
    End Sub

    ''' <summary>
    ''' The folder dialog opens at the folder currently typed in txtFolder.
    ''' </summary>
    Private Sub butBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dlg As New FolderBrowserDialog

        ' Open a file picker to get the user selection
        dlg.ShowNewFolderButton = False
        dlg.Description = "Please select the folder that contains the algorithm files (*.enc)"
        dlg.SelectedPath = txtFolder.Text

        If dlg.ShowDialog() = DialogResult.OK Then
            ' save it to the config file
            txtFolder.Text = dlg.SelectedPath
            ' Puts the caret near the end of the text and scrolls to it, so the tail of a long
            ' path stays visible in the box.
            txtFolder.Select(txtFolder.TextLength - 1, 0)
            txtFolder.ScrollToCaret()

            ' Setting Text above already raised txtFolder_TextChanged, which scans the folder;
            ' this call scans it again. It is the only scan when the chosen folder equals the
            ' current text.
            GetFileList(txtFolder.Text)
        End If
    End Sub

    ''' <summary>
    ''' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
    ''' explicitly.
    ''' </summary>
    Private Sub picTorvaNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picTorvaNo.Click
        Dim dlg As New AboutDlg
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

    Private Sub frmProgram_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' The binary log is ended only if it was ever created. The three background apps are then
        ' asked to cancel in turn, each with a two-second TimeSpan.
        If Not IsNothing(m_binLog) Then m_binLog.EndLogging()
        ' Also shuts down any threads that are open.
        statusApp.CancelAsync(New TimeSpan(0, 0, 2))
        programmerApp.CancelAsync(New TimeSpan(0, 0, 2))
        deltaQDBApp.CancelAsync(New TimeSpan(0, 0, 2))
    End Sub


    ' Initialize the icons that we will be using in this 
    ' session
    Private Sub InitIcons()
        ' The images have no keys, so each is reached by its position: 0 check mark, 1 hard stop,
        ' 2 connection, 3 communication error, 4 hour glass. Reordering these Add calls changes
        ' which icon each index shows.
        m_iconList = New ImageList
        ' Initialize the icon types
        m_iconList.ImageSize = New Size(64, 64)
        ' Initialize the alarm list
        m_iconList.Images.Add(My.Resources.Check_mark_01)
        m_iconList.Images.Add(My.Resources.Hard_stop_01)
        m_iconList.Images.Add(My.Resources.conn)
        m_iconList.Images.Add(My.Resources.Communication_error_011)
        m_iconList.Images.Add(My.Resources.Hour_glass_01)
        m_iconList.TransparentColor = Color.FromArgb(255, 0, 255)

        ' The logo list sets no ImageSize, so it uses the ImageList default of 16 by 16. Index 0
        ' is the RenviFen logo and index 1 is the yellow Q logo.
        m_logoList = New ImageList
        m_logoList.Images.Add(My.Resources.RenviFen_logo)
        m_logoList.Images.Add(My.Resources.Q_logo_yellow)
        m_logoList.TransparentColor = Color.FromArgb(255, 0, 255)
    End Sub


    ''' <summary>
    ''' Builds the form's runtime state in a fixed order. First the charts and icons, then the first
    ''' status paint and the status timer, then the status worker, the programmer, and the event
    ''' grids bound to m_db. After that come the role-based trimming of menus and tabs, auto
    ''' download and upload, and the DeltaQ database app.
    ''' </summary>
    Private Sub frmProgram_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

        lbDownload.Text = ""
        lbDownInfo.Text = ""

        Dim lstr As New LangString
        lstr.Init()

        ' Now let us get the charts ready to be used.
        InitCharts()

        ' Now initialize the Icon List to be used all over the form.
        InitIcons()

        cbSeparate.CheckState = CheckState.Checked

        ' Make the bAllEventsView grid not visible off the bat.
        gridAllView.Visible = False

        UpdateStatus(lastStatus)

        ' Set the timer to start 
        timerStatus.Start()

        ' statusApp starts polling the charger here. Every programming path in this file calls
        ' statusApp.StopWork before handing work to programmerApp.
        statusApp = New ChargerStatusApp
        statusApp.Charger = charger
        statusApp.StartWork()

        ' programmerApp is only created and bound to the charger; it gets work later from the
        ' click handlers.
        programmerApp = New ProgrammerApp
        programmerApp.Charger = charger

        ' The label and from/to fields must be assigned before Init is called. gridAllView and
        ' gridProgView get no such fields.
        Me.gridChargeView.numlabel = lbChargeRecordNum
        Me.gridChargeView.fromField = chargeEventFromField
        Me.gridChargeView.toField = chargeEventToField
        Me.gridChargeView.Init(m_db, charger)

        Me.gridSystemView.numlabel = lbSystemEventNum
        Me.gridSystemView.fromField = systemEventFromField
        Me.gridSystemView.toField = systemEventToField
        Me.gridSystemView.Init(m_db, charger)

        gridAllView.Init(m_db, charger)
        gridProgView.Init(m_db, charger)

        ' ConfigureInit hides menu items and tabs by operator type; the tab and menu removals
        ' below add to that.
        ConfigureInit(PassEncryption.OperatorType)

        ResetTopChargeEventNumbers()

        ' Only Developer mode keeps the Active Charge tab and, further down, the DeltaQ database
        ' fetch menu item.
        If PassEncryption.OperatorType <> PassEncryption.StartupMode.Developer Then
            tabContain.Controls.Remove(tpActiveCharge)
        End If

        SetupAutoDownload()
        SetupAutoUpload()

        deltaQDBApp = New DeltaQDBApp
        deltaQDBApp.Initialize(m_db)

        If PassEncryption.OperatorType <> PassEncryption.StartupMode.Developer Then
            DBOnlineToolStripMenuItem.DropDownItems.Remove(GetFromDeltaQDBToolStripMenuItem)
        End If

        ' User mode shows tpChargeEventsUser in place of tpChargeEvents; every other mode keeps
        ' tpChargeEvents and drops the user variant.
        If PassEncryption.OperatorType <> PassEncryption.StartupMode.User Then
            tabContain.Controls.Remove(tpChargeEventsUser)
        Else
            tabContain.Controls.Remove(tpChargeEvents)
        End If
    End Sub

    ''' <summary>
    ''' The If blocks are independent. User hits the first two blocks, Technician hits the second
    ''' and third, and Developer hits only the last one. The COM port item is hidden in every mode.
    ''' </summary>
    Private Sub ConfigureInit(ByVal startupMode As PassEncryption.StartupMode)

        SetCOMPortToolStripMenuItem.Visible = False

        If startupMode = PassEncryption.StartupMode.User Then
            ' we will remove the charts
            chartAmps.Visible = False
            chartVolts.Visible = False

            ClearToolStripMenuItem.Visible = False
            ClearChargerRecordsToolStripMenuItem.Visible = False
            ClearAllToolStripMenuItem.Visible = False
            OpenToolStripMenuItem.Visible = False
            ExportToolStripMenuItem.Visible = False
            SaveAsCSVToolStripMenuItem.Visible = False
            DownloadToolStripMenuItem.Visible = False
            ClearChargeEventsToolStrip.Visible = False

            NewBatteryToolStripMenuItem.Visible = False
            CommandToolStripMenuItem.Visible = False
        End If

        ' tpProgEvents is removed here for User and Technician and again in the Developer block,
        ' so none of these three modes shows it.
        If startupMode = PassEncryption.StartupMode.User OrElse startupMode = PassEncryption.StartupMode.Technician Then
            ' these categories should just disappear
            lblDebugInfo.Visible = False
            lblStackRemaining.Visible = False
            lblHardwareVer.Visible = False

            tabContain.TabPages.Remove(tpProgEvents)

            ClearSystemEventsToolStrip.Visible = False

            StepChargingToolStripMenuItem.Visible = False
            ClearChargeEventsToolStrip.Visible = False
            DownloadToolStripMenuItem.Visible = False
            ReferenceVoltageDisplayToolStripMenuItem.Visible = False

            FilteredVoltageToolStripMenuItem.Visible = False
            TemperatureCompensatedToolStripMenuItem.Visible = False
        End If

        ' Technician keeps the User and Technician restrictions above and also loses the
        ' new-battery and command items.
        If startupMode = PassEncryption.StartupMode.Technician Then
            NewBatteryToolStripMenuItem.Visible = False
            CommandToolStripMenuItem.Visible = False
        End If

        ' Developer explicitly shows Command and Download. It still hides New Battery, which User
        ' and Technician also lose.
        If startupMode = PassEncryption.StartupMode.Developer Then
            CommandToolStripMenuItem.Visible = True
            DownloadToolStripMenuItem.Visible = True
            NewBatteryToolStripMenuItem.Visible = False

            tabContain.TabPages.Remove(tpProgEvents)
        End If
    End Sub

    ''' <summary>
    ''' MouseDown and MouseUp swap in the images held by picLeftDown and picLeftUp to give a pressed
    ''' look. picRight and picUp below use the same pattern.
    ''' </summary>
    Private Sub picLeft_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picLeft.MouseDown
        picLeft.Image = picLeftDown.Image
    End Sub

    Private Sub picLeft_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picLeft.MouseUp
        picLeft.Image = picLeftUp.Image
    End Sub

    Private Sub picRight_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picRight.MouseDown
        picRight.Image = picRightDown.Image
    End Sub

    Private Sub picRight_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picRight.MouseUp
        picRight.Image = picRightUp.Image
    End Sub

    ''' <summary>
    ''' Uploads either one software file or the selected algorithm files from the computer lists to
    ''' the charger. The button is disabled before anything else, and no path in this method enables
    ''' it again.
    ''' </summary>
    Private Sub picRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        picRight.Enabled = False

        ' Only NoConnection, Boot and Idle are handled; in any other state the click does nothing
        ' apart from leaving the button disabled.
        Select Case lastStatus.ChargerState
            Case ChargerStatus.ChargerConnect.NoConnection
                MsgBox("Could not read from QuiQ charger.  Please ensure that the" + vbCrLf + _
                       "QuiQ USB Interface Module driver was installed correctly," + vbCrLf + _
                       "and that the charger is plugged in.", _
                       MsgBoxStyle.Exclamation)
            Case ChargerStatus.ChargerConnect.Boot, ChargerStatus.ChargerConnect.Idle

                Me.Cursor = Cursors.WaitCursor

                ' A software selection wins over an algorithm selection. The Enter handlers below
                ' clear the other lists, so normally only one list has a selection.
                If lstSoftware.SelectedItem IsNot Nothing Then
                    ' Read the file that we need to program, and init our update arrays
                    Dim file As New EncFile
                    ' algPath comes from the last GetFileList call, so the file is read from the
                    ' folder that was scanned, not from whatever txtFolder holds now.
                    If file.ReadENC(algPath + "\" + CStr(lstSoftware.SelectedItem)) Then
                        ' Status polling is stopped before programming starts and is not restarted
                        ' in this method.
                        statusApp.StopWork()
                        programmerApp.ProgramEncFileAsync(file)
                    Else
                        Me.Cursor = Cursors.Default
                        MsgBox("Could not read " + CStr(lstSoftware.SelectedItem) + ".", MsgBoxStyle.Exclamation)
                    End If
                ElseIf lstAlgorithm.SelectedItem IsNot Nothing Then
                    ' have to make sure that the software is valid
                    ' otherwise nothing will save correctly.
                    If Not lastStatus.Software.IsValid() Then
                        ' Algorithm uploads are refused while the charger's software is not valid,
                        ' before any file is read.
                        Me.Cursor = Cursors.Default
                        MsgBox("The charger requires valid software before algorithms can be loaded.", MsgBoxStyle.Exclamation)
                        Return
                    End If

                    ' Every selected algorithm is uploaded, not just SelectedItem, so a
                    ' multi-select box yields a batch.
                    Dim strUploadList As New List(Of String)
                    For Each strAlg As String In lstAlgorithm.SelectedItems
                        strUploadList.Add(algPath + "\" + strAlg)
                    Next

                    ' Every selected file is read in full here, before the slot count is checked.
                    Dim bComposites As Boolean = AnyComposites(strUploadList)

                    ' If MAX_CHARGER_SLOTS is N, selecting N+1 files shows this message and
                    ' uploads nothing. Selecting exactly N files passes.
                    If strUploadList.Count > MAX_CHARGER_SLOTS Then
                        Dim strMsg As String = "A maximum of " + MAX_CHARGER_SLOTS.ToString() + " algorithm 'slots' are available on the charger (the 'Algorithms Present:' list)." + vbCrLf
                        strMsg += "Please deselect some algorithms in the upload list ('Battery Charge Algorithms:') and try again."
                        MsgBox(strMsg, MsgBoxStyle.Exclamation, "Too Many Algorithms to Upload")
                        Me.Cursor = Cursors.Default
                        strUploadList.Clear()
                    Else

                        Dim bContinue As Boolean = False

                        ' These fields are reset on every upload attempt, so a default chosen for
                        ' an earlier upload does not carry over. nSetDefAlgIdAsync is written only
                        ' when DoSetDefaultAlg becomes True.
                        strAlgUploadDef = ""
                        DoSetDefaultAlg = False

                        ' Ok, let us assume that it is an algorithm that we are going to try and load.  We need to see if any algorithm is yet
                        ' selected on the charger.  If not, we will need to ask what one we would like selected by default.
                        Dim ctrlAlgStatus As AlgorithmSlot = lastStatus.AlgorithmList.Selected

                        ' When any file is large enough to count as composite, the
                        ' default-algorithm prompt is skipped and the upload goes ahead.
                        If bComposites Then
                            ' do not promt for a default algorithm in this case
                            bContinue = True
                        Else
                            ' The prompt is needed when the charger has no valid, selected
                            ' algorithm, or when its slot list is empty. Or evaluates both sides
                            ' here.
                            If (ctrlAlgStatus.IsValid = False AndAlso ctrlAlgStatus.Selected = False) Or lstCharger.Items.Count < 1 Then
                                Dim dlgSelAlg As New frmSetDefaultAlg(lstAlgorithm, True)
                                ' When the dialog is set to be ignored during upload, the upload
                                ' proceeds without choosing a default.
                                If Not dlgSelAlg.IsIgnoreDuringUpload Then
                                    If dlgSelAlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                        bContinue = True
                                        strAlgUploadDef = dlgSelAlg.SelectedAlgorithm
                                        Dim file As New EncFile
                                        ' The default ID comes from the first Algorithm row of the
                                        ' chosen file. If that file cannot be read, bContinue is
                                        ' already True, so the upload still runs without setting a
                                        ' default.
                                        If file.ReadENC(algPath + "\" + strAlgUploadDef) Then
                                            Dim algRow As EncFile.AlgorithmRow = file.Algorithm.Item(0)
                                            nSetDefAlgIdAsync = algRow.algId
                                            DoSetDefaultAlg = True
                                        End If
                                    End If
                                Else
                                    bContinue = True
                                End If
                            Else
                                ' this is if the default algorithm was selected and the ctrlAlgStatus.IsValid is true
                                bContinue = True
                            End If
                        End If

                        ' Cancelling the default dialog ends up here: the cursor is restored and
                        ' nothing is uploaded.
                        If Not bContinue Then
                            Me.Cursor = Cursors.Default
                            strUploadList.Clear()
                        Else

                            ' The whole list is read again as one EncFileList; the outcome of
                            ' ReadENCs is not checked before programming.
                            Dim encFiles As New EncFileList
                            encFiles.ReadENCs(strUploadList)

                            statusApp.StopWork()
                            programmerApp.ProgramEncFileAsync(encFiles)

                        End If
                    End If
                Else
                    MsgBox("Please highlight charger software or an algorithm in your Computer.", MsgBoxStyle.Exclamation)
                    Me.Cursor = Cursors.Default
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Decides composites by file size alone: the first file longer than MAX_SIZE_SINGLE_ALG bytes
    ''' returns True, and an empty list returns False. The loop variable algPath is local and hides
    ''' the form's algPath field inside this function.
    ''' </summary>
    Private Function AnyComposites(ByRef algList As List(Of String)) As Boolean
        For Each algPath As String In algList
            Dim fileBytes() As Byte = File.ReadAllBytes(algPath)
            ' Files are read whole just to get their length; a file that cannot be read throws out
            ' to the caller.
            If fileBytes.Length > MAX_SIZE_SINGLE_ALG Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Deletes the selected charger slots. If the current default slot is among them, it first asks
    ''' whether to delete everything or which slot should become the new default.
    ''' </summary>
    Private Sub picLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picLeft.Click
        picLeft.Enabled = False
        ' If there is only one row selected then we will pop up a message box to make the person confirm what they want
        ' to do
        Dim bProceed As Boolean
        Dim bSettingDefault As Boolean

        ' Only Idle is handled; every other connection state reaches Case Else and throws.
        Select Case lastStatus.ChargerState
            Case ChargerStatus.ChargerConnect.Idle
                If lstCharger.SelectedItem IsNot Nothing Then
                    Me.Cursor = Cursors.WaitCursor

                    Dim delAlgSlots As New AlgorithmSlotList
                    bProceed = True
                    bSettingDefault = False

                    Dim strNewDefAlg As String = ""
                    ' Each selected item is matched to slots by comparing it with
                    ' AlgorithmSlot.ToString(), and every matching slot is queued for deletion.
                    For Each item As String In lstCharger.SelectedItems
                        For Each alg As AlgorithmSlot In lastStatus.AlgorithmList

                            If item = alg.ToString() Then
                                ' Only the item whose text equals the current default slot's text
                                ' can open one of the dialogs below.
                                Dim ctrlAlgStatus As AlgorithmSlot = lastStatus.AlgorithmList.Selected

                                ' we have to have a different message box for deleting the one 
                                ' and only algorithm.
                                If lstCharger.SelectedItems.Count = lstCharger.Items.Count AndAlso lstCharger.SelectedItems.Count > 0 AndAlso _
                                   ctrlAlgStatus.IsValid AndAlso ctrlAlgStatus.Selected AndAlso ctrlAlgStatus.ToString = item AndAlso _
                                   lstCharger.SelectedItems.Count > 0 Then

                                    ' this means that this thing was selected to be set as default.  Let us display a message 
                                    Dim dlg As New frmDeleteAllAlg
                                    ' When the dialog is ignored, bProceed keeps its earlier
                                    ' value, which starts as True.
                                    If Not dlg.IsIgnore Then
                                        If dlg.ShowDialog() = Windows.Forms.DialogResult.Yes Then
                                            bProceed = True
                                        Else
                                            bProceed = False
                                        End If
                                    End If
                                ElseIf ctrlAlgStatus.IsValid AndAlso ctrlAlgStatus.Selected AndAlso ctrlAlgStatus.ToString = item AndAlso lstCharger.SelectedItems.Count > 0 Then

                                    ' this means that this thing was selected to be set as default.  Let us display a message 
                                    Dim dlg As New frmSetDefaultAlg(lstCharger, False)
                                    ' When this dialog is ignored, no new default is chosen and
                                    ' the deletion proceeds.
                                    If Not dlg.IsIgnoreForDefDel Then
                                        If dlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                                            bProceed = False
                                        Else
                                            bSettingDefault = True
                                            bProceed = True
                                            strNewDefAlg = dlg.SelectedAlgorithm
                                        End If
                                    End If
                                End If

                                ' Matched slots are queued whatever the dialog answered; a refusal
                                ' clears the whole queue below instead.
                                delAlgSlots.Add(alg)
                            End If
                        Next
                    Next

                    ' A refusal in either dialog cancels the whole deletion, not just the default
                    ' slot.
                    If Not bProceed Then
                        Me.Cursor = Cursors.Default
                        delAlgSlots.Clear()
                    Else
                        statusApp.StopWork()
                        ' The default is set right after RemoveAlgorithmsAsync returns; nothing in
                        ' this method waits for the removal to finish.
                        programmerApp.RemoveAlgorithmsAsync(delAlgSlots)

                        ' Now we need to see if a default selection is set that we need to update
                        If bSettingDefault Then
                            Dim nNewSel As Integer
                            For nNewSel = 0 To lstCharger.Items.Count - 1
                                Dim sItem As String = CStr(lstCharger.Items(nNewSel))
                                If sItem = strNewDefAlg Then
                                    ' this is the item to select
                                    Dim slot As Integer = CInt(sItem.Substring(5, sItem.IndexOf("-v") - 5))
                                    ' ProgrammingResult.None means success; any other value shows
                                    ' an error and stops the search.
                                    Dim pr As ProgrammingResult = charger.SetDefaultAlgorithm(slot)
                                    If pr <> ProgrammingResult.None Then
                                        MsgBox("Error setting new default algorithm selection.", MsgBoxStyle.Exclamation)
                                        Exit For
                                    Else
                                        ' The system event is written only when low memory is
                                        ' valid and the charger software's major version is 3 or
                                        ' more. The CType calls throw if the protocol is not a
                                        ' ModbusProtocol or the charger is not a QuiqCharger.
                                        If CType(charger.Protocol, ModbusProtocol).IsLowMemoryValid(charger.Slave) AndAlso charger.Software.Major >= 3 Then
                                            Dim strLowCase As String = strNewDefAlg.ToLower()
                                            Dim nAlgSet As Integer = CInt(strLowCase.Substring(5, strLowCase.IndexOf("-v") - 5))
                                            ' For "abcde12-v4.7" this takes the last 5 characters,
                                            ' "-v4.7". The split gives "-v4" and "7", and dropping
                                            ' two characters leaves a major of 4 with a minor of
                                            ' 7. Parts after a second dot are ignored.
                                            Dim strNum As String = Strings.Right(strLowCase, strLowCase.Length - strLowCase.IndexOf("-v"))
                                            Dim vAlgVer As String() = Split(strNum, ".")
                                            Dim strMajor As String = Strings.Right(vAlgVer(0), vAlgVer(0).Length - 2)
                                            Dim major As Integer = Convert.ToInt32(strMajor)
                                            Dim minor As Integer = Convert.ToInt32(vAlgVer(1))
                                            Dim dt As DateTime = DateTime.Now
                                            ' The event carries the current time and the last
                                            ' system and charge event numbers from lastStatus, so
                                            ' it follows on from the charger's existing event log.
                                            pr = CType(charger, QuiqCharger).SetAlgSystemEvent(dt, lastStatus.nLastSystemEvent, lastStatus.nLastChargeEvent, nAlgSet, major, minor)
                                            If pr <> ProgrammingResult.None Then
                                                MsgBox("Error writing system event for algorithm setting.", MsgBoxStyle.Exclamation)
                                            End If
                                        End If
                                        ' The search stops after the first matching item, whether
                                        ' or not the event was written.
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If
                Else
                    MsgBox("Please highlight an algorithm from the Charger to delete.", MsgBoxStyle.Exclamation)
                End If
            Case Else
                ' States other than Idle raise an exception instead of showing a message.
                Throw New Exception("Unexpected Charger State")
        End Select
    End Sub

    Private Sub picUp_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picUp.MouseDown
        picUp.Image = picUpDown.Image
    End Sub

    Private Sub picUp_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picUp.MouseUp
        picUp.Image = picUpUp.Image
    End Sub

    ''' <summary>
    ''' Entering any one of the three lists clears the selection in the other two. This is what lets
    ''' picRight_Click choose between a software and an algorithm upload by which list has a
    ''' SelectedItem.
    ''' </summary>
    Private Sub lstSoftware_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSoftware.Enter
        ' removes any highlights of charger slot if this one gets selected
        lstAlgorithm.SelectedItem = Nothing
        lstCharger.SelectedItem = Nothing
    End Sub

    Private Sub lstAlgorithm_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAlgorithm.Enter
        ' removes any highlights of charger slot if this one gets selected
        lstSoftware.SelectedItem = Nothing
        lstCharger.SelectedItem = Nothing
    End Sub

    Private Sub lstCharger_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCharger.Enter
        ' removes any highlights of charger slot if this one gets selected
        lstAlgorithm.SelectedItem = Nothing
        lstSoftware.SelectedItem = Nothing
    End Sub


    ''' <summary>
    ''' Every edit rescans, so typing a path character by character scans each partial path; a
    ''' partial path that does not exist clears both lists.
    ''' </summary>
    Private Sub txtFolder_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFolder.TextChanged
        GetFileList(txtFolder.Text)
    End Sub

    ''' <summary>
    ''' Text without "-v" makes IndexOf return -1, so Substring gets a length of -6 and throws. That
    ''' failure, and any other here, is caught and only written to Trace.
    ''' </summary>
    Private Sub UpdateSelAlgInfo()
        Try
            If lstCharger.SelectedItem IsNot Nothing Then
                Dim strSelAlg As String = CStr(lstCharger.SelectedItem).ToLower()
                Dim nSel As Integer = CInt(strSelAlg.Substring(5, strSelAlg.IndexOf("-v") - 5))
                Dim AlgIdent As AlgoIdent = AlgoIdent.GetSingleton
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The status is repainted from the last known status, without a new read from the charger.
    ''' </summary>
    Private Sub lstCharger_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCharger.SelectedIndexChanged
        UpdateSelAlgInfo()

        ' added to change the selection and verify the default
        UpdateStatus(lastStatus)
    End Sub

    ' Sets the algorithm from the charger list as the selected one 
    Private Sub picUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picUp.Click
        ' Sets the selected charger slot as the default, records a system event when the charger
        ' supports it, then waits and asks programmerApp for the events.
        If lstCharger.SelectedItem IsNot Nothing Then
            Dim strSelAlg As String = CStr(lstCharger.SelectedItem).ToLower()
            ' The slot and version are parsed here, before the Try, in the same way as in
            ' picLeft_Click. A malformed item throws from here, and only the code inside the Try
            ' is covered by the Catch.
            Dim nSel As Integer = CInt(strSelAlg.Substring(5, strSelAlg.IndexOf("-v") - 5))
            Dim strNum As String = Strings.Right(strSelAlg, strSelAlg.Length - strSelAlg.IndexOf("-v"))
            Dim vAlgVer As String() = Split(strNum, ".")
            Dim strMajor As String = Strings.Right(vAlgVer(0), vAlgVer(0).Length - 2)
            Try
                Dim major As Integer = Convert.ToInt32(strMajor)
                Dim minor As Integer = Convert.ToInt32(vAlgVer(1))
                Dim pr As ProgrammingResult
                Me.Cursor = Cursors.WaitCursor
                ' A result of ProgrammingResult.None means success; any other value skips the
                ' system event and shows a message.
                pr = charger.SetDefaultAlgorithm(nSel)
                If pr <> ProgrammingResult.None Then
                    MsgBox("Error setting algorithm selection.  Please try again.", MsgBoxStyle.Exclamation)
                Else
                    ' The same capability check as in picLeft_Click gates the system event: low
                    ' memory must be valid and the software major version must be 3 or more.
                    If CType(charger.Protocol, ModbusProtocol).IsLowMemoryValid(charger.Slave) AndAlso charger.Software.Major >= 3 Then
                        Dim dt As DateTime = DateTime.Now
                        pr = CType(charger, QuiqCharger).SetAlgSystemEvent(dt, lastStatus.nLastSystemEvent, lastStatus.nLastChargeEvent, nSel, major, minor)
                        If pr <> ProgrammingResult.None Then
                            MsgBox("Error writing system event for algorithm setting.", MsgBoxStyle.Exclamation)
                        End If
                    End If
                End If
                ' This wait runs even after a failed selection. Thread.Sleep blocks the UI thread
                ' for REFRESH_INTERVAL milliseconds, and then status polling is stopped before the
                ' events are requested.
                Me.Cursor = Cursors.WaitCursor
                Thread.Sleep(REFRESH_INTERVAL)
                statusApp.StopWork()
                programmerApp.GetEvents()
                Me.Cursor = Cursors.Default
            Catch ex As Exception
                Trace.WriteLine(ex.Message)
                MsgBox("Error setting algorithm selection.  Please try again.", MsgBoxStyle.Exclamation)
            Finally
                ' The cursor is restored on every path, including after an exception.
                Me.Cursor = Cursors.Default
            End Try
        Else
            MsgBox("Please highlight an algorithm from the charger to set as default," + vbCrLf + _
                   "and try again.", MsgBoxStyle.Information)
        End If

    End Sub

End Class
