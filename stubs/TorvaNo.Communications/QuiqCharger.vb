' Stand-in for the charger classes of the charger maker's communication library (not to be had):
' AbstractCharger and QuiqCharger with its event records and code enums. Every call talks to the
' charger stand-in (ChargerDevice.vb) through the charger's protocol and port: it reads the
' charger's state, and a write changes it and saves it back to the state file.

Imports System.Text

Namespace TorvaNo.Communications

    ''' <summary>
    ''' A charger reached through a protocol at a slave address.
    ''' </summary>
    Public MustInherit Class AbstractCharger
        Private ReadOnly m_protocol As AbstractProtocol
        Private m_slave As Byte = 1

        Protected Sub New(ByVal protocol As AbstractProtocol)
            m_protocol = protocol
        End Sub

        ''' <summary>
        ''' The protocol the charger talks through; Protocol.Port is its serial port.
        ''' </summary>
        Public ReadOnly Property Protocol As AbstractProtocol
            Get
                Return m_protocol
            End Get
        End Property

        ''' <summary>
        ''' Modbus slave address of the charger (default 1).
        ''' </summary>
        Public Property Slave As Byte
            Get
                Return m_slave
            End Get
            Set(ByVal value As Byte)
                m_slave = value
            End Set
        End Property

        ''' <summary>
        ''' Software version of the connected charger (version 0, not valid, when none answers).
        ''' </summary>
        Public MustOverride ReadOnly Property Software As SoftwareVersion

        ''' <summary>
        ''' Makes the valid algorithm with this ID the default; PassSuccess, Failed when the charger
        ''' holds no such algorithm.
        ''' </summary>
        Public MustOverride Function SetDefaultAlgorithm(ByVal algId As Integer) As ProgrammingResult

        ''' <summary>
        ''' Forces the charge algorithm into state (-1 releases it, 0..31); Complete.
        ''' </summary>
        Public MustOverride Function SetNextRunningState(ByVal state As Integer) As ProgrammingResult

        ''' <summary>
        ''' Erases the charger's system-event log; Complete.
        ''' </summary>
        Public MustOverride Function ClearSystemEvents() As ProgrammingResult

        ''' <summary>
        ''' Erases the charger's charge-event log; Complete.
        ''' </summary>
        Public MustOverride Function ClearChargeEvents() As ProgrammingResult

        ''' <summary>
        ''' Logs a new battery (system event 0x41) stamped dt with the six-character code; Complete.
        ''' </summary>
        Public MustOverride Function NewBattery(ByVal dt As DateTime, ByVal code As String) As ProgrammingResult
    End Class

    ''' <summary>
    ''' The QuiQ charger: status, algorithm slots, event logs.
    ''' </summary>
    ''' <remarks>
    ''' A command returns NoChargerConnected when no charger answers and InvalidCharger when only
    ''' its bootloader runs.
    ''' </remarks>
    Public Class QuiqCharger
        Inherits AbstractCharger

#Region "Codes"
        ''' <summary>Charge status bits.</summary>
        <Flags()> _
        Public Enum ChargeStatus
            LESSTHAN80 = &H1
            ABOVE80 = &H2
            RESTING = &H4
            FINISHING = &H8
            EQUALIZATION = &H10
            COMPLETE = &H20
            INACTIVE = &H40
            POWERSUPPLY = &H80
        End Enum

        ''' <summary>Charge fault bits.</summary>
        <Flags()> _
        Public Enum ChargeFaults
            GALVENIA_FAULT = &H1
            BATT_HI_VOLT = &H2
            BATT_LO_VOLT = &H4
            BATT_TEMP_OOR = &H8
            OVERTEMP = &H10
            BAD_BATT = &H20
            TIME_OUT = &H40
        End Enum

        ''' <summary>Charge exception bits.</summary>
        <Flags()> _
        Public Enum ChargeExceptions
            ENTERCHARGE_ACBROWNOUTSTS = &H1
            ENTERCHARGE_ACOUTOFRANGESTS = &H2
            ENTERCHARGE_TEMPUNDERRANGESTS = &H4
            TEMPCUTOUTSTS = &H8
            THERMALSHUTDOWNSTS = &H10
            UNHANDLEDCHGEXCEPTION = &H20
            MAINTCYCLESTS = &H40
        End Enum

        ''' <summary>Program event codes (RawProgramEvent.nProgEventCode).</summary>
        Public Enum ProgEvents
            STARTCHARGE = &H1
            ENTERPROGCHARGE = &H2
            MONA = &H10
            MONB = &H11
            MONC = &H12
            TIMERA = &H20
            TIMERB = &H21
            TIMERC = &H22
            EXTALGDISABLE = &H30
            ACFAIL = &H31
            DCBATTOFFRANGE = &H32
            INTERNALWATCHDOGTO = &H40
            UNKNOWNEVT = &HFFFF
        End Enum

        ''' <summary>System event types (nEventType).</summary>
        Public Enum SystemEventType
            BATTERY_TAPPING = &H20
            ALGORITHM_SET = &H40
            NEW_BATT_DETECTED = &H41
        End Enum

        ''' <summary>What a charger lamp does.</summary>
        Public Enum LightActionSelection
            LightOff = 0
            LightOn = 1
            LightFlash = 2
        End Enum
#End Region

#Region "Event records"
        ''' <summary>
        ''' One charge event (60-byte record) with the lifetime totals at its end.
        ''' </summary>
        Public Class RawChargeEvent
            Public nEventNumber As Integer
            Public nEventType As Integer
            Public nSize As Integer
            Public nAlgID As Integer
            Public nAlgVerMajor As Integer
            Public nAlgVerMinor As Integer
            Public nChgStatusFinal As Integer
            Public nChgStatusCumulative As Integer
            Public nChgFaultsFinal As Integer
            Public nChgFaultsCumulative As Integer
            Public nChgExceptionsFinal As Integer
            Public nChgExceptionsCumulative As Integer
            Public nTerminationReason As Integer
            Public nBatteryVoltageFinal As Integer
            Public nInternalTemperatureFinal As Integer
            Public nBatteryTemperatureFinal As Integer
            Public nChgDurSecTens As Integer
            Public nAmpHours As Integer
            Public nTotChargeDurSecTens As Long
            Public nTotAmpHours As Long
            Public nTotCharges As Integer
            Public nTotCompleteCharges As Integer
            Public nTotCompleteEqCharges As Integer
            Public nTotTermAlgDisable As Integer
            Public nTotTermACFail As Integer
            Public nTotTermExtDisable As Integer
            Public nTotTermDCOutOfRange As Integer
            Public nTotMaintCycle As Integer
            Public nTotACBrownOuts As Integer
            Public nTotACOutOfRange As Integer
            Public nTotACUnderTemperature As Integer
            Public nTotThermalCutbacks As Integer
            Public nTotThermalShutdowns As Integer
            Public nTotLowBattVoltage As Integer
            Public nTotHighBattVoltage As Integer
            Public nTotFaultChgTimeout As Integer
            Public nTotFaultOverTemp As Integer
            Public nTotFaultBattDefective As Integer
            Public nTotFaultQuiQInternal As Integer
            Public nTotFaultBattTemp As Integer
            Public nPerCellFactor As Integer

            Friend Function Copy() As RawChargeEvent
                Return CType(MemberwiseClone(), RawChargeEvent)
            End Function
        End Class

        ''' <summary>
        ''' A system event as written to the charger: nSize - 4 data bytes. Bytes 0-1 date stamp
        ''' and 2-3 time stamp (high byte first), 4-5 charge event number (low byte first); type
        ''' 0x41: 6-11 battery code; types 0x40 and 0x20: 6-7 algorithm ID (low byte first), 8
        ''' algorithm major, 9 minor.
        ''' </summary>
        Public Class RawSystemEvent
            Public nEventNumber As Integer
            Public nEventType As Integer
            Public nSize As Integer
            Public data() As Byte
        End Class

        ''' <summary>
        ''' A system event as read from the charger.
        ''' </summary>
        Public Class RawGeneralSystemEvent
            Public nEventNumber As Integer
            Public nEventType As Integer
            Public nDateStamp As Integer
            Public nTimeStamp As Integer
            Public nLastChgEventNumber As Integer
            Public nAlgID As Integer
            Public nAlgVerMajor As Integer
            Public nAlgVerMinor As Integer
            Public strBatteryCode As String = ""

            Friend Function Copy() As RawGeneralSystemEvent
                Return CType(MemberwiseClone(), RawGeneralSystemEvent)
            End Function
        End Class

        ''' <summary>
        ''' A program event as read from the charger (nChgDuration in tens of seconds).
        ''' </summary>
        Public Class RawProgramEvent
            Public nProgEventNumber As Integer
            Public nProgEventType As Integer
            Public nProgEventSize As Integer
            Public nChgEventNum As Integer
            Public nAlgID As Integer
            Public nAlgVerMajor As Integer
            Public nAlgVerMinor As Integer
            Public nParserVerMajor As Integer
            Public nParserVerMinor As Integer
            Public nChgDuration As Integer
            Public nAlgState As Integer
            Public nProgEventCode As Integer
            Public nCounter As Integer

            Friend Function Copy() As RawProgramEvent
                Return CType(MemberwiseClone(), RawProgramEvent)
            End Function
        End Class
