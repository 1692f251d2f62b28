' Stand-in for the charger itself (the device behind the charger maker's communication library,
' neither of which is to be had): one in-process charger whose state lives in a plain text file.
'
' ================================ Charger state file ================================
' The environment variable TELNERIO_CHARGER names the file. No variable, or no such file: no
' charger is connected and no serial port exists (AbstractPort.GetPortNames is empty).
' The file is read again whenever it changes on disk (checked at every charger access, i.e. at
' least once a second while TelneRio polls), and every write the program makes (programming,
' delete, default algorithm, clear events, new battery, next state, event writes, serial number)
' is saved back into it in this same format. Comments and unknown lines are not kept on saving.
'
' Lines: blank lines and lines starting with # are ignored. Names are not case-sensitive.
' Numbers are decimal (or 0x hex), decimals use ".", booleans are 1/0 (or True/False).
'
'   NAME=value                    a scalar (value runs to the end of the line)
'   KIND name=value name=value    a record (values contain no spaces; missing fields are 0/empty)
'
' Scalars (default in brackets):
'   PORTS=COM1,COM3     serial ports the PC has, comma separated [the PORT alone]. A name holding
'                       "DQ" or "X" is taken by TelneRio for the USB dongle and makes it ask for
'                       the port at start-up.
'   PORT=COM3           the port the charger is on. It answers only when the program's port
'                       setting (PORTNAME) is this port; the other line settings are kept but not
'                       compared.
'   SLAVE=1             Modbus slave address the charger answers to [1]; the library's default is 1
'                       (TelneRio's -SLAVE n changes it).
'   SERIAL=DQCM01234    serial number
'   SOFTWARE=3.1.0.12   software version: four parts = new type Major.Minor.Var.Build, two parts =
'                       old type Hi.Lo (e.g. 2.7)
'   SOFTWAREVALID=1     the software image is valid [1]
'   BOOTLOADER=0        1: only the bootloader runs [0] (status ChargerTethered: software must be
'                       reloaded; no slots, no events, no application commands)
'   HARDWARE=1280       hardware code; bits 7-11 give the model (TelneRio's StatusStrings.GetHWInfo)
'   LOWMEMORY=1         the larger chip is fitted [1] (ModbusProtocol.IsLowMemoryValid; needed for
'                       SoftwareLow images)
'   KEY=5A3C91E7        the charger's key [the library's key, 5A3C91E7]. Charge events are read
'                       (ProgrammerApp.GetEvents) only when it equals the library's key
'                       (ChargerDevice.LIBRARY_KEY); otherwise the read ends WrongKeyEncrypt.
'   NEXTSTATE=-1        last state forced by SetNextRunningState (-1..31) [-1]
'
' Records:
'   SLOT index=0 id=12 hi=3 lo=4 valid=1 selected=1 good=1
'                       algorithm slot 0..9 (slots not listed are empty): algorithm ID, version
'                       hi.lo (shown AlgID12-v3.04), holds a valid algorithm, is the default one,
'                       good=0 marks its image corrupt (ModbusProtocol.GetGoodFlags) [good=1]
'   CHARGEEVENT   field=value ...   one charge event; fields as QuiqCharger.RawChargeEvent
'                 (nEventNumber nEventType nSize nAlgID nAlgVerMajor nAlgVerMinor nChgStatusFinal
'                 nChgStatusCumulative nChgFaultsFinal nChgFaultsCumulative nChgExceptionsFinal
'                 nChgExceptionsCumulative nTerminationReason nBatteryVoltageFinal
'                 nInternalTemperatureFinal nBatteryTemperatureFinal nChgDurSecTens nAmpHours
'                 nTotChargeDurSecTens nTotAmpHours nTotCharges nTotCompleteCharges
'                 nTotCompleteEqCharges nTotTermAlgDisable nTotTermACFail nTotTermExtDisable
'                 nTotTermDCOutOfRange nTotMaintCycle nTotACBrownOuts nTotACOutOfRange
'                 nTotACUnderTemperature nTotThermalCutbacks nTotThermalShutdowns
'                 nTotLowBattVoltage nTotHighBattVoltage nTotFaultChgTimeout nTotFaultOverTemp
'                 nTotFaultBattDefective nTotFaultQuiQInternal nTotFaultBattTemp nPerCellFactor)
'   SYSTEMEVENT   field=value ...   one system event; fields as QuiqCharger.RawGeneralSystemEvent
'                 (nEventNumber nEventType nDateStamp nTimeStamp nLastChgEventNumber nAlgID
'                 nAlgVerMajor nAlgVerMinor strBatteryCode). nEventType: 0x41 (65) new battery,
'                 0x40 (64) algorithm set, 0x20 (32) battery tapping / ending algorithm.
'   PROGRAMEVENT  field=value ...   one program event; fields as QuiqCharger.RawProgramEvent
'                 (nProgEventNumber nProgEventType nProgEventSize nChgEventNum nAlgID nAlgVerMajor
'                 nAlgVerMinor nParserVerMajor nParserVerMinor nChgDuration nAlgState
'                 nProgEventCode nCounter); nProgEventCode is a QuiqCharger.ProgEvents value.
'   ACTIVE        field=value ...   live readings of the active charge; fields as ChargerStatus
'                 (bValidActiveCharge nEventID nAlgState nDurationSec nTerminationReason
'                 nChargeStatus nChgFltPattern nChgExceptions nStackSpaceRemaining
'                 dVoltageBattFiltered dVoltageTempCompBatt dCurrentSenseFiltered DCCurrent
'                 dVoltageRef dCurrentRef nPerCellFactor dInternalTempC dBatteryTempC
'                 nBatteryTempRaw dAmpHours dGeneralAH). May be split over several lines.
'                 The readings count as valid only with software 3 or higher.
'
' Raw units (as the charger keeps them): amp-hours Q2 (raw / 4), temperatures signed Q5 (raw /
' 32), durations in tens of seconds (nChgDurSecTens, nTotChargeDurSecTens, nChgDuration), battery
' voltage raw / 1024 / (nPerCellFactor / 65536), per-cell factor 16.16 fixed point.
' Date stamp = (year - 2000) * 512 + month * 32 + day; time stamp = hour * 2048 + minute * 32 +
' second \ 2 (e.g. 2024-05-01 13:45:10 gives 12449 and 28069).
' Bit values of the patterns: QuiqCharger.ChargeStatus, .ChargeFaults, .ChargeExceptions.
' The status derives the first/last charge and system event numbers from the event records.
' New events the charger writes itself (new battery, algorithm set) get the next number after the
' newest event of their kind.
' ====================================================================================

Imports System.Globalization
Imports System.IO
Imports System.Reflection

Namespace TorvaNo.Communications

    ''' <summary>
    ''' The one charger of this process: its state, loaded from and saved to the state file.
    ''' </summary>
    ''' <remarks>Every access holds SyncRoot, so callers on the UI thread and the workers take turns.</remarks>
    Friend NotInheritable Class ChargerDevice

        Friend Const ENVIRONMENT_VARIABLE As String = "TELNERIO_CHARGER"
        ''' <summary>
        ''' This library's key: the charger's KEY must match it for its charge events to be read.
        ''' </summary>
        Friend Const LIBRARY_KEY As String = "5A3C91E7"

        Friend Shared ReadOnly SyncRoot As New Object

        Private Shared m_state As ChargerState
        Private Shared m_path As String
        Private Shared m_stamp As DateTime
        Private Shared m_length As Long

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The charger's state, read again when the file changed; Nothing when there is no file.
        ''' Call while holding SyncRoot.
        ''' </summary>
        Friend Shared Function Current() As ChargerState
            Dim path As String = Environment.GetEnvironmentVariable(ENVIRONMENT_VARIABLE)
            If String.IsNullOrEmpty(path) OrElse Not File.Exists(path) Then
                m_state = Nothing
                m_path = Nothing
                Return Nothing
            End If
            Try
                Dim fi As New FileInfo(path)
                If m_state Is Nothing OrElse path <> m_path OrElse fi.LastWriteTimeUtc <> m_stamp OrElse fi.Length <> m_length Then
                    m_state = ChargerState.Parse(File.ReadAllLines(path))
                    m_path = path
                    m_stamp = fi.LastWriteTimeUtc
                    m_length = fi.Length
                End If
            Catch ex As IOException
                ' Being written by someone else: keep what was read last.
                Trace.WriteLine("Charger state file: " & ex.Message)
            End Try
            Return m_state
        End Function

        ''' <summary>
        ''' Writes the state back to its file. Call while holding SyncRoot, after Current.
        ''' </summary>
        Friend Shared Sub Save()
            If m_state Is Nothing OrElse m_path Is Nothing Then Return
            File.WriteAllLines(m_path, m_state.Format())
            Dim fi As New FileInfo(m_path)
            m_stamp = fi.LastWriteTimeUtc
            m_length = fi.Length
        End Sub

    End Class

    ''' <summary>
    ''' One algorithm slot as the charger keeps it.
    ''' </summary>
    Friend Class SlotRecord
        Public index As Integer
        Public id As Integer
        Public hi As Integer
        Public lo As Integer
        Public valid As Boolean
        Public selected As Boolean
        Public good As Boolean = True

        Friend Sub Clear()
            id = 0
            hi = 0
            lo = 0
            valid = False
            selected = False
            good = True
        End Sub
    End Class

    ''' <summary>
    ''' Everything the charger keeps (see the format at the top of this file).
    ''' </summary>
    Friend Class ChargerState
        Friend Const NUM_SLOTS As Integer = 10

        Public Ports As New List(Of String)
        Public Port As String = ""
        Public Slave As Integer = 1
        Public Serial As String = ""
        Public Software As String = ""
        Public SoftwareValid As Boolean = True
        Public Bootloader As Boolean
        Public Hardware As Integer
        Public LowMemory As Boolean = True
        Public Key As String = ChargerDevice.LIBRARY_KEY
        Public NextState As Integer = -1
        Public Slots(NUM_SLOTS - 1) As SlotRecord
        Public ChargeEvents As New List(Of QuiqCharger.RawChargeEvent)
        Public SystemEvents As New List(Of QuiqCharger.RawGeneralSystemEvent)
        Public ProgramEvents As New List(Of QuiqCharger.RawProgramEvent)
        ''' <summary>Live readings; only the ChargerStatus.ActiveFieldGroups are used.</summary>
        Public Active As New ChargerStatus

        Friend Sub New()
            For i As Integer = 0 To NUM_SLOTS - 1
                Slots(i) = New SlotRecord
                Slots(i).index = i
            Next
        End Sub

        ''' <summary>
        ''' The software version, valid only while the application runs.
        ''' </summary>
        Friend Function Version() As SoftwareVersion
            Return SoftwareVersion.Parse(Software, SoftwareValid AndAlso Not Bootloader)
        End Function

        Friend Function LastChargeEvent() As Integer
            Dim n As Integer = 0
            For Each ev As QuiqCharger.RawChargeEvent In ChargeEvents
                n = Math.Max(n, ev.nEventNumber)
            Next
            Return n
        End Function

        Friend Function LastSystemEvent() As Integer
            Dim n As Integer = 0
            For Each ev As QuiqCharger.RawGeneralSystemEvent In SystemEvents
                n = Math.Max(n, ev.nEventNumber)
            Next
            Return n
        End Function

        ''' <summary>
        ''' Adds a charge event, replacing one with the same number; the log stays in number order.
        ''' </summary>
        Friend Sub PutChargeEvent(ByVal ev As QuiqCharger.RawChargeEvent)
            ChargeEvents.RemoveAll(Function(x) x.nEventNumber = ev.nEventNumber)
            ChargeEvents.Add(ev)
            ChargeEvents.Sort(Function(a, b) a.nEventNumber.CompareTo(b.nEventNumber))
        End Sub

        ''' <summary>
        ''' Adds a system event, replacing one with the same number; the log stays in number order.
        ''' </summary>
        Friend Sub PutSystemEvent(ByVal ev As QuiqCharger.RawGeneralSystemEvent)
            SystemEvents.RemoveAll(Function(x) x.nEventNumber = ev.nEventNumber)
            SystemEvents.Add(ev)
            SystemEvents.Sort(Function(a, b) a.nEventNumber.CompareTo(b.nEventNumber))
        End Sub

        Friend Shared Function Parse(ByVal lines() As String) As ChargerState
            Dim st As New ChargerState
            Dim activeSeen As Boolean = False
            For nLine As Integer = 0 To lines.Length - 1
                Dim line As String = lines(nLine).Trim
                If line = "" OrElse line.StartsWith("#") Then Continue For
                Try
                    Dim kind As String = ""
                    Dim pairs As New List(Of KeyValuePair(Of String, String))
                    If RecordText.SplitRecord(line, kind, pairs) Then
                        Select Case kind.ToUpperInvariant
                            Case "SLOT"
                                Dim slot As New SlotRecord
                                RecordText.SetFields(slot, pairs)
                                If slot.index < 0 OrElse slot.index >= NUM_SLOTS Then Throw New FormatException("slot index out of 0..9")
                                st.Slots(slot.index) = slot
                            Case "CHARGEEVENT"
                                Dim ev As New QuiqCharger.RawChargeEvent
                                RecordText.SetFields(ev, pairs)
                                st.ChargeEvents.Add(ev)
                            Case "SYSTEMEVENT"
                                Dim ev As New QuiqCharger.RawGeneralSystemEvent
                                RecordText.SetFields(ev, pairs)
                                st.SystemEvents.Add(ev)
                            Case "PROGRAMEVENT"
                                Dim ev As New QuiqCharger.RawProgramEvent
                                RecordText.SetFields(ev, pairs)
                                st.ProgramEvents.Add(ev)
                            Case "ACTIVE"
                                For Each pair As KeyValuePair(Of String, String) In pairs
                                    If Not Array.Exists(ChargerStatus.ActiveFieldGroups, Function(group) Array.Exists(group, Function(f) String.Equals(f, pair.Key, StringComparison.OrdinalIgnoreCase))) Then
                                        Throw New FormatException("not a live reading: " & pair.Key)
                                    End If
                                Next
                                RecordText.SetFields(st.Active, pairs)
                            Case Else
                                Throw New FormatException("unknown record " & kind)
                        End Select
                    Else
                        st.SetScalar(kind, line.Substring(line.IndexOf("="c) + 1).Trim)
                    End If
                Catch ex As Exception
                    Trace.WriteLine(String.Format("Charger state file line {0} skipped: {1}", nLine + 1, ex.Message))
                End Try
            Next
            st.ChargeEvents.Sort(Function(a, b) a.nEventNumber.CompareTo(b.nEventNumber))
            st.SystemEvents.Sort(Function(a, b) a.nEventNumber.CompareTo(b.nEventNumber))
            st.ProgramEvents.Sort(Function(a, b) a.nProgEventNumber.CompareTo(b.nProgEventNumber))
            Return st
        End Function

        Private Sub SetScalar(ByVal name As String, ByVal value As String)
            Select Case name.ToUpperInvariant
                Case "PORTS"
                    Ports.Clear()
                    For Each p As String In value.Split(","c)
                        If p.Trim <> "" Then Ports.Add(p.Trim)
                    Next
                Case "PORT" : Port = value
                Case "SLAVE" : Slave = CInt(RecordText.ParseValue(value, GetType(Integer)))
                Case "SERIAL" : Serial = value
                Case "SOFTWARE" : Software = value
                Case "SOFTWAREVALID" : SoftwareValid = CBool(RecordText.ParseValue(value, GetType(Boolean)))
                Case "BOOTLOADER" : Bootloader = CBool(RecordText.ParseValue(value, GetType(Boolean)))
                Case "HARDWARE" : Hardware = CInt(RecordText.ParseValue(value, GetType(Integer)))
                Case "LOWMEMORY" : LowMemory = CBool(RecordText.ParseValue(value, GetType(Boolean)))
                Case "KEY" : Key = value
                Case "NEXTSTATE" : NextState = CInt(RecordText.ParseValue(value, GetType(Integer)))
                Case Else
                    Throw New FormatException("unknown name " & name)
            End Select
        End Sub

        Friend Function Format() As List(Of String)
            Dim lines As New List(Of String)
            lines.Add("# TelneRio charger stand-in state (format: top of stubs/TorvaNo.Communications/ChargerDevice.vb)")
            If Ports.Count > 0 Then lines.Add("PORTS=" & String.Join(",", Ports))
            lines.Add("PORT=" & Port)
            lines.Add("SLAVE=" & Slave)
            lines.Add("SERIAL=" & Serial)
            lines.Add("SOFTWARE=" & Software)
            lines.Add("SOFTWAREVALID=" & RecordText.FormatValue(SoftwareValid))
            lines.Add("BOOTLOADER=" & RecordText.FormatValue(Bootloader))
            lines.Add("HARDWARE=" & Hardware)
            lines.Add("LOWMEMORY=" & RecordText.FormatValue(LowMemory))
            lines.Add("KEY=" & Key)
            lines.Add("NEXTSTATE=" & NextState)
            For Each slot As SlotRecord In Slots
                If slot.valid OrElse slot.selected OrElse Not slot.good OrElse slot.id <> 0 Then
                    lines.Add("SLOT " & RecordText.FormatFields(slot, False))
                End If
            Next
            For Each ev As QuiqCharger.RawChargeEvent In ChargeEvents
                lines.Add("CHARGEEVENT " & RecordText.FormatFields(ev, True))
            Next
            For Each ev As QuiqCharger.RawGeneralSystemEvent In SystemEvents
                lines.Add("SYSTEMEVENT " & RecordText.FormatFields(ev, True))
            Next
            For Each ev As QuiqCharger.RawProgramEvent In ProgramEvents
                lines.Add("PROGRAMEVENT " & RecordText.FormatFields(ev, True))
            Next
            For Each group As String() In ChargerStatus.ActiveFieldGroups
                lines.Add("ACTIVE " & RecordText.FormatFields(Active, False, group))
            Next
            Return lines
        End Function
    End Class

    ''' <summary>
    ''' Reading and writing "KIND name=value ..." records onto the public fields of an object.
    ''' </summary>
    Friend Module RecordText

        Private Const FIELD_FLAGS As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase

        ''' <summary>
        ''' Splits a record line into its kind and name=value pairs. For a scalar line (NAME=value)
        ''' it gives only the name in kind and returns False.
        ''' </summary>
        Friend Function SplitRecord(ByVal line As String, ByRef kind As String, ByVal pairs As List(Of KeyValuePair(Of String, String))) As Boolean
            Dim parts() As String = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If parts(0).Contains("=") Then
                kind = parts(0).Substring(0, parts(0).IndexOf("="c)).Trim
                Return False
            End If
            kind = parts(0)
            For i As Integer = 1 To parts.Length - 1
                Dim nEq As Integer = parts(i).IndexOf("="c)
                If nEq < 1 Then Throw New FormatException("expected name=value: " & parts(i))
                pairs.Add(New KeyValuePair(Of String, String)(parts(i).Substring(0, nEq), parts(i).Substring(nEq + 1)))
            Next
            Return True
        End Function

        Friend Sub SetFields(ByVal target As Object, ByVal pairs As List(Of KeyValuePair(Of String, String)))
            For Each pair As KeyValuePair(Of String, String) In pairs
                Dim field As FieldInfo = target.GetType.GetField(pair.Key, FIELD_FLAGS)
                If field Is Nothing OrElse field.IsInitOnly Then Throw New FormatException("unknown field " & pair.Key)
                field.SetValue(target, ParseValue(pair.Value, field.FieldType))
            Next
        End Sub

        Friend Function ParseValue(ByVal text As String, ByVal type As Type) As Object
            If type Is GetType(String) Then Return text
            If type Is GetType(Boolean) Then
                If text = "1" Then Return True
                If text = "0" Then Return False
                Return Boolean.Parse(text)
            End If
            If type Is GetType(Double) Then Return Double.Parse(text, NumberStyles.Float, CultureInfo.InvariantCulture)
            Dim value As Long
            If text.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then
                value = Long.Parse(text.Substring(2), NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture)
            Else
                value = Long.Parse(text, NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture)
            End If
            Return Convert.ChangeType(value, type, CultureInfo.InvariantCulture)
        End Function

        Friend Function FormatValue(ByVal value As Object) As String
            If TypeOf value Is Boolean Then Return If(CBool(value), "1", "0")
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' "name=value name=value" for the named fields (all public fields when none are named);
        ''' with skipEmpty, fields that are 0, False or empty are left out.
        ''' </summary>
        Friend Function FormatFields(ByVal source As Object, ByVal skipEmpty As Boolean, ByVal ParamArray names() As String) As String
            Dim fields As New List(Of FieldInfo)
            If names.Length = 0 Then
                fields.AddRange(source.GetType.GetFields(BindingFlags.Public Or BindingFlags.Instance))
            Else
                For Each name As String In names
                    fields.Add(source.GetType.GetField(name, FIELD_FLAGS))
                Next
            End If
            Dim parts As New List(Of String)
            For Each field As FieldInfo In fields
                Dim text As String = FormatValue(field.GetValue(source))
                If skipEmpty AndAlso (text = "" OrElse text = "0") Then Continue For
                parts.Add(field.Name & "=" & text)
            Next
            Return String.Join(" ", parts)
        End Function

    End Module

End Namespace
