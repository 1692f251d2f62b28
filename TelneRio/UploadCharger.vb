Option Explicit On
Option Strict On


'''' <summary>
'''' Take the data in particular database and upload it to the desired serial number charger.
'''' </summary>
''''
<CLSCompliant(False)> _
Partial Public Class UploadCharger

#Region "Structures and Variables"
    ''' <summary>
    ''' Defines a pair of values.
    ''' </summary>
    ''' <remarks>
    ''' The value that is least is sorted regardless of the index number.
    ''' </remarks>
    Private Structure IndexPair
        Implements IComparer(Of IndexPair)
        Implements IComparable(Of IndexPair)

        ''' <summary>
        ''' Position of the event in the list being sorted, used afterwards to pick the event back
        ''' out.
        ''' </summary>
        Public nIdx As Integer          ' index used to associate items
        Public nValue As Integer        ' value of each itemized element within idx
        Public Sub New(ByVal ni As Integer, ByVal nv As Integer)
            Me.nIdx = ni
            Me.nValue = nv
        End Sub
        Public Function Compare(ByVal x As IndexPair, ByVal y As IndexPair) As Integer Implements System.Collections.Generic.IComparer(Of IndexPair).Compare
            Return RetCompare(x, y)
        End Function

        Public Function CompareTo(ByVal other As IndexPair) As Integer Implements System.IComparable(Of IndexPair).CompareTo
            Return RetCompare(Me, other)
        End Function
        ''' <summary>
        ''' Pairs order by nValue, with ties broken by nIdx. Equal event numbers therefore keep
        ''' their original relative order, even though List.Sort on its own does not preserve it.
        ''' </summary>
        Private Function RetCompare(ByVal x As IndexPair, ByVal y As IndexPair) As Integer
            Dim iRet As Integer = x.nValue.CompareTo(y.nValue)

            If iRet = 0 Then
                iRet = x.nIdx.CompareTo(y.nIdx)
            End If
            Return iRet
        End Function
    End Structure

    Public Structure OrderedEventList

        ''' <summary>
        ''' Set when any 0x41 event falls on this day.
        ''' </summary>
        Public bHasNewBatt As Boolean                       ' contains a new battery within the order
        ''' <summary>
        ''' Day key from the sorted dictionary; set only when an event is added.
        ''' </summary>
        Public dt As DateTime                               ' date to which this ordered event list applies
        ''' <summary>
        ''' Created by the New(dtVal) constructor; the parameterless form leaves it Nothing.
        ''' </summary>
        Public ls As List(Of OrderedEvent)                  ' list of events within the ordered list

        Public Sub New(ByVal dtVal As DateTime)
            Me.dt = dtVal
            Me.ls = New List(Of OrderedEvent)
        End Sub

    End Structure

    ''' <summary>
    ''' Contains the event
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure OrderedEvent
        ''' <summary>
        ''' True only on the last 0x41 event of a day, after DetermineNewestNewBatt has run.
        ''' </summary>
        Public bIsNewestNewBatt As Boolean
        Public typEvent As QuiQClubDataBase.QuiQClubRecordType
        Public charge As QuiQClubDataBase.ChargeEventStruct
        Public system As QuiQClubDataBase.SystemEventStruct
    End Structure
#End Region

#Region "Private Variables"
    Private m_db As QuiQClubDataBase = Nothing
    Private m_charger As TorvaNo.Communications.QuiqCharger = Nothing
    Private m_startPath As String = ""          '' starting path for file searching
    Private m_lastPath As String = ""           '' last path used to figure out default location of mdb file
    Private m_strSN As String = ""              '' serial number of connected serial number
    Private m_fileExt As String = "mdb"         '' default extension to use

    '' list of events read out from the database
    Private m_listSystemEvents As List(Of QuiQClubDataBase.SystemEventStruct) = Nothing
    Private m_listChargeEvents As List(Of QuiQClubDataBase.ChargeEventStruct) = Nothing

#End Region

#Region "Form Initiailization"
    ''' <summary>
    ''' Initiailize variables before showing form.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByRef db As QuiQClubDataBase, ByRef charger As TorvaNo.Communications.QuiqCharger, ByVal strSN As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' save off references
        m_db = db
        m_charger = charger

        m_strSN = strSN
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Called when form loads.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Call routine that performs initialization.
    ''' </remarks>
    Private Sub UploadCharger_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Init assigns edtSelect.Text, which raises TextChanged. The file can therefore be read
        ' once before Init's own ReadInData call.
        Init()
    End Sub

    ''' <summary>
    ''' Do initialization upon load.
    ''' </summary>
    ''' <remarks>
    ''' Initialize code upon loading.
    ''' </remarks>
    Private Sub Init()

        '' set up variables to manage events found in database
        m_listSystemEvents = New List(Of QuiQClubDataBase.SystemEventStruct)
        m_listChargeEvents = New List(Of QuiQClubDataBase.ChargeEventStruct)

        '' get the startup for the program
        m_startPath = Application.StartupPath

        '' update box saying file selected
        edtSelect.Text = QuiQClubDataBase.GetFileName()

        '' check box
        chkSelectDB.CheckState = Windows.Forms.CheckState.Checked

        '' read in data
        ReadInData(QuiQClubDataBase.GetFileName())
    End Sub

    ''' <summary>
    ''' Chck the box and also fill in the file name associated with the data.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Updates the file name box based on the state of the checkbox.
    ''' </remarks>
    Private Sub chkSelectDB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectDB.CheckedChanged
        ' if we should use the database that we are currently
        ' connected to, then put the file into the edit box
        If (chkSelectDB.CheckState = Windows.Forms.CheckState.Checked) Then
            ' get default file
            edtSelect.Text = QuiQClubDataBase.GetFileName()
        Else
            ' Clearing the text raises TextChanged, which empties the serial list and disables OK.
            edtSelect.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Browse for the file.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Use OpenFileDialog box to select file.
    ''' </remarks>
    Private Sub btnNavigate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNavigate.Click
        Dim dlgOpen As New OpenFileDialog()                 ' open dialog box
        Dim dlgResults As DialogResult                      ' results of dialog box

        With dlgOpen
            .FileName = ""
            .InitialDirectory = m_lastPath
            .Filter = "Microsoft Access Database(*.mdb)|*.mdb|All files|*.*"
        End With

        dlgResults = dlgOpen.ShowDialog()

        ' did we press the OK, or just cancel
        '
        ' if OK, then
        ' get the file name selected
        If (dlgResults = Windows.Forms.DialogResult.OK) Then
            ' make sure that the file that we selected 
            ' exists before using it
            If (dlgOpen.CheckFileExists = True) Then

                '' now verify that we selected the one that appears
                '' to be the currently selected database
                If (dlgOpen.FileName.ToLower() = QuiQClubDataBase.GetFileName().ToLower()) Then

                    '' inits as self as default
                    chkSelectDB.CheckState = Windows.Forms.CheckState.Checked
                Else

                    '' start by having the user NOT select this option
                    chkSelectDB.CheckState = Windows.Forms.CheckState.Unchecked
                End If

                ' get file name
                edtSelect.Text = dlgOpen.FileName

                ' save path so we can come back here if we pick this
                ' again - its a convenience thing
                m_lastPath = System.IO.Path.GetDirectoryName(dlgOpen.FileName)
            End If
        End If
        dlgOpen.Dispose()
    End Sub

    ''' <summary>
    ''' Occurs when text changes in the edit box.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub edtSelect_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles edtSelect.TextChanged
        ' The path is read only if it has more than four characters, names an existing file, and
        ' ends in ".mdb" in any case. Anything else scrubs the display.
        Dim strReturned As String = edtSelect.Text

        ' make sure that the string is valid
        If (strReturned.Count > 4) AndAlso (IO.File.Exists(strReturned) = True) Then

            '' read in data
            If (Strings.Right(strReturned, 4).ToLower() = "." & m_fileExt) Then
                ' Reached for an existing file whose extension matches.
                ReadInData(strReturned)
            Else
                ScrubDisplay()
            End If
        Else
            ' This disables OK until a valid file is read again.
            ScrubDisplay()
        End If
    End Sub

#End Region

#Region "Form OK/Cancel"
    ''' <summary>
    ''' enable or disable the ok/cancel buttons depending
    ''' if we are uploading or not.
    ''' </summary>
    ''' <param name="bEnable"></param>
    ''' <remarks></remarks>
    Private Sub EnableButtons(ByVal bEnable As Boolean)

        ' OK and Cancel are toggled together, so Cancel is also unavailable while an upload runs.
        btnOK.Enabled = bEnable
        btnCancel.Enabled = bEnable

    End Sub

    ''' <summary>
    ''' OK button has been pressed.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' open the .mdb file to make sure that we can, and it is a valid .mdb file
        Dim iIdx As Integer             ' current index in combobox
        Dim strSN As String             ' current serial number looked at
        Dim bReplaceSN As Boolean       ' indicates if we should replace the SN

        ' show a wait cursor
        Me.Cursor = Cursors.WaitCursor
        ' The buttons stay disabled during the upload so OK cannot be pressed again while the
        ' charger is being written.
        EnableButtons(False)

        '' does the file we have selected appear to be ok, and is a serial number selected?
        If (VerifyFileOK(edtSelect.Text) = True) AndAlso (cbSerialNumber.SelectedIndex >= 0) Then
            ' A serial number must be selected; SelectedIndex -1 skips the upload entirely.
            iIdx = cbSerialNumber.SelectedIndex
            strSN = cbSerialNumber.Items(iIdx).ToString()
            ' True only while the checkbox is both enabled and checked.
            bReplaceSN = IsReplaceSN()

            If (UploadToCharger(edtSelect.Text, strSN, bReplaceSN)) Then
                '' success
                DialogResult = Windows.Forms.DialogResult.OK
                Close()
            End If
        End If

        ' Runs after Close as well; the form is already closing by then.
        EnableButtons(True)

        ' reset cursor
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Cancel button pressed - leave the dialog box without
    ''' changing anything
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' just close it out without sending anything
        ' assume nothing was added or thrown out
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