#End Region

        ''' <summary>Newest charge event number known when the last event read started.</summary>
        Public m_nLastChargeEvent As Integer
        ''' <summary>Newest system event number known when the last event read started.</summary>
        Public m_nLastSystemEvent As Integer

        Private m_bRunningUpload As Boolean
        Private ReadOnly m_listSystemEvents As New List(Of RawGeneralSystemEvent)
        Private ReadOnly m_listChargeEvents As New List(Of RawChargeEvent)
        Private ReadOnly m_listProgramEvents As New List(Of RawProgramEvent)
        Private m_strStatusSerial As String = ""
        Private m_nFirstNonZeroEventID As Integer

        Public Sub New(ByVal protocol As ModbusProtocol)
            MyBase.New(protocol)
        End Sub

        ''' <summary>
        ''' True while ProgrammerApp reads the events out of the charger.
        ''' </summary>
        Public ReadOnly Property IsRunningUpload As Boolean
            Get
                Return m_bRunningUpload
            End Get
        End Property

        ''' <summary>System events from the last event read (ProgrammerApp.GetEvents).</summary>
        Public ReadOnly Property SystemEvents As List(Of RawGeneralSystemEvent)
            Get
                Return m_listSystemEvents
            End Get
        End Property

        ''' <summary>Charge events from the last event read; empty when the key did not match.</summary>
        Public ReadOnly Property ChargeEvents As List(Of RawChargeEvent)
            Get
                Return m_listChargeEvents
            End Get
        End Property

        ''' <summary>Program events from the last event read.</summary>
        Public ReadOnly Property ProgramEvents As List(Of RawProgramEvent)
            Get
                Return m_listProgramEvents
            End Get
        End Property

        ''' <summary>
        ''' Serial number of the connected charger ("" when none answers).
        ''' </summary>
        Public ReadOnly Property SerialNumber As String
            Get
                SyncLock ChargerDevice.SyncRoot
                    Dim st As ChargerState = Protocol.Reach(Slave)
                    If st Is Nothing Then Return ""
                    Return st.Serial
                End SyncLock
            End Get
        End Property

        Public Overrides ReadOnly Property Software As SoftwareVersion
            Get
                SyncLock ChargerDevice.SyncRoot
                    Dim st As ChargerState = Protocol.Reach(Slave)
                    If st Is Nothing Then Return New SoftwareVersion
                    Return st.Version()
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' Runs command on the charger's state when the charger's application (or, with
        ''' bAllowBootloader, its bootloader) answers, and saves the state when the command
        ''' succeeded.
        ''' </summary>
        Private Function RunCommand(ByVal command As Func(Of ChargerState, ProgrammingResult), Optional ByVal bAllowBootloader As Boolean = False) As ProgrammingResult
            SyncLock ChargerDevice.SyncRoot
                Dim st As ChargerState = Protocol.Reach(Slave)
                If st Is Nothing Then Return ProgrammingResult.NoChargerConnected
                If st.Bootloader AndAlso Not bAllowBootloader Then Return ProgrammingResult.InvalidCharger
                Dim result As ProgrammingResult = command(st)
                If result = ProgrammingResult.PassSuccess OrElse result = ProgrammingResult.Complete OrElse result = ProgrammingResult.Success Then
                    ChargerDevice.Save()
                End If
                Return result
            End SyncLock
        End Function

        Public Overrides Function SetDefaultAlgorithm(ByVal algId As Integer) As ProgrammingResult
            Return RunCommand(Function(st)
                                  Dim target As SlotRecord = Array.Find(st.Slots, Function(s) s.valid AndAlso s.id = algId)
                                  If target Is Nothing Then Return ProgrammingResult.Failed
                                  For Each slot As SlotRecord In st.Slots
                                      slot.selected = slot Is target
                                  Next
                                  Return ProgrammingResult.PassSuccess
                              End Function)
        End Function

        Public Overrides Function SetNextRunningState(ByVal state As Integer) As ProgrammingResult
            Return RunCommand(Function(st)
                                  If state < -1 OrElse state > 31 Then Return ProgrammingResult.Failed
                                  st.NextState = state
                                  If state >= 0 Then st.Active.nAlgState = state
                                  Return ProgrammingResult.Complete
                              End Function)
        End Function

        Public Overrides Function ClearSystemEvents() As ProgrammingResult
            Return RunCommand(Function(st)
                                  st.SystemEvents.Clear()
                                  Return ProgrammingResult.Complete
                              End Function)
        End Function

        Public Overrides Function ClearChargeEvents() As ProgrammingResult
            Return RunCommand(Function(st)
                                  st.ChargeEvents.Clear()
                                  Return ProgrammingResult.Complete
                              End Function)
        End Function

        ''' <summary>
        ''' Erases the charger's program-event log; Complete.
        ''' </summary>
        Public Function ClearProgramEvents() As ProgrammingResult
            Return RunCommand(Function(st)
                                  st.ProgramEvents.Clear()
                                  Return ProgrammingResult.Complete
                              End Function)
        End Function

        Public Overrides Function NewBattery(ByVal dt As DateTime, ByVal code As String) As ProgrammingResult
            Return RunCommand(Function(st)
                                  If code Is Nothing OrElse code.Length <> 6 OrElse code.Contains(" ") Then Return ProgrammingResult.Failed
                                  Dim ev As RawGeneralSystemEvent = NewSystemEvent(st.LastSystemEvent() + 1, SystemEventType.NEW_BATT_DETECTED, dt, st.LastChargeEvent())
                                  ev.strBatteryCode = code
                                  st.PutSystemEvent(ev)
                                  Return ProgrammingResult.Complete
                              End Function)
        End Function

        ''' <summary>
        ''' Logs that algorithm algId verHi.verLo was set (system event 0x40) stamped dt, numbered
        ''' after nLastSysEvent (or after the charger's newest, if newer), with the charge event
        ''' number nLastChgEvent; PassSuccess.
        ''' </summary>
        Public Function SetAlgSystemEvent(ByVal dt As DateTime, ByVal nLastSysEvent As Integer, ByVal nLastChgEvent As Integer, _
                                          ByVal algId As Integer, ByVal verHi As Integer, ByVal verLo As Integer) As ProgrammingResult
            Return RunCommand(Function(st)
                                  Dim ev As RawGeneralSystemEvent = NewSystemEvent(Math.Max(nLastSysEvent, st.LastSystemEvent()) + 1, SystemEventType.ALGORITHM_SET, dt, nLastChgEvent)
                                  ev.nAlgID = algId
                                  ev.nAlgVerMajor = verHi
                                  ev.nAlgVerMinor = verLo
                                  st.PutSystemEvent(ev)
                                  Return ProgrammingResult.PassSuccess
                              End Function)
        End Function

        ''' <summary>
        ''' A system event numbered nNumber of the given type, stamped dt, after charge event
        ''' nLastChgEvent.
        ''' </summary>
        Private Shared Function NewSystemEvent(ByVal nNumber As Integer, ByVal nType As Integer, ByVal dt As DateTime, ByVal nLastChgEvent As Integer) As RawGeneralSystemEvent
            Dim ev As New RawGeneralSystemEvent
            ev.nEventNumber = nNumber
            ev.nEventType = nType
            ev.nDateStamp = TorvaNo.Utilities.DateStamp(dt)
            ev.nTimeStamp = TorvaNo.Utilities.TimeStamp(dt)
            ev.nLastChgEventNumber = nLastChgEvent
            Return ev
        End Function

        ''' <summary>
        ''' Writes one system event into the charger's log (replacing one with the same number);
        ''' PassSuccess (0), Failed when its data does not fit its type.
        ''' </summary>
        Public Function SetSystemEvent(ByVal ev As RawSystemEvent) As ProgrammingResult
            Return RunCommand(Function(st)
                                  Dim nNeeded As Integer
                                  Select Case ev.nEventType
                                      Case SystemEventType.NEW_BATT_DETECTED
                                          nNeeded = 12
                                      Case SystemEventType.ALGORITHM_SET, SystemEventType.BATTERY_TAPPING
                                          nNeeded = 10
                                      Case Else
                                          Return ProgrammingResult.Failed
                                  End Select
                                  If ev.data Is Nothing OrElse ev.data.Length < nNeeded Then Return ProgrammingResult.Failed
                                  Dim rec As New RawGeneralSystemEvent
                                  rec.nEventNumber = ev.nEventNumber
                                  rec.nEventType = ev.nEventType
                                  rec.nDateStamp = ev.data(0) * 256 + ev.data(1)
                                  rec.nTimeStamp = ev.data(2) * 256 + ev.data(3)
                                  rec.nLastChgEventNumber = ev.data(4) + ev.data(5) * 256
                                  If ev.nEventType = SystemEventType.NEW_BATT_DETECTED Then
                                      rec.strBatteryCode = Encoding.ASCII.GetString(ev.data, 6, 6).TrimEnd(ControlChars.NullChar)
                                  Else
                                      rec.nAlgID = ev.data(6) + ev.data(7) * 256
                                      rec.nAlgVerMajor = ev.data(8)
                                      rec.nAlgVerMinor = ev.data(9)
                                  End If
                                  st.PutSystemEvent(rec)
                                  Return ProgrammingResult.PassSuccess
                              End Function)
        End Function

        ''' <summary>
        ''' Writes one charge event into the charger's log (replacing one with the same number);
        ''' PassSuccess (0).
        ''' </summary>
        Public Function SetChargeEvent(ByVal ev As RawChargeEvent) As ProgrammingResult
            Return RunCommand(Function(st)
                                  st.PutChargeEvent(ev.Copy())
                                  Return ProgrammingResult.PassSuccess
                              End Function)
        End Function

        ''' <summary>
        ''' Gives the connected charger the serial number sn; False when no charger's application
        ''' answers or sn is empty.
        ''' </summary>
        Public Function RewriteSerialNumber(ByVal sn As String) As Boolean
            Return RunCommand(Function(st)
                                  If String.IsNullOrEmpty(sn) OrElse sn.Trim <> sn Then Return ProgrammingResult.Failed
                                  st.Serial = sn
                                  Return ProgrammingResult.PassSuccess
                              End Function) = ProgrammingResult.PassSuccess
        End Function

#Region "Used by ChargerStatusApp and ProgrammerApp"
        ''' <summary>
        ''' One status read.
        ''' </summary>
        Friend Function ReadStatus() As ChargerStatus
            SyncLock ChargerDevice.SyncRoot
                Dim st As ChargerState = Protocol.Reach(Slave)
                If st Is Nothing Then
                    m_strStatusSerial = ""
                    m_nFirstNonZeroEventID = 0
                    Return New ChargerStatus
                End If
                Dim status As ChargerStatus = st.Active.Copy()
                status.AlgorithmList = New AlgorithmSlotList
                status.SerialNumber = st.Serial
                status.nHardwareVersion = st.Hardware
                status.Software = st.Version()
                status.bValidActiveCharge = st.Active.bValidActiveCharge AndAlso status.Software.Major >= 3
                If st.Serial <> m_strStatusSerial Then
                    m_strStatusSerial = st.Serial
                    m_nFirstNonZeroEventID = 0
                End If
                If st.Bootloader Then
                    status.ChargerState = ChargerStatus.ChargerConnect.ChargerTethered
                    status.bValidActiveCharge = False
                    Return status
                End If
                status.ChargerState = ChargerStatus.ChargerConnect.ChargerConnected
                For Each slot As SlotRecord In st.Slots
                    status.AlgorithmList.Add(New AlgorithmSlot(slot.index, slot.id, slot.hi, slot.lo, slot.valid, slot.selected))
                Next
                If st.ChargeEvents.Count > 0 Then
                    status.nFirstChargeEvent = st.ChargeEvents(0).nEventNumber
                    status.nLastChargeEvent = st.LastChargeEvent()
                End If
                If st.SystemEvents.Count > 0 Then
                    status.nFirstSystemEvent = st.SystemEvents(0).nEventNumber
                    status.nLastSystemEvent = st.LastSystemEvent()
                End If
                If m_nFirstNonZeroEventID = 0 AndAlso status.nEventID <> 0 Then m_nFirstNonZeroEventID = status.nEventID
                status.nFirstNonZeroEventID = m_nFirstNonZeroEventID
                Return status
            End SyncLock
        End Function

        ''' <summary>
        ''' Starts an event read: empties the read-out lists and notes the newest event numbers.
        ''' </summary>
        Friend Sub BeginUpload(ByVal status As ChargerStatus)
            m_listSystemEvents.Clear()
            m_listChargeEvents.Clear()
            m_listProgramEvents.Clear()
            m_nLastChargeEvent = status.nLastChargeEvent
            m_nLastSystemEvent = status.nLastSystemEvent
            m_bRunningUpload = True
        End Sub

        Friend Sub EndUpload()
            m_bRunningUpload = False
        End Sub

        ''' <summary>
        ''' Reads one of the charger's logs into its read-out list: 0 system, 1 program, 2 charge
        ''' events (charge events only with the library's key: WrongKeyEncrypt otherwise).
        ''' </summary>
        Friend Function ReadEventLog(ByVal nLog As Integer) As ProgrammingResult
            SyncLock ChargerDevice.SyncRoot
                Dim st As ChargerState = Protocol.Reach(Slave)
                If st Is Nothing Then Return ProgrammingResult.NoChargerConnected
                If st.Bootloader Then Return ProgrammingResult.InvalidCharger
                Select Case nLog
                    Case 0
                        m_listSystemEvents.AddRange(st.SystemEvents.ConvertAll(Function(ev) ev.Copy()))
                    Case 1
                        m_listProgramEvents.AddRange(st.ProgramEvents.ConvertAll(Function(ev) ev.Copy()))
                    Case Else
                        If st.Key <> ChargerDevice.LIBRARY_KEY Then Return ProgrammingResult.WrongKeyEncrypt
                        m_listChargeEvents.AddRange(st.ChargeEvents.ConvertAll(Function(ev) ev.Copy()))
                End Select
                Return ProgrammingResult.Success
            End SyncLock
        End Function

        ''' <summary>
        ''' Programming software: step 0 erases the software (the charger drops to its
        ''' bootloader), the last step installs version and restarts the application. A file
        ''' with SoftwareLow images needs the low-memory chip.
        ''' </summary>
        Friend Function ProgramSoftwareStep(ByVal file As EncFile, ByVal bFirst As Boolean, ByVal bLast As Boolean) As ProgrammingResult
            Return RunCommand(Function(st)
                                  If file.SoftwareLow.Count > 0 AndAlso Not st.LowMemory Then Return ProgrammingResult.InvalidCharger
                                  If bFirst Then
                                      st.Bootloader = True
                                      st.SoftwareValid = False
                                  End If
                                  If bLast Then
                                      st.Software = If(file.Software.Count > 0, file.Software(0), file.SoftwareLow(0)).version
                                      st.SoftwareValid = True
                                      st.Bootloader = False
                                  End If
                                  Return ProgrammingResult.Success
                              End Function, True)
        End Function

        ''' <summary>
        ''' Writes one algorithm into the slot holding the same algorithm ID, else into the first
        ''' empty slot; Full when there is none. Needs valid running software.
        ''' </summary>
        Friend Function ProgramAlgorithm(ByVal row As EncFile.AlgorithmRow) As ProgrammingResult
            Return RunCommand(Function(st)
                                  If Not st.SoftwareValid Then Return ProgrammingResult.InvalidCharger
                                  Dim target As SlotRecord = Array.Find(st.Slots, Function(s) s.valid AndAlso s.id = row.algId)
                                  If target Is Nothing Then target = Array.Find(st.Slots, Function(s) Not s.valid)
                                  If target Is Nothing Then Return ProgrammingResult.Full
                                  If Not target.valid Then target.selected = False
                                  target.id = row.algId
                                  target.hi = row.verHi
                                  target.lo = row.verLo
                                  target.valid = True
                                  target.good = True
                                  Return ProgrammingResult.Success
                              End Function)
        End Function

        ''' <summary>
        ''' Empties the slot of the given algorithm (if it still holds it).
        ''' </summary>
        Friend Function RemoveAlgorithm(ByVal slot As AlgorithmSlot) As ProgrammingResult
            Return RunCommand(Function(st)
                                  If slot.Index >= 0 AndAlso slot.Index < ChargerState.NUM_SLOTS Then
                                      Dim rec As SlotRecord = st.Slots(slot.Index)
                                      If rec.valid AndAlso rec.id = slot.Id Then rec.Clear()
                                  End If
                                  Return ProgrammingResult.Success
                              End Function)
        End Function
#End Region

    End Class

End Namespace
