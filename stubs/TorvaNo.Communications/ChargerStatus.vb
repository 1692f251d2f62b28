' Stand-in for the status types of the charger maker's communication library (not to be had):
' what one status read of the charger gives (ChargerStatus), its software version, its algorithm
' slots, and the result codes of the library's calls. Filled from the charger stand-in (see
' ChargerDevice.vb).

Imports System.Globalization

Namespace TorvaNo.Communications

    ''' <summary>
    ''' Result of a charger command or of a ProgrammerApp job.
    ''' </summary>
    ''' <remarks>
    ''' None and PassSuccess are one value (0): the success of SetDefaultAlgorithm,
    ''' SetAlgSystemEvent, SetSystemEvent and SetChargeEvent. Complete is the success of the
    ''' clear/new-battery/state commands, Success the success of a ProgrammerApp job.
    ''' </remarks>
    Public Enum ProgrammingResult
        None = 0
        PassSuccess = 0
        Success = 1
        Complete = 2
        ''' <summary>No free algorithm slot is left for an algorithm being programmed.</summary>
        Full = 3
        ''' <summary>No charger answers on the configured port at the charger's slave address.</summary>
        NoChargerConnected = 4
        ''' <summary>The charger cannot take this: software needs the low-memory chip, algorithms need valid running software, commands need the application running.</summary>
        InvalidCharger = 5
        ''' <summary>The charger's key is not this library's key: its charge events cannot be read.</summary>
        WrongKeyEncrypt = 6
        ''' <summary>The charger refused the command (unknown algorithm, value out of range, unreadable file).</summary>
        Failed = 7
    End Enum

    ''' <summary>
    ''' Result of AbstractPort.Configure.
    ''' </summary>
    Public Enum ErrorCodes
        NONE = 0
        ''' <summary>PORTNAME is not one of AbstractPort.GetPortNames.</summary>
        PORT_NOT_FOUND = 1
        ''' <summary>BAUDRATE, PARITY, DATABITS, STOPBITS or SINGLEWIRE out of range.</summary>
        INVALID_PARAMETER = 2
    End Enum

    ''' <summary>
    ''' Version of the charger's software: new type Major.Minor.Var.Build, old type Hi.Lo.
    ''' </summary>
    ''' <remarks>
    ''' Major/Minor and Hi/Lo are the same first two numbers for both types, so Major >= 3 tests
    ''' work on either.
    ''' </remarks>
    Public Class SoftwareVersion
        Public bIsNewType As Boolean
        Public Major As Integer
        Public Minor As Integer
        Public Var As Integer
        Public Build As Integer
        Friend m_bValid As Boolean

        ''' <summary>
        ''' Old-type first number (same as Major).
        ''' </summary>
        Public ReadOnly Property Hi As Integer
            Get
                Return Major
            End Get
        End Property

        ''' <summary>
        ''' Old-type second number (same as Minor).
        ''' </summary>
        Public ReadOnly Property Lo As Integer
            Get
                Return Minor
            End Get
        End Property

        ''' <summary>
        ''' True when the charger runs valid software (needed before algorithms can be loaded).
        ''' </summary>
        Public Function IsValid() As Boolean
            Return m_bValid
        End Function

        ''' <summary>
        ''' Parses "3.1.0.12" (new type) or "2.7" (old type); anything else gives version 0.
        ''' </summary>
        Friend Shared Function Parse(ByVal text As String, ByVal bValid As Boolean) As SoftwareVersion
            Dim ver As New SoftwareVersion
            Dim parts() As String = If(text, "").Trim.Split("."c)
            Dim nums(parts.Length - 1) As Integer
            For i As Integer = 0 To parts.Length - 1
                If Not Integer.TryParse(parts(i), NumberStyles.None, CultureInfo.InvariantCulture, nums(i)) Then Return ver
            Next
            If parts.Length = 4 Then
                ver.bIsNewType = True
                ver.Var = nums(2)
                ver.Build = nums(3)
            ElseIf parts.Length <> 2 Then
                Return ver
            End If
            ver.Major = nums(0)
            ver.Minor = nums(1)
            ver.m_bValid = bValid
            Return ver
        End Function

        ''' <summary>
        ''' "3.1.0.12" or "2.7".
        ''' </summary>
        Public Overrides Function ToString() As String
            If bIsNewType Then Return String.Format("{0}.{1}.{2}.{3}", Major, Minor, Var, Build)
            Return String.Format("{0}.{1}", Major, Minor)
        End Function
    End Class

    ''' <summary>
    ''' Version of an algorithm in a slot.
    ''' </summary>
    Public Class AlgorithmVersion
        Public Hi As Integer
        Public Lo As Integer
    End Class

    ''' <summary>
    ''' One of the charger's algorithm slots.
    ''' </summary>
    Public Class AlgorithmSlot
        Public ReadOnly Id As Integer
        Public ReadOnly Ver As New AlgorithmVersion
        Public ReadOnly IsValid As Boolean
        ''' <summary>True for the default algorithm, the one the charger charges with.</summary>
        Public ReadOnly Selected As Boolean
        ''' <summary>Slot number 0..9 in the charger; -1 for the empty slot of a list with no selection.</summary>
        Friend ReadOnly Index As Integer

        Friend Sub New(ByVal nIndex As Integer, ByVal nId As Integer, ByVal nHi As Integer, ByVal nLo As Integer, _
                       ByVal bValid As Boolean, ByVal bSelected As Boolean)
            Index = nIndex
            Id = nId
            Ver.Hi = nHi
            Ver.Lo = nLo
            IsValid = bValid
            Selected = bSelected
        End Sub

        ''' <summary>
        ''' List text, e.g. AlgID12-v3.04 (ID 12, version 3.4).
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("AlgID{0}-v{1}.{2:D2}", Id, Ver.Hi, Ver.Lo)
        End Function
    End Class

    ''' <summary>
    ''' The charger's algorithm slots, or a list of slots to delete.
    ''' </summary>
    Public Class AlgorithmSlotList
        Inherits List(Of AlgorithmSlot)

        ''' <summary>
        ''' The slot marked as default; an empty, invalid, unselected slot when none is.
        ''' </summary>
        Public ReadOnly Property Selected As AlgorithmSlot
            Get
                For Each slot As AlgorithmSlot In Me
                    If slot.Selected Then Return slot
                Next
                Return New AlgorithmSlot(-1, 0, 0, 0, False, False)
            End Get
        End Property

        Public ReadOnly Property NumberOfValidAlgorithms As Integer
            Get
                Dim n As Integer = 0
                For Each slot As AlgorithmSlot In Me
                    If slot.IsValid Then n += 1
                Next
                Return n
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One status read of the charger. A new instance reads as "no charger".
    ''' </summary>
    Public Class ChargerStatus

        ''' <summary>
        ''' Connection state. The three spellings of each of the first three states are one value.
        ''' </summary>
        Public Enum ChargerConnect
            NoCharger = 0
            NoConnection = 0
            None = 0
            ''' <summary>The charger runs its application.</summary>
            ChargerConnected = 1
            Idle = 1
            Application = 1
            ''' <summary>Only the charger's bootloader answers: software must be (re)loaded.</summary>
            ChargerTethered = 2
            Boot = 2
            Bootloader = 2
            ''' <summary>ProgrammerApp is writing software or algorithms.</summary>
            ChargerLoading = 3
            ''' <summary>ProgrammerApp is reading the charger's events.</summary>
            ChargerCommunicating = 4
        End Enum

        ''' <summary>
        ''' Charge algorithm states; above Init a charge algorithm is running.
        ''' </summary>
        Public Enum AlgorithmState
            Init = 0
        End Enum

        Public ChargerState As ChargerConnect = ChargerConnect.NoCharger
        Public AlgorithmList As New AlgorithmSlotList
        Public Software As New SoftwareVersion
        Public SerialNumber As String = ""
        Public nHardwareVersion As Integer

        ''' <summary>Numbers of the oldest and newest charge and system events in the charger (0 when empty).</summary>
        Public nFirstChargeEvent As Integer
        Public nLastChargeEvent As Integer
        Public nFirstSystemEvent As Integer
        Public nLastSystemEvent As Integer
        ''' <summary>First non-zero nEventID seen since the charger was connected.</summary>
        Public nFirstNonZeroEventID As Integer

        ' Live readings of the active charge (ACTIVE lines of the stand-in state file)
        ''' <summary>The readings below are valid (needs software 3 or higher).</summary>
        Public bValidActiveCharge As Boolean
        ''' <summary>Charge event number of the active charge (0 = none yet).</summary>
        Public nEventID As Integer
        ''' <summary>Per-cell factor, 16.16 fixed point.</summary>
        Public nPerCellFactor As Integer
        Public nDurationSec As Integer
        Public dVoltageBattFiltered As Double
        Public dVoltageTempCompBatt As Double
        Public dCurrentSenseFiltered As Double
        ''' <summary>DC output current (A), unfiltered.</summary>
        Public DCCurrent As Double
        Public nAlgState As Integer
        Public dVoltageRef As Double
        Public dCurrentRef As Double
        ''' <summary>QuiqCharger.ChargeFaults bits.</summary>
        Public nChgFltPattern As Integer
        ''' <summary>QuiqCharger.ChargeExceptions bits.</summary>
        Public nChgExceptions As Integer
        ''' <summary>QuiqCharger.ChargeStatus bits.</summary>
        Public nChargeStatus As Integer
        Public dInternalTempC As Double
        Public dBatteryTempC As Double
        ''' <summary>Raw battery temperature; 32768 / 32769 are sensor states.</summary>
        Public nBatteryTempRaw As Integer
        Public dAmpHours As Double
        Public dGeneralAH As Double
        ''' <summary>Firmware stack left; -99999 = not reported.</summary>
        Public nStackSpaceRemaining As Integer = -99999
        ''' <summary>0 none, 1 algorithm disable, 2 external disable, 3 AC fail, 4 DC out of range.</summary>
        Public nTerminationReason As Integer

        ''' <summary>
        ''' Names of the live-reading fields, as written on ACTIVE lines: one line each for the
        ''' state, the electrical values, and the temperatures and amp-hours.
        ''' </summary>
        Friend Shared ReadOnly ActiveFieldGroups()() As String = { _
            New String() {"bValidActiveCharge", "nEventID", "nAlgState", "nDurationSec", "nTerminationReason", _
                          "nChargeStatus", "nChgFltPattern", "nChgExceptions", "nStackSpaceRemaining"}, _
            New String() {"dVoltageBattFiltered", "dVoltageTempCompBatt", "dCurrentSenseFiltered", "DCCurrent", _
                          "dVoltageRef", "dCurrentRef", "nPerCellFactor"}, _
            New String() {"dInternalTempC", "dBatteryTempC", "nBatteryTempRaw", "dAmpHours", "dGeneralAH"}}

        ''' <summary>
        ''' The status text shown to the user.
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case ChargerState
                Case ChargerConnect.ChargerConnected
                    Return String.Format("Connected: charger S/N {0}, software v{1}, {2} algorithm(s).", _
                        SerialNumber, Software, AlgorithmList.NumberOfValidAlgorithms)
                Case ChargerConnect.ChargerTethered
                    Return String.Format("Bootloader only: charger S/N {0} has no valid software.", SerialNumber)
                Case ChargerConnect.ChargerLoading
                    Return String.Format("Loading... Programming charger S/N {0}.", SerialNumber)
                Case ChargerConnect.ChargerCommunicating
                    Return String.Format("Receiving... Reading events from charger S/N {0}.", SerialNumber)
                Case Else
                    Return "No Connection... No charger answers on the selected COM port."
            End Select
        End Function

        Friend Function Copy() As ChargerStatus
            Return CType(MemberwiseClone(), ChargerStatus)
        End Function
    End Class

End Namespace