#End Region

#Region "Additional Form Functions"
    ''' <summary>
    ''' Scrub the dialog box so the initial view of it is how we want
    ''' to see it.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ScrubDisplay()

        ' Used whenever no readable file is selected; ReadInData enables OK again after a
        ' successful read.
        Try
            '' in most cases, nothing is considered a valid selection

            ' 1) clear out all the combo boxes
            cbSerialNumber.Items.Clear()

            ' set text of combo box to empty
            cbSerialNumber.Text = ""

            ' 2) set the check state to un-checked
            chkReplaceSN.CheckState = Windows.Forms.CheckState.Unchecked
            ' Disabling the checkbox makes IsReplaceSN return False even if it was checked.
            chkReplaceSN.Enabled = False

            ' 3) disable OK
            btnOK.Enabled = False


        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Verify the file OK.
    ''' </summary>
    ''' <param name="strPath">string indicating location of file</param>
    ''' <returns>returns true if file exists and we think it is valid</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function VerifyFileOK(ByVal strPath As String) As Boolean
        Try
            If (IO.File.Exists(strPath)) Then
                Return True

                ' we might do more checking here but for now, keep
                ' with an exist check
            End If

        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

        ' Only the file's existence is checked; content is validated by the later database read.
        Return False
    End Function

    ''' <summary>
    ''' Take the file selected, instantiate a database class and then 
    ''' use this data to put into the correct database within the charger.
    ''' </summary>
    ''' <param name="strPath">selected path to file</param>
    ''' <param name="strSN">serial number that we want to put in the charger</param>
    ''' <param name="bReplaceSN">indicates if we should replace the SN of the charger with the new one</param>
    ''' <returns>false if there is a failure</returns>
    ''' <remarks></remarks>
    Private Function UploadToCharger(ByVal strPath As String, _
                                     ByVal strSN As String, _
                                     ByVal bReplaceSN As Boolean) As Boolean
        Dim bgwrk As New System.ComponentModel.BackgroundWorker       ' background worker
        Dim bRet As Boolean = False
        Dim db As QuiQClubDataBase = Nothing                          ' database to use

        ' The paths are compared ignoring case and surrounding spaces. A match reuses the open
        ' database; any other path gets its own instance.
        If (strPath.ToLower.Trim = QuiQClubDataBase.GetFileName.ToLower.Trim) Then
            ' this is the current database
            db = m_db

        Else
            ' need a different database - different than the one currently
            ' being used for unit programming
            db = New QuiQClubDataBase(strPath, bgwrk)

        End If

        ' try to read off the information - all of it - for the given serial number
        ' and put it on the database selected
        Dim listSystemEvents As List(Of QuiQClubDataBase.SystemEventStruct)  ' holds list of system events read out
        Dim listChargeEvents As List(Of QuiQClubDataBase.ChargeEventStruct)  ' hold list of charge events read out
        Dim dictList As SortedDictionary(Of DateTime, QCGridAllView.PairedListings)
        Dim oeOutput As OrderedEventList

        ' get the list of system events
        listSystemEvents = db.GetSNSystemEvents(strSN)

        '' get the list of charge events
        listChargeEvents = db.GetSNChargeEvents(strSN)

        ' add these to a dictionary so we can organize them
        ' into sequential order
        dictList = New SortedDictionary(Of DateTime, QCGridAllView.PairedListings)

        ' OK - we've got the list of system and charge events, now lets put in the database to the unit
        If (ParseEvents(strSN, listSystemEvents, listChargeEvents, dictList, oeOutput)) Then

            '' clear current events from charger
            ClearEventQueues()

            '' start uploading to charger that we are connected to
            ' The queues are cleared before writing begins. An event the charger refuses, or an
            ' empty output list, fails the upload and the serial number is not rewritten.
            If (WriteEventQueues(oeOutput)) Then
                If (bReplaceSN = True) Then
                    bRet = ReplaceSN(strSN)
                Else
                    bRet = True
                End If
            End If
        End If
        Return bRet

    End Function

    ''' <summary>
    ''' Clears the information stored in the connected charger
    ''' before we write to it.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearEventQueues()
        ' All three queues are cleared, including program events, which this dialog never writes
        ' back. The one-second sleep follows the clear calls and comes before WriteEventQueues.
        m_charger.ClearChargeEvents()
        m_charger.ClearSystemEvents()
        m_charger.ClearProgramEvents()
        Threading.Thread.Sleep(1000)
    End Sub

    ''' <summary>
    ''' Replace the serial number of the connected charger so it matches the SN of
    ''' the data that we have, and just uploaded.
    ''' </summary>
    ''' <param name="strSN"></param>
    ''' <remarks></remarks>
    Private Function ReplaceSN(ByVal strSN As String) As Boolean
        Trace.WriteLine("Replace the Serial Number")
        ' The rewrite result becomes the result of the whole upload when a serial number
        ' replacement is requested.
        Return m_charger.RewriteSerialNumber(strSN)

    End Function

    ''' <summary>
    ''' Converts the charge event structure in TelneRio format to that needed by the Delta-Q .DLL.
    ''' </summary>
    ''' <param name="chgEvent">charge event to be converted</param>
    ''' <returns>RawChargeEvent structure</returns>
    ''' <remarks>
    ''' Conversion done based upon QuiQCharger documentation.
    ''' </remarks>
    Private Function ConvertToRawChgEvent(ByVal chgEvent As QuiQClubDataBase.ChargeEventStruct) As TorvaNo.Communications.QuiqCharger.RawChargeEvent
        Dim chgRawEvent As New TorvaNo.Communications.QuiqCharger.RawChargeEvent        ' type charger returns

        Try

            ' set up the charge event structure to match raw format
            chgRawEvent.nEventNumber = chgEvent.nEventNum
            chgRawEvent.nEventType = chgEvent.nEventType
            ' Every raw charge event is sent with a fixed size of 60, whatever its field values.
            chgRawEvent.nSize = 60

            ' algorithm information
            chgRawEvent.nAlgID = chgEvent.nAlgID
            ' The stored version packs major and minor into one number. For example, 515 (0x0203)
            ' gives major 2 and minor 3.
            chgRawEvent.nAlgVerMajor = chgEvent.nAlgVer \ 256
            chgRawEvent.nAlgVerMinor = chgEvent.nAlgVer And &HFF

            ' final, and cumulative status
            chgRawEvent.nChgStatusFinal = chgEvent.nChgStatusFinal
            chgRawEvent.nChgStatusCumulative = chgEvent.nChgStatusCumulative

            ' final and cumulative faults
            chgRawEvent.nChgFaultsFinal = chgEvent.nChgFaultsFinal
            chgRawEvent.nChgFaultsCumulative = chgEvent.nChgFaultsCumulative

            ' final and cumulative exceptions
            chgRawEvent.nChgExceptionsFinal = chgEvent.nChgExceptionsFinal
            chgRawEvent.nChgExceptionsCumulative = chgEvent.nChgExceptionsCumulative

            ' termination code
            chgRawEvent.nTerminationReason = chgEvent.nTerminationReason

            ' most recent electrical values for battery
            chgRawEvent.nBatteryVoltageFinal = chgEvent.nBatteryVoltageFinal
            chgRawEvent.nInternalTemperatureFinal = chgEvent.nInternalTempFinal
            chgRawEvent.nBatteryTemperatureFinal = chgEvent.nBatteryTempFinalRaw

            ' current charge event, total charge events
            chgRawEvent.nChgDurSecTens = chgEvent.nChgDurationSec \ 10          ' number stored raw is tens of seconds
            chgRawEvent.nAmpHours = chgEvent.nChgAH

            ' totals for battery
            chgRawEvent.nTotChargeDurSecTens = chgEvent.nTotChgDurationSec \ 10L
            chgRawEvent.nTotAmpHours = chgEvent.nTotChgAH

            ' totals by type
            chgRawEvent.nTotCharges = chgEvent.nTotCharges
            chgRawEvent.nTotCompleteCharges = chgEvent.nTotCompleteCharges
            chgRawEvent.nTotCompleteEqCharges = chgEvent.nTotCompleteEqCharges
            chgRawEvent.nTotTermAlgDisable = chgEvent.nTotTerminatedAlgDisable
            chgRawEvent.nTotTermACFail = chgEvent.nTotTerminatedACFail
            chgRawEvent.nTotTermExtDisable = chgEvent.nTotTerminatedExtDisable
            chgRawEvent.nTotTermDCOutOfRange = chgEvent.nTotTerminatedDCOutOfRange
            chgRawEvent.nTotMaintCycle = chgEvent.nTotMaintenanceCycles

            '' rest of the data for the statistics record
            chgRawEvent.nTotACBrownOuts = chgEvent.nTotExceptionACBrownout
            chgRawEvent.nTotACOutOfRange = chgEvent.nTotExceptionACOutOfRange
            chgRawEvent.nTotACUnderTemperature = chgEvent.nTotExceptionACUnderTemp
            chgRawEvent.nTotThermalCutbacks = chgEvent.nTotExceptionThermalCutback
            chgRawEvent.nTotThermalShutdowns = chgEvent.nTotExceptionThermalShutdown
            chgRawEvent.nTotLowBattVoltage = chgEvent.nTotFaultLowBatteryVoltage
            chgRawEvent.nTotHighBattVoltage = chgEvent.nTotFaultHighBatteryVoltage
            chgRawEvent.nTotFaultChgTimeout = chgEvent.nTotFaultChgTimeout
            chgRawEvent.nTotFaultOverTemp = chgEvent.nTotFaultOverTemp
            chgRawEvent.nTotFaultBattDefective = chgEvent.nTotFaultBatteryDefective
            chgRawEvent.nTotFaultQuiQInternal = chgEvent.nTotFaultQuiQInternal
            chgRawEvent.nTotFaultBattTemp = chgEvent.nTotFaultBatteryTemp

        Catch ex As Exception

            ' A failed conversion is only logged. The caller still receives and writes whatever
            ' fields were set before the failure.
            Trace.WriteLine("Failed during ConvertToRawChgEvent")
            Trace.WriteLine(ex.Message)
        End Try

        ' return the converted event
        Return chgRawEvent

    End Function

    ''' <summary>
    ''' Converts a system event in TelneRio format to that required by the Delta-Q .DLL.
    ''' </summary>
    ''' <param name="sysEvent">system event to be converted</param>
    ''' <returns>RawSystemEvent structure</returns>
    ''' <remarks>
    ''' Conversion performed based upon the QuiQCharger spec.
    ''' </remarks>
    Private Function ConvertToRawSysEvent(ByVal sysEvent As QuiQClubDataBase.SystemEventStruct) As TorvaNo.Communications.QuiqCharger.RawSystemEvent
        Dim rawEvent As New TorvaNo.Communications.QuiqCharger.RawSystemEvent

        ' first lets copy over the stuff that seems common to all
        ' the system events
        rawEvent.nEventNumber = sysEvent.nEventNum
        ' Only the low byte of the event type is sent. The Select below tests the full value, so a
        ' type above 0xFF matches no case.
        rawEvent.nEventType = CByte(sysEvent.nEventType And &HFF)

        Dim bBytes() As Byte        ' data to be copied into return array
        Dim ex As Exception         ' exception thrown for error handling

        Try

            ' based upon the event type, put in the data accordingly
            Select Case (sysEvent.nEventType)
                ' Only 0x41, 0x40 and 0x20 are encoded. Any other type leaves nSize and data at
                ' their defaults and is still returned to the caller.
                Case TorvaNo.Communications.QuiqCharger.SystemEventType.NEW_BATT_DETECTED

                    ' (0x41) BATTERY InsertCharge
                    rawEvent.nSize = &H10S
                    ' The data array holds nSize - 4 bytes. Here nSize is 0x10 (16), so the ReDim
                    ' gives indexes 0 to 11, which is 12 bytes. The battery code lands in bytes 6
                    ' through 11.
                    ReDim rawEvent.data(0 To rawEvent.nSize - 5)
                    ' Date and time stamps are stored high byte first. For example, a date stamp
                    ' of 0x1234 gives data(0) = 0x12 and data(1) = 0x34.
                    rawEvent.data(0) = CByte(sysEvent.nDateStamp \ &H100S)
                    rawEvent.data(1) = CByte(sysEvent.nDateStamp And &HFFS)
                    rawEvent.data(2) = CByte(sysEvent.nTimeStamp \ &H100S)
                    rawEvent.data(3) = CByte(sysEvent.nTimeStamp And &HFFS)
                    ' The charge event number is stored low byte first, the opposite of the stamps
                    ' above. For example, 0x0102 gives data(4) = 0x02 and data(5) = 0x01.
                    rawEvent.data(4) = CByte(sysEvent.nChgEventNum And &HFFS)
                    rawEvent.data(5) = CByte(sysEvent.nChgEventNum \ &H100S)

                    '' the BatteryCode must be exactly 6 characters
                    bBytes = TorvaNo.Utilities.CStrToBytes(sysEvent.strBattCode)
                    ' Exactly six bytes are copied into data(6) through data(11). If CStrToBytes
                    ' returns fewer than six bytes, Array.Copy throws. The catch below only logs
                    ' it, and the event is returned with those bytes left at zero.
                    Array.Copy(bBytes, 0, rawEvent.data, 6, 6)

                Case &H40S

                    ' Algorithm Change (0x40)
                    rawEvent.nSize = &HES
                    ' For 0x40 and 0x20 events nSize is 0x0E (14), so data runs from index 0 to 9,
                    ' which is 10 bytes, filled exactly below.
                    ReDim rawEvent.data(0 To rawEvent.nSize - 5)
                    rawEvent.data(0) = CByte(sysEvent.nDateStamp \ &H100S)
                    rawEvent.data(1) = CByte(sysEvent.nDateStamp And &HFFS)
                    rawEvent.data(2) = CByte(sysEvent.nTimeStamp \ &H100S)
                    rawEvent.data(3) = CByte(sysEvent.nTimeStamp And &HFFS)
                    rawEvent.data(4) = CByte(sysEvent.nChgEventNum And &HFFS)
                    rawEvent.data(5) = CByte(sysEvent.nChgEventNum \ &H100S)
                    ' The algorithm ID is stored low byte first and the algorithm version high
                    ' byte first. Keep this byte order when adding fields.
                    rawEvent.data(6) = CByte(sysEvent.nAlgID And &HFFS)
                    rawEvent.data(7) = CByte(sysEvent.nAlgID \ &H100S)
                    rawEvent.data(8) = CByte(sysEvent.nAlgVer \ &H100S)
                    rawEvent.data(9) = CByte(sysEvent.nAlgVer And &HFFS)

                Case &H20S

                    ' Ending Algorithm (0x20)
                    rawEvent.nSize = &HES
                    ReDim rawEvent.data(0 To rawEvent.nSize - 5)
                    rawEvent.data(0) = CByte(sysEvent.nDateStamp \ &H100S)
                    rawEvent.data(1) = CByte(sysEvent.nDateStamp And &HFFS)
                    rawEvent.data(2) = CByte(sysEvent.nTimeStamp \ &H100S)
                    rawEvent.data(3) = CByte(sysEvent.nTimeStamp And &HFFS)
                    rawEvent.data(4) = CByte(sysEvent.nChgEventNum And &HFFS)
                    rawEvent.data(5) = CByte(sysEvent.nChgEventNum \ &H100S)
                    rawEvent.data(6) = CByte(sysEvent.nAlgID And &HFFS)
                    rawEvent.data(7) = CByte(sysEvent.nAlgID \ &H100S)
                    rawEvent.data(8) = CByte(sysEvent.nAlgVer \ &H100S)
                    rawEvent.data(9) = CByte(sysEvent.nAlgVer And &HFFS)

            End Select
        Catch ex

            Trace.WriteLine("Failed during ConvertToRawSysEvent")
            Trace.WriteLine(ex.Message)
        End Try

        ' If a CByte conversion throws (a value whose byte is still above 255), the catch logs it.
        ' The partly filled event is still returned here and written to the charger.
        Return rawEvent
    End Function

    ''' <summary>
    ''' Take the ordered event list and write it out to the queues in the connected charger.
    ''' </summary>
    ''' <param name="oeOutput">ordered list to read from</param>
    ''' <returns>true if Delta.DLL does not return an error</returns>
    ''' <remarks></remarks>
    Private Function WriteEventQueues(ByRef oeOutput As UploadCharger.OrderedEventList) As Boolean
        Dim bRet As Boolean = True '' initially assume all good on the write out
        Dim oe As UploadCharger.OrderedEvent        ' event read from output list

        ' lets try to go out and write each one of the events to the charger
        Try

            ' Events are written in list order, so the charger receives them day by day in the
            ' order built by ParseEvents.
            For i As Integer = 0 To (oeOutput.ls.Count - 1) Step 1
                oe = oeOutput.ls.Item(i)            ' get item
                ' Any type other than System is treated as a charge event.
                If (oe.typEvent = QuiQClubDataBase.QuiQClubRecordType.System) Then
                    Dim rawSysEvent As TorvaNo.Communications.QuiqCharger.RawSystemEvent = ConvertToRawSysEvent(oe.system)

                    ' try to write system event to charger
                    If (m_charger.SetSystemEvent(rawSysEvent) <> 0) Then
                        ' we failed
                        bRet = False
                    End If

                Else
                    ' A non-zero return from either Set call marks failure, but writing continues
                    ' with the remaining events.
                    Dim rawChgEvent As TorvaNo.Communications.QuiqCharger.RawChargeEvent = ConvertToRawChgEvent(oe.charge)

                    ' try to write charge event to charger
                    If (m_charger.SetChargeEvent(rawChgEvent) <> 0) Then
                        ' we failed
                        bRet = False
                    End If
                End If
            Next

        Catch ex As Exception

            Trace.WriteLine("Failed on WriteEventQueues")
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Take the output events, organize by date, and then put in the output list.
    ''' </summary>
    ''' <param name="strSN">serial number to be used for the list</param>
    ''' <param name="listSystemEvents">list of events from the Database file</param>
    ''' <param name="listChargeEvents">list of charge events from the database file</param>
    ''' <param name="dictList">dictionary used for organizing the data by date</param>
    ''' <param name="oeOutput"></param>
    ''' <returns>true if there was success</returns>
    ''' <remarks></remarks>
    Private Function ParseEvents(ByVal strSN As String, _
                            ByRef listSystemEvents As List(Of QuiQClubDataBase.SystemEventStruct), _
                            ByRef listChargeEvents As List(Of QuiQClubDataBase.ChargeEventStruct), _
                            ByRef dictList As SortedDictionary(Of DateTime, QCGridAllView.PairedListings), _
                            ByRef oeOutput As UploadCharger.OrderedEventList) As Boolean
        Dim bRet As Boolean = False
        ' now go through the list of system and charge events, paired them up along with other information
        '   *based upon the date stamp contained in the event
        '   *remember just the date - not the time .. the time is arbitrary - we just want to
        '    gather the date portions of the events together
        Try

            ' System events must be organized before charge events. The charge overload adds to
            ' day entries the system pass has already created.
            If (OrganizeByDate(strSN, dictList, listSystemEvents) = True) AndAlso _
                (OrganizeByDate(strSN, dictList, listChargeEvents) = True) Then

                '' we have listSystemEventList andd listChargeEvents organized into dictList (dictionary),
                '' now put these in order going from the earliest date in increasing time.  Once
                '' a new battery has been inserted, zero out all events on days before this.

                Dim dtNewBattery As DateTime                        '' date of newest battery
                ' dtNewBattery starts at 1 January 2000. If no new-battery event is found,
                ' StripOldEvents clears only days earlier than that date.
                Dim oeTotal As New List(Of OrderedEventList)        '' create list of ordered events - one for each day

                '' dtBaseline - if a new battery was nver inserted, this is the date that we use
                ''              to start with.  Since we don't have any date from the 1980s that
                ''              we care about, just use that.  However we are goign to use this in a 
                ''              less than, so just set it to something earlier than 2000.
                dtNewBattery = New DateTime(2000, 1, 1) ' initialized to Jan 1, 2000

                '' OK, lets go through all the data, get them in order and strip off
                '' anything that is before the time of the newest battery inserted.
                If (OrderSystemAndChargeEvents(dtNewBattery, oeTotal, dictList) = True) Then
                    '' we've ordered the events here - now, from the list of ordered events
                    '' remove anything that happened before a newly inserted battery
                    If (StripOldEvents(dtNewBattery, oeTotal) = True) Then
                        '' these events are ready to be writen out so lets
                        '' first take this list of OrderedEventList structures and make an ordered
                        '' list of all the events.

                        '' reforms the list into one that is one event after another
                        If (GenerateOutputEventList(oeOutput, oeTotal)) Then
                            bRet = True
                        End If
                    End If
                End If
            End If

        Catch ex As Exception

            Trace.WriteLine("Failed ParseEvents call.")
            Trace.WriteLine(ex.Message)
            '' we've thrown an exception here so error
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Takes the output ordered event list and converts it into a simple list (one after another) for
    ''' ease of processing.
    ''' </summary>
    ''' <param name="oeOutput">list containing final events</param>
    ''' <param name="oeTotal"></param>
    ''' <returns>false if there is a failure</returns>
    ''' <remarks></remarks>
    Private Function GenerateOutputEventList(ByRef oeOutput As UploadCharger.OrderedEventList, _
                                             ByRef oeTotal As List(Of UploadCharger.OrderedEventList)) As Boolean
        Dim bRet As Boolean = False
        Dim oeDate As UploadCharger.OrderedEventList    ' ordered event list on a date

        ' initialize event output queue to be empty to start with
        oeOutput = New UploadCharger.OrderedEventList()

        ' If every day was cleared, oeOutput.ls stays Nothing. WriteEventQueues then fails on
        ' ls.Count, lands in its catch, and returns False.
        Try

            ' now lets go through each date and put everything into the output list
            For i As Integer = 0 To (oeTotal.Count - 1) Step 1

                '' extract ordered event list (all events of single date) - easier than working with so many references
                oeDate = oeTotal.Item(i)

                '' now we can put all the events into the output event list
                For j As Integer = 0 To (oeDate.ls.Count - 1) Step 1

                    '' if needed, create the list that contains the events
                    If (IsNothing(oeOutput.ls)) Then
                        ' create a list to hold the events
                        oeOutput.ls = New List(Of UploadCharger.OrderedEvent)
                    End If

                    ' add the next event to the list
                    oeOutput.ls.Add(oeDate.ls(j))
                Next

            Next

            '' if we got this far, then we've been successful
            bRet = True

        Catch ex As Exception

            Trace.WriteLine("Failed on Generate Output Event List")
            Trace.WriteLine(ex.Message)
        End Try

        Return bRet

    End Function
    ''' <summary>
    ''' Strip old events from the dictionary of all the dates
    ''' so that only those events after the last battery inserted
    ''' are the ones left on the list.
    ''' </summary>
    '''
    ''' <param name="dtNewBattery">date and time we can compare to make sure we throw out what came before</param>
    ''' <param name="oeTotal">list containing all the events
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function StripOldEvents(ByVal dtNewBattery As DateTime, ByRef oeTotal As List(Of UploadCharger.OrderedEventList)) As Boolean
        ' Days are compared by their dictionary key. The newest-battery day is not less than
        ' dtNewBattery, so it is kept whole, including any events earlier that day than the
        ' battery insert.
        Dim bRet As Boolean = True                  ' return out a flag of success
        Dim oeDay As UploadCharger.OrderedEventList            ' ordered event list on given day

        Try

            '' get each list of events
            For i As Integer = 0 To (oeTotal.Count - 1) Step 1

                ' extract the individual day event and see if we need
                ' to strip off those prior to changing the battery.
                If (oeTotal.Item(i).dt < dtNewBattery) Then
                    ' we are before the time in which a battery was inserted
                    ' so clear out the events.  The issue is that we assume
                    ' by this point that we have replaced the data that 
                    ' exists in the charger with a new setof data.
                    oeDay = oeTotal.Item(i)
                    ' OrderedEventList is a structure, so oeDay is a copy. Its ls still refers to
                    ' the same List object stored in oeTotal, so Clear empties the stored day. The
                    ' emptied day stays in oeTotal and later contributes no events.
                    If (Not IsNothing(oeDay.ls)) Then
                        ' delete everything on this list
                        oeDay.ls.Clear()
                    End If

                End If
            Next

        Catch ex As Exception

            Trace.WriteLine("Failed on StripOldEvents")
            Trace.WriteLine(ex.Message)
            bRet = False
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Take the charge and system paired lists and make a list of ordered events
    ''' so that we force the time-sequence of events so they appear in date and time (not real-time) order.
    ''' </summary>
    '''
    ''' <param name="dtNewBattery">used to keep track of date most recent new battery introduced</param>
    ''' <param name="oe">ordered events within each date</param>
    ''' <param name="dictList">dictionary containing the events organized by date</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function OrderSystemAndChargeEvents(ByRef dtNewBattery As DateTime, _
                                                ByRef oe As List(Of UploadCharger.OrderedEventList), _
                                                ByRef dictList As SortedDictionary(Of DateTime, QCGridAllView.PairedListings)) As Boolean
        '' Initialize return value to failure
        Dim bRet As Boolean = False
        Dim dt As DateTime                                                    ' date key of dictionary
        Dim entry As KeyValuePair(Of DateTime, QCGridAllView.PairedListings)  ' entry item in dictionary list
        Dim oeDate As UploadCharger.OrderedEventList                       ' ordered event list for the given date
        Dim pairedList As QCGridAllView.PairedListings                 ' paired list on a given date containg set of events

        Dim tempEvent As UploadCharger.OrderedEvent                        ' used to store event info within ordered set
        Dim sysEvent As QuiQClubDataBase.SystemEventStruct             ' system event from date
        Dim chgEvent As QuiQClubDataBase.ChargeEventStruct             ' charge event from date
        Dim ex As Exception                                                    ' exception thrown for error catch

        ' dictList is a SortedDictionary, so days are visited from earliest to latest. Each day's
        ' list is built from system events sorted by event number, then the newest-battery mark is
        ' applied, then charge events are merged in. dtNewBattery ends as the latest day holding a
        ' 0x41 event. A 0x41 event dated before its starting value never moves it.
        Try

            ' go through system and charge events - insert into 
            ' a list of ordered events by date
            For Each entry In dictList

                ' as we move into a new date of the dictionary list,
                ' reinitialize the ordered event list on that date
                oeDate = New UploadCharger.OrderedEventList

                '' extract the key and value for each item in the list of events
                dt = entry.Key

                '' extract the value - the set of events that occurred
                '' on the particular date
                pairedList = entry.Value

                ' let's first go through the system data.
                ' remember that date/time stamp of system event sets the starting point
                ' for these events.  With this, couple it with the charge event as well to
                ' lets us construct the ordering with respect to time
                If (Not (IsNothing((pairedList.system)))) Then

                    '' go through the system listing
                    SortSystem(pairedList)

                    '' go through the resorted system events on this date
                    For i As Integer = 0 To (pairedList.system.Count - 1) Step 1
                        ' create a temp object that contains the tuple to hold the events
                        tempEvent = New UploadCharger.OrderedEvent()

                        '' extract the event
                        sysEvent = pairedList.system(i)

                        '' if this is a new battery event, then determine if this
                        '' is the date that has the newest battery introduced
                        If (sysEvent.nEventType = TorvaNo.Communications.QuiqCharger.SystemEventType.NEW_BATT_DETECTED) Then
                            ' we have found a new battery event
                            oeDate.bHasNewBatt = True

                            '' since the dictionary list is time sorted when we created
                            '' it, the fact that we are moving from the earliest battery
                            '' to the latest one means that the latest one will always be
                            '' the last one - the later juncture that will be found.
                            '' 
                            '' Based upon sorting by time  dt is the date that this 
                            '' event was inserted on
                            If (dtNewBattery <= dt) Then
                                ' we are pointing at the current most recent battery
                                ' that is found.  The dictlist is timeline sorted, but
                                ' should be ordered (by date) from the earliest to the
                                ' latest date.   Since we read from earliest to latest
                                ' the most recent battery insertion will be the most recent (later)
                                ' time that we find.
                                dtNewBattery = dt
                            End If
                        End If

                        ' add system event to the ordered list
                        tempEvent.system = sysEvent
                        tempEvent.typEvent = QuiQClubDataBase.QuiQClubRecordType.System
                        ' check to make sure that oeDate (the ordered event list) is instantiated, and if not, make it happen
                        If (IsNothing(oeDate.ls) = True) Then

                            ' create a an ordered set of events
                            oeDate.ls = New List(Of UploadCharger.OrderedEvent)
                        End If

                        oeDate.ls.Add(tempEvent)
                        ' The day's date is recorded only when an event is added. A day that adds
                        ' nothing keeps ls as Nothing and is dropped by AddOrderedList.
                        oeDate.dt = dt
                    Next

                End If

                '' look for the newest New Batt event and yank out the older ones
                If (DetermineNewestNewBatt(oeDate) = False) Then
                    bRet = False
                End If

                '' go through the charge events and put them in the list
                '' they go into the list of sorted elements.  Remember that
                '' sorted elements are those events that are sorted by sequence number
                If (Not (IsNothing(pairedList.charge))) Then

                    '' make sure that the elements are sorted coming out nice and neat
                    SortCharge(pairedList)

                    '' for all the charge events that happen on this particular date
                    For i As Integer = 0 To (pairedList.charge.Count - 1) Step 1

                        ' create a temp object that contains the tuple to hold the data
                        tempEvent = New UploadCharger.OrderedEvent()

                        ' pull of the next event
                        chgEvent = pairedList.charge(i)

                        ' insert charge event into the list
                        tempEvent.charge = chgEvent                 ' store charge event in ordered set of events
                        tempEvent.typEvent = QuiQClubDataBase.QuiQClubRecordType.Charge
                        ' Set again here because a day may hold charge events but no system
                        ' events.
                        oeDate.dt = dt
                        '' check to make sure that oeDate (the ordered event list) is instantiated, and if not, make it happen
                        If (IsNothing(oeDate.ls) = True) Then
                            ' Needed when the day had no system events;
                            ' InsertChargeEventIntoOrderedList assumes ls already exists.
                            oeDate.ls = New List(Of UploadCharger.OrderedEvent)
                        End If

                        ' we are going to step through the list of events, sorted by sequence
                        ' numbers.  As we go through, the order above will keep system events
                        ' and charge events in the order that they were inserted into the
                        ' dictionary list.  This has the events presorted by time.
                        ' Since the system and charge events are presorted within the date (see if statement
                        ' above for system), then we want to insert the charge events inbetween
                        ' IF it indeed actually falls between the system events.  
                        '
                        ' we are going to insert the event into a list that it falls into the right
                        ' order.  The insert call will take care of choosing the order.
                        If (InsertChargeEventIntoOrderedList(oeDate, tempEvent) = False) Then
                            bRet = False
                        End If
                    Next
                End If

                '' now lets put the final thing into the list that we are shooting for
                If (AddOrderedList(oeDate, oe) = False) Then
                    ' AddOrderedList always returns True and skips days whose ls is still Nothing.
                    bRet = False
                End If

            Next

            '' if we've gotten this far with no exceptions thrown, assume 
            '' return is OK
            bRet = True
        Catch ex

            Trace.WriteLine("Failed during OrderSystemEvents")
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Sort the system order
    ''' </summary>
    ''' <param name="pairedList"></param>
    ''' <remarks></remarks>
    Private Sub SortSystem(ByRef pairedList As QCGridAllView.PairedListings)
        ' if it is the case that there are no pairs in this
        ' paired listing, then we have an error in our soring approach
        If (IsNothing(pairedList) = True) Then
            Return
        End If

        ' make sure there are events in this paired list before sorting
        If (IsNothing(pairedList.system)) Then
            Return
        End If

        '' if no events, then no sorting needed
        If (pairedList.system.Count < 1) Then
            Return
        End If

        Dim pairedListTemp As New QCGridAllView.PairedListings    ' list of paired listings for given day
        Dim listPairs As List(Of UploadCharger.IndexPair)                ' list of events sorted by event number
        Dim itp As UploadCharger.IndexPair                               ' temp object to hold pairs used by listPairs
        Dim ex As Exception                                         ' exception thrown for error

        Try

            '' lets go through and sort that which has the time stamps incorrect
            '' now reorder based upon increasing order for the system events
            listPairs = New List(Of UploadCharger.IndexPair)

            '' pair up the index number from the event number, along with the event number
            For i As Integer = 0 To (pairedList.system.Count - 1) Step 1
                ' Pairs each position with its event number, so sorting the pairs gives the order
                ' in which to copy events.
                itp = New UploadCharger.IndexPair(i, pairedList.system.Item(i).nEventNum)
                listPairs.Add(itp)
            Next

            '' now resort based upon system events
            listPairs.Sort()

            '' now populate a passing array that first is listed by the time stamps
            '' - do it in a temporary array
            pairedListTemp.dt = pairedList.dt
            ' The temporary listing is assigned to pairedList even if the Try fails. A failure
            ' partway leaves the caller with a partly filled listing.
            pairedListTemp.system = New List(Of QuiQClubDataBase.SystemEventStruct)           ' array of system events - one for each day
            For i As Integer = 0 To (pairedList.system.Count - 1) Step 1
                ' now we have the system events loaded up in
                ' their correct listings  Remember that the index
                ' variable may point to an event that is WAY below
                ' a different it is in order because the index is more
                ' important since we sort based on data contained in the
                ' system event.
                itp = listPairs.Item(i)
                ' nIdx points back into the unsorted list. For example, event numbers 9, 3, 5 at
                ' positions 0, 1, 2 sort to positions 1, 2, 0.
                pairedListTemp.system.Add(pairedList.system(itp.nIdx))
            Next

            '' might contain a charge listing of events
            If (Not (IsNothing(pairedList.charge))) Then

                '' create the list
                pairedListTemp.charge = New List(Of QuiQClubDataBase.ChargeEventStruct)

                '' go through each charge event
                For i As Integer = 0 To (pairedList.charge.Count - 1) Step 1
                    ' Charge events are copied unchanged; only the system list is reordered here.
                    pairedListTemp.charge.Add(pairedList.charge(i))
                Next
            End If

        Catch ex

            Trace.WriteLine("Failed on SortSystem")
            Trace.WriteLine(ex.Message)
        End Try

        ' now lets pass in the new array values (correctly ordered) to this
        ' parameter
        pairedList = pairedListTemp

    End Sub
    ''' <summary>
    ''' Sort the list depending upon the event ID throughout the
    ''' charge lists so we can easier manipulate the events
    ''' </summary>
    ''' <param name="pairedList"></param>
    ''' <remarks></remarks>
    Private Sub SortCharge(ByRef pairedList As QCGridAllView.PairedListings)
        ' if it is the case that there are no pairs in this
        ' paired listing, then we have an error in our soring approach
        If (IsNothing(pairedList) = True) Then
            Return
        End If

        ' make sure there are events in this paired list before sorting
        If (IsNothing(pairedList.charge)) Then
            Return
        End If

        '' if no events, then no sorting needed
        If (pairedList.charge.Count < 1) Then
            Return
        End If

        Dim pairedListTemp As New QCGridAllView.PairedListings    ' list of paired listings for given day
        Dim listPairs As List(Of UploadCharger.IndexPair)              ' list of events sorted by event number
        Dim itp As UploadCharger.IndexPair                             ' temp object to hold pairs used by listPairs
        Dim ex As Exception                                       ' exception thrown for error

        Try

            '' lets go through and sort that which has the time stamps incorrect
            '' now reorder based upon increasing order for the charge events
            listPairs = New List(Of UploadCharger.IndexPair)

            '' pair up the index number from the event number, along with the event number
            For i As Integer = 0 To (pairedList.charge.Count - 1) Step 1
                ' Same scheme as SortSystem, keyed on the charge event number.
                itp = New UploadCharger.IndexPair(i, pairedList.charge.Item(i).nEventNum)
                listPairs.Add(itp)
            Next

            '' now resort based upon charge events
            listPairs.Sort()

            '' now populate a passing array that first is listed by the time stamps
            '' - do it in a temporary array
            pairedListTemp.dt = pairedList.dt

            pairedListTemp.charge = New List(Of QuiQClubDataBase.ChargeEventStruct)         ' array of charge events - one for each day

            '' go through each charge event
            For i As Integer = 0 To (pairedList.charge.Count - 1) Step 1
                itp = listPairs.Item(i)
                pairedListTemp.charge.Add(pairedList.charge(itp.nIdx))
            Next

            If (Not (IsNothing(pairedList.system))) Then

                '' go through each system event - create the list
                pairedListTemp.system = New List(Of QuiQClubDataBase.SystemEventStruct)
                For i As Integer = 0 To (pairedList.system.Count - 1) Step 1
                    ' System events are copied unchanged; only the charge list is reordered.
                    pairedListTemp.system.Add(pairedList.system(i))
                Next
            End If

        Catch ex

            Trace.WriteLine("Failed on SortSystem")
            Trace.WriteLine(ex.Message)
        End Try

        '' pass out the newly min-sequence event listings found within
        pairedList = pairedListTemp

    End Sub

    ''' <summary>
    ''' Determine the newest battery event
    ''' </summary>
    '''
    ''' <param name="oeOneDate">
    ''' Ordered event list of one date
    ''' </param>
    ''' 
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DetermineNewestNewBatt(ByRef oeOneDate As UploadCharger.OrderedEventList) As Boolean
        Dim bRetSuccess As Boolean = True

        '' if nothing in this list - just return
        If (IsNothing(oeOneDate.ls)) Then
            Return True
        End If

        Dim oneEvent As UploadCharger.OrderedEvent                  ' one event within a system
        Dim nAddNewBatt As Integer                                  ' new batt index
        Dim ex As Exception

        '' assume if coming into here we've already been successful .. if at any point
        '' we aren't then we just mark it as wrong
        Try

            '' determine if we have a new battery in this one
            If (oeOneDate.bHasNewBatt = True) Then
                nAddNewBatt = -1                            ' -1 is bad index

                ' Only system events are in the list at this point, because the caller merges
                ' charge events after this call. The loop keeps overwriting the index, so the last
                ' 0x41 event of the day is the one marked.
                For i As Integer = 0 To (oeOneDate.ls.Count - 1) Step 1
                    oneEvent = oeOneDate.ls(i)

                    If (oneEvent.system.nEventType = TorvaNo.Communications.QuiqCharger.SystemEventType.NEW_BATT_DETECTED) Then
                        nAddNewBatt = i
                    End If
                Next

                '' we now know the index to the new battery event
                '' delete this event and replace with a special new battery event
                '' that tells us that this was the newest battery
                Dim tempEvent As New OrderedEvent               ' temp event used for storing the info
                tempEvent.bIsNewestNewBatt = True
                ' Insert followed by RemoveAt(nAddNewBatt + 1) replaces the entry in place, so
                ' list length and order do not change. The copy keeps typEvent and the system
                ' data, gains bIsNewestNewBatt, and leaves charge at its default.
                oneEvent = oeOneDate.ls(nAddNewBatt)            ' get event to grab info from
                tempEvent.typEvent = oneEvent.typEvent
                oneEvent = oeOneDate.ls(nAddNewBatt)
                tempEvent.system = oneEvent.system

                ''
                '' now stuff back into the event list
                oeOneDate.ls.Insert(nAddNewBatt, tempEvent)

                '' we've inserted something and bumped all subsequent data up by one.  So now with
                '' deletion we have to delete one higher than the inserted event because the
                '' inserted event actually took up a space.
                oeOneDate.ls.RemoveAt(nAddNewBatt + 1)

            End If

        Catch ex

            Trace.WriteLine("DetermineNewestNewBatt failure during determining ordering")
            bRetSuccess = False
        End Try

        Return bRetSuccess
    End Function

    ''' <summary>
    ''' Takes the charge event and inserts it into the list so that is properly aligned
    ''' 
    ''' </summary>
    '''
    ''' <param name="oeOneDate">one list of events for a particular date</param>
    ''' <param name="ev">event to be inserted</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InsertChargeEventIntoOrderedList(ByRef oeOneDate As UploadCharger.OrderedEventList, ByVal ev As UploadCharger.OrderedEvent) As Boolean
        ' if it is the case that there are no charge events in this
        ' paired listing, then nIgnore stays at 0, not pointing to
        ' a next event.
        If (oeOneDate.ls.Count < 1) Then
            ' this is an empy event, so just copy it in without any comparison
            oeOneDate.ls.Add(ev)
            ' The caller creates oeOneDate.ls before calling, so it is never Nothing here. An
            ' empty day simply takes the event.
            Return True
        End If

        ' Charge events are placed by comparing numbers. A charge event goes before the first
        ' system entry whose nChgEventNum is greater than or equal to its nEventNum, or before the
        ' first charge entry with a larger nEventNum. If neither is found it is appended. For
        ' example, with system entries carrying chargeIDs 5 and 7, charge 6 lands between them.
        Dim bRet As Boolean                        ' true if insert is successful
        Dim nIgnore As Integer = 0                 ' beginning location of index
        Dim ex As Exception                        ' exception thrown for error

        ' check for a new battery event.  If there was a new battery event the last event time time will be the next to the last
        If (oeOneDate.bHasNewBatt = True) Then
            '' if there is a new batt event at the beginning of the sequence (for this day), then the first actual event
            '' that we are going to insert is the next item in the array.
            For j As Integer = 0 To (oeOneDate.ls.Count - 1) Step 1

                ' in this case, since there was a new battery, then we know
                ' that the last element must be ignored because it
                ' is the replacement battery event, and not charge event
                ' however when looking at subsequent system events, we want
                ' to start at the beginning and look at system events
                ' prior to the insertion of a new battery.
                nIgnore = j

                ' GET OUT as soon as we get the first one because we
                ' don't care about what comes after it
                Exit For
            Next

        End If

        ''
        '' Now at this point we have the index that is pointing to the first
        '' object after the new battery event.  Now insert in order from that point

        ' flag whether or not we inserted it into the ordered list
        bRet = False

        ' to minimize the logic, we are going to
        ' go through each of the elements in the list.  For a charge event,
        ' we will always insert a charge event before the next element.
        ' For system event, we are going to compare its charge ID, and insert BEFORE the charge event
        ' only if it the charge event came 1st.  If the system event came first in the list for that date,
        ' then necessarily the charge event did come after the system event
        Try

            '' go through each item from 1st element to insert item after
            For i As Integer = nIgnore To (oeOneDate.ls.Count - 1) Step 1

                ' compare to see if we have a system or charge event
                If (oeOneDate.ls(i).typEvent = QuiQClubDataBase.QuiQClubRecordType.System) Then
                    ' we are looking at a system event - compare the charge IDs
                    ' to see where we should insert the event.  The charge ID tells us
                    ' which charge event has occurred when looking for system events

                    '' if equal, then we insert immediately
                    If (oeOneDate.ls(i).system.nChgEventNum >= ev.charge.nEventNum) Then

                        '' system event occurred BEFORE this could happen
                        oeOneDate.ls.Insert(i, ev)
                        bRet = True ' flag we succeeded

                        ' get out of here - we are done.
                        Exit For
                    End If
                Else
                    ' we have a charge event - compare the charge with the current
                    ' event to determine if we should insert before the system event
                    ' (insert) charge event if the event number of the charge event is greater
                    ' than the event number of the last charge event

                    ' if the charge event number of the current listing
                    ' is greater than the charge event number of the current
                    ' entry, then we will insert before the current entry
                    If (oeOneDate.ls(i).charge.nEventNum > ev.charge.nEventNum) Then

                        ' insert the candidate event prior to this event
                        oeOneDate.ls.Insert(i, ev)
                        bRet = True  ' flag we've succeeded

                        ' GET OUT !! we are done here
                        Exit For
                    End If

                End If

            Next


            ' if not inserted by this point, then it goes at the tail end of the list
            If (bRet = False) Then
                ' A charge event numbered above every system chargeID and every charge event
                ' already present ends up last for the day.
                oeOneDate.ls.Add(ev)
                bRet = True

            End If

        Catch ex

            Trace.WriteLine("Failed on InsertChargeEventIntoOrderedList function")
        End Try

        ' This dumps the whole day's list to the trace after every insert, so output grows with
        ' the square of the number of charge events in a day. For charge entries the system fields
        ' are defaults, so evWrite is read only for system entries.
        For i As Integer = 0 To (oeOneDate.ls.Count - 1) Step 1

            '' extract event to see what we got
            Dim evWrite As QuiQClubDataBase.SystemEventStruct = oeOneDate.ls(i).system

            If (oeOneDate.ls(i).typEvent = QuiQClubDataBase.QuiQClubRecordType.System) Then
                Trace.WriteLine(String.Format("Index {0} - System<{1}>, chargeID={2}", i, _
                                              oeOneDate.ls(i).system.nEventNum, _
                                              evWrite.nChgEventNum))
            ElseIf (oeOneDate.ls(i).typEvent = QuiQClubDataBase.QuiQClubRecordType.Charge) Then
                Trace.WriteLine(String.Format("Index {0} - Charge, chargeID={1}", i, _
                                              oeOneDate.ls(i).charge.nEventNum))
            End If
        Next

        Return bRet

    End Function

    ''' <summary>
    ''' Adds the ordered list to the end of the the one date ordered list
    ''' </summary>
    ''' <param name="oeOneDate">one list of events for a particular date</param>
    ''' <param name="oeTotal">list containing total of all ordered events</param>
    ''' <returns>returns true if the list is added.  False otherwise</returns>
    ''' <remarks></remarks>
    Private Function AddOrderedList(ByRef oeOneDate As UploadCharger.OrderedEventList, ByVal oeTotal As List(Of UploadCharger.OrderedEventList)) As Boolean

        '' OK if the date is there, then add it otherwise just return true and skip it
        If (Not (IsNothing(oeOneDate.ls))) Then
            oeTotal.Add(oeOneDate)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Go through the list of system events and put them in by date.
    ''' </summary>
    ''' <param name="strSN">serial number to which events appy to
    ''' Each event date has application to one and only one system
    ''' </param>
    ''' 
    ''' <param name="dictList">dictionary list entry - (sort of) a sorted arry that 
    ''' lists times and associates it with a particular element</param>
    ''' <param name="listSystemEvents">list of system events 
    ''' </param>
    ''' 
    ''' <returns></returns>
    ''' <remarks>
    ''' Each date we are going to put the date stamp information into those events
    ''' And each date is going to either have a new charger, or an existing one within
    ''' the list.
    ''' 
    ''' If by key the date has not been uncovered yet, then create this routine.  If by
    ''' key the datee has been uncovered, then it will be overwritten with more information
    ''' after the data has been merged
    ''' </remarks>
    Private Function OrganizeByDate(ByVal strSN As String,
                                    ByRef dictList As SortedDictionary(Of DateTime, QCGridAllView.PairedListings),
                                    ByRef listSystemEvents As List(Of QuiQClubDataBase.SystemEventStruct)) As Boolean
        Dim pairedList As New QCGridAllView.PairedListings
        Dim dt As New DateTime()                           ' date objecct to parse time
        Dim sysEvent As QuiQClubDataBase.SystemEventStruct ' used to temp store system events as we go through the loop

        ' go through the list of events we've found.  We want to go date by date
        ' so that we can insert the time events in the
        For Each sysEvent In listSystemEvents
            ' figure out the date for this listing
            '   *return is true if there is a valid date extracted
            '   *so far when uploading we only store the date and
            '    not the time

            '' initialize the date key that we are going to lookout for
            '' because we want to match up with the same date
            dt = DateTime.Now

            ' Events whose timeUpload cannot be extracted are skipped without any message.
            ' DateTime.Now is only a starting value that ExtractTime receives by reference.
            If (QuiQClubDataBase.ExtractTime(dt, sysEvent.timeUpload)) Then
                ' the data extract was succesful so we remove
                ' the time portion of the time to have the date
                '   *the reasoning behind this is comparing it with
                '    other entries 
                If (dictList.TryGetValue(dt, pairedList) = False) Then
                    '' if we don't find it, then create a new entry on the
                    ' list of times
                    '
                    ' if nothing exists yet, create a new entry on the list
                    ' do not create a listing for it - the system event
                    ' is in the front of each of the lists for each
                    ' date.  
                    pairedList = New QCGridAllView.PairedListings
                    ' A new day entry always starts with this event. The system pass runs first,
                    ' so system events are added ahead of any charge events for that day.
                    pairedList.system = New List(Of QuiQClubDataBase.SystemEventStruct)          ' add new array
                    pairedList.system.Add(sysEvent)
                    pairedList.dt = dt        ' save date representation

                    ' push into the child array of systems
                    dictList.Add(dt, pairedList)
                Else
                    ' we have already located the event and
                    ' know that the childSys array is already in place
                    ' check for null as a safeguard
                    If (IsNothing(pairedList.system) OrElse _
                        pairedList.system.Count < 1) Then
                        ' An existing but empty list is replaced. The outcome is the same as
                        ' adding to it.
                        pairedList.system = New List(Of QuiQClubDataBase.SystemEventStruct)
                    End If

                    '' if there is no summary event, then we are going to have
                    '' to create it at this point
                    pairedList.system.Add(sysEvent)
                    pairedList.dt = dt

                    '' whatever was picked up has changed
                    '' remove the old one and add the new one
                    '' - this is more efficient than Try Catching on an insert
                    dictList.Remove(dt)
                    ' The updated listing is stored back under the same key, so the dictionary
                    ' holds what was just added.
                    dictList.Add(dt, pairedList)

                End If
            End If

        Next
        ' Always returns True; a skipped event does not count as failure.
        Return True
    End Function

    ''' <summary>
    ''' Go through the list of charge events adding them to the correct date.
    ''' </summary>
    ''' <param name="strSN">serial number to which the ordering will take place</param>
    ''' <param name="dictList">dictionary containing the correct format of events</param>
    ''' <param name="listChargeEvents">list of charge events</param>
    ''' <returns>true if there is success</returns>
    ''' <remarks>
    ''' Each date we are going to put the date stamp information into those events
    ''' And each date is going to either have a new charger, or an existing one within
    ''' the list.
    ''' </remarks>
    Private Function OrganizeByDate(ByVal strSN As String,
                                    ByRef dictList As SortedDictionary(Of DateTime, QCGridAllView.PairedListings),
                                    ByRef listChargeEvents As List(Of QuiQClubDataBase.ChargeEventStruct)) As Boolean
        Dim pairedList As New QCGridAllView.PairedListings
        Dim chgEvent As QuiQClubDataBase.ChargeEventStruct
        Dim dt As DateTime                                          ' date object to parse time

        For Each chgEvent In listChargeEvents
            ' figure out the date for this listing
            '   *return is true if there is a valid date extracted
            '   *so far when uploading we only store the date and
            '    not the time
            dt = DateTime.Now
            ' Events whose timeUpload cannot be extracted are dropped, just as in the system
            ' overload.
            If (QuiQClubDataBase.ExtractTime(dt, chgEvent.timeUpload)) Then
                ' the data extract was succesful so we remove
                ' the time portion of the time to have the date
                '   *the reasoning behind this is comparing it with
                '    other entries 
                If (dictList.TryGetValue(dt, pairedList) = False) Then
                    '' if we don't find it, then create a new entry on the
                    ' list of times
                    '
                    ' if nothing exists yet, create a new entry on the list
                    ' do not create a listing for it - the system event
                    ' is in the front of each of the lists for each
                    ' date.
                    pairedList = New QCGridAllView.PairedListings()
                    ' Unlike the system overload, a new charge-only day leaves pairedList.dt unset.
                    pairedList.charge = New List(Of QuiQClubDataBase.ChargeEventStruct)       ' create the array
                    pairedList.charge.Add(chgEvent)

                    ' push into the child array of systems
                    dictList.Add(dt, pairedList)
                Else
                    ' we have already located the event and
                    ' know that the childSys array is already in place
                    If (IsNothing(pairedList.charge) OrElse _
                        pairedList.charge.Count < 1) Then
                        pairedList.charge = New List(Of QuiQClubDataBase.ChargeEventStruct)
                    End If

                    '' insert into the list
                    pairedList.charge.Add(chgEvent)

                    '' whatever was picked up has changed
                    '' remove the old one and add the new one
                    '' - this is more efficient than Try Catching on an insert
                    dictList.Remove(dt)
                    ' The updated listing is written back under the same key.
                    dictList.Add(dt, pairedList)

                End If
            End If
        Next

        ' Always returns True.
        Return True

    End Function

    ''' <summary>
    ''' Return true if the selection of replacing the SN in the charger with 
    ''' the selected SN is valid, and the checkbox indicating this is checked
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Private Function IsReplaceSN() As Boolean
        '' return true if the checkbox is enabled and the
        '' state of the checkbox is actually checked.
        If ((chkReplaceSN.Enabled = True) AndAlso _
            (chkReplaceSN.CheckState = CheckState.Checked)) Then
            ' Enabled is tested as well as CheckState, so a checked but disabled box does not
            ' trigger a rewrite.
            Return True

        Else
            Return False

        End If
    End Function

    ''' <summary>
    ''' Set the text in the label to indicate the 
    ''' serial number.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetConnectedChargerSN()
        Me.lblCurrSN.Text = "Currently connected charger S/N: " & m_strSN
    End Sub

    ''' <summary>
    ''' Enables or disables the check box depending upong
    ''' if the selected SN matches what we are connected to
    ''' or not.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateCheckboxSN()
        ' Runs after every selection change and after each file read, so the replace option always
        ' matches the current selection.
        Try

            Dim nIdx As Integer                 ' index into combo box
            Dim strSN As String         ' selected


            ' get the selected index
            nIdx = cbSerialNumber.SelectedIndex
            ' With no selection the index is -1 and Items(-1) throws. The catch logs it and the
            ' checkbox is left as it was.
            strSN = CStr(cbSerialNumber.Items(nIdx))

            ' if we've selected the .mdb file that matches the 
            ' charger that we are connected to, then disable
            ' this checkbox
            If (strSN = m_strSN) Then
                '
                ' DISABLE the SN replacement capability and
                ' uncheck it as well
                chkReplaceSN.CheckState = CheckState.Unchecked
                ' Rewriting the charger with its own serial number would change nothing, so the
                ' option is turned off.
                chkReplaceSN.Enabled = False
            Else

                ' we've not selected the current one so enable this
                chkReplaceSN.Enabled = True
            End If

        Catch Ex As Exception
            Trace.WriteLine(Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' SN has been changed - update the SN choice
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cbSerialNumber_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSerialNumber.SelectedIndexChanged
        UpdateCheckboxSN()
    End Sub

    ''' <summary>
    ''' Read in all of the SNs from the database and populate the 
    ''' list indicating which SN (system) is to be uploaded.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReadInData(ByVal strFileName As String)
        ' The worker is created only to satisfy the QuiQClubDataBase constructor and is never
        ' started here.
        Dim bgwrk As New System.ComponentModel.BackgroundWorker
        Dim db As QuiQClubDataBase = Nothing
        Dim bReadOK As Boolean
        Dim arrSN As List(Of String)
        Dim strSN As String
        Dim nIdx As Integer
        Dim ex As Exception

        Try
            ' initialize the database file
            '   *gathers up the data of current time for the database
            '    but does not filter on a particular S/N
            '   *create a background worker just because it is required
            '    but don't actually use it in this function 
            ''
            If (strFileName.ToLower.Trim = QuiQClubDataBase.GetFileName.ToLower.Trim) Then
                ' this is the current database
                db = m_db
            Else
                '' create a new database file because user wants to use it
                ' may not be the same as the one currently
                ' being used for unit programming
                db = New QuiQClubDataBase(strFileName, bgwrk)
            End If


            '' clear out serial number combo
            Me.cbSerialNumber.Items.Clear()


            '' populate the serial number list
            bReadOK = False
            ' Every serial number stored in the file is returned. Entries containing "charger" in
            ' any case, and blank entries, are kept out of the combo box.
            arrSN = db.ReadAllChargerSN(bReadOK)
            For i As Integer = 0 To (arrSN.Count - 1) Step 1
                '' extract current serial number
                strSN = arrSN.Item(i)

                '' now populate the list box early depending upon our 
                '' current serial number criteria
                Debug.Assert(strSN <> "Unnamed Table")

                '' if the serial number does not contain the string "charger"
                '' in it, then indicate this in the list
                If (InStr(strSN.ToLower, "charger", CompareMethod.Binary) <= 0) Then
                    '' do not enter this test condition if the string charger appears
                    '' in the serial number

                    '' put the serial number into the combo box
                    If (strSN.Trim = "") Then
                        ' skip empty serial numbers
                    Else
                        Trace.WriteLine("SN to put in list: " & strSN)
                        cbSerialNumber.Items.Add(strSN)
                    End If
                End If
            Next

            ''
            '' Now set the selection to the currently connected serial number
            '' so that we show the selected serial number connected
            '' to the charger, if found
            For i As Integer = 0 To (arrSN.Count - 1) Step 1
                ' This compares against the full list, including entries kept out of the combo. If
                ' the connected serial number was filtered out, FindStringExact returns -1 and the
                ' selection is cleared.
                If (m_strSN = arrSN.Item(i)) Then
                    '' get S/N that we are connected to
                    nIdx = cbSerialNumber.FindStringExact(m_strSN)

                    ' highlight this one that found
                    cbSerialNumber.SelectedIndex = nIdx
                    Exit For
                End If
            Next

            '' replace S/N only if the charger we are connected to is not
            '' listed in the file that we are looking at
            ''
            ' while we are doing this, lets set up the default functionality
            ' of the serial number swapping within the SN
            btnOK.Enabled = True

            '' show label indicating which charger we are connected to
            SetConnectedChargerSN()

            '' set the replace SN checkbox status based upon the name of the
            '' system that has been selected - same name disable the Replace S/N
            '' checkbox and uncheck
            UpdateCheckboxSN()
            Exit Sub

        Catch ex

            ' On failure the combo box may already be cleared, and OK keeps whatever state it had
            ' before.
            Trace.WriteLine(ex.Message)
        End Try
    End Sub

#End Region

End Class
