' Stand-in for the protocol and port classes of the charger maker's communication library (not to
' be had). There is no serial line here: the port lists the ports named in the charger stand-in's
' state file (ChargerDevice.vb) and keeps its settings; the charger answers only when the port
' setting names the port it is on and the request carries its slave address.

Imports System.Globalization

Namespace TorvaNo.Communications

    ''' <summary>
    ''' Port settings by name: PORTNAME, BAUDRATE, PARITY, DATABITS, STOPBITS, SINGLEWIRE.
    ''' </summary>
    Public Class ConfigureDictionary
        Inherits Dictionary(Of String, String)

        Public Sub New()
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub

        Friend Sub New(ByVal other As ConfigureDictionary)
            MyBase.New(other, StringComparer.OrdinalIgnoreCase)
        End Sub
    End Class

    ''' <summary>
    ''' A serial port and its settings.
    ''' </summary>
    ''' <remarks>
    ''' Settings at start: no PORTNAME (no port chosen until the program configures one), BAUDRATE
    ''' 9600, PARITY N, DATABITS 8, STOPBITS 1, SINGLEWIRE True.
    ''' </remarks>
    Public MustInherit Class AbstractPort
        Private Shared ReadOnly BAUDRATES() As String = {"9600", "14400", "19200", "38400", "57600"}
        Private Shared ReadOnly PARITIES() As String = {"E", "N", "O", "M", "S"}

        Private m_config As New ConfigureDictionary

        Protected Sub New()
            m_config("PORTNAME") = ""
            m_config("BAUDRATE") = "9600"
            m_config("PARITY") = "N"
            m_config("DATABITS") = "8"
            m_config("STOPBITS") = "1"
            m_config("SINGLEWIRE") = "True"
        End Sub

        ''' <summary>
        ''' The serial ports of this PC: the charger state file's PORTS (or its PORT); none when
        ''' there is no state file.
        ''' </summary>
        Public Function GetPortNames() As List(Of String)
            SyncLock ChargerDevice.SyncRoot
                Dim names As New List(Of String)
                Dim st As ChargerState = ChargerDevice.Current()
                If st IsNot Nothing Then
                    If st.Ports.Count > 0 Then
                        names.AddRange(st.Ports)
                    ElseIf st.Port <> "" Then
                        names.Add(st.Port)
                    End If
                End If
                Return names
            End SyncLock
        End Function

        ''' <summary>
        ''' A copy of the current settings.
        ''' </summary>
        Public Function GetConfiguration() As ConfigureDictionary
            SyncLock ChargerDevice.SyncRoot
                Return New ConfigureDictionary(m_config)
            End SyncLock
        End Function

        ''' <summary>
        ''' Applies the given settings (keys left out keep their value). Nothing changes unless all
        ''' are valid: PORT_NOT_FOUND when PORTNAME is not one of GetPortNames, INVALID_PARAMETER
        ''' for a BAUDRATE other than 9600/14400/19200/38400/57600, a PARITY other than
        ''' E/N/O/M/S, DATABITS other than 7..8, STOPBITS other than 1..2 or a SINGLEWIRE that is
        ''' not True/False.
        ''' </summary>
        Public Function Configure(ByVal params As ConfigureDictionary) As ErrorCodes
            Dim config As ConfigureDictionary = GetConfiguration()
            For Each pair As KeyValuePair(Of String, String) In params
                config(pair.Key) = If(pair.Value, "").Trim
            Next
            If Not GetPortNames().Exists(Function(p) String.Equals(p, config("PORTNAME"), StringComparison.OrdinalIgnoreCase)) Then
                Return ErrorCodes.PORT_NOT_FOUND
            End If
            Dim n As Integer
            Dim b As Boolean
            If Array.IndexOf(BAUDRATES, config("BAUDRATE")) < 0 OrElse _
               Array.IndexOf(PARITIES, config("PARITY").ToUpperInvariant) < 0 OrElse _
               Not Integer.TryParse(config("DATABITS"), NumberStyles.None, CultureInfo.InvariantCulture, n) OrElse n < 7 OrElse n > 8 OrElse _
               Not Integer.TryParse(config("STOPBITS"), NumberStyles.None, CultureInfo.InvariantCulture, n) OrElse n < 1 OrElse n > 2 OrElse _
               Not Boolean.TryParse(config("SINGLEWIRE"), b) Then
                Return ErrorCodes.INVALID_PARAMETER
            End If
            config("PARITY") = config("PARITY").ToUpperInvariant
            SyncLock ChargerDevice.SyncRoot
                m_config = config
            End SyncLock
            Return ErrorCodes.NONE
        End Function

        ''' <summary>
        ''' The configured port name. Call while holding ChargerDevice.SyncRoot.
        ''' </summary>
        Friend ReadOnly Property PortName As String
            Get
                Return m_config("PORTNAME")
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A protocol to talk to chargers over a port.
    ''' </summary>
    Public MustInherit Class AbstractProtocol
        Private ReadOnly m_port As AbstractPort

        Protected Sub New(ByVal port As AbstractPort)
            m_port = port
        End Sub

        ''' <summary>
        ''' The serial port the protocol talks over.
        ''' </summary>
        Public ReadOnly Property Port As AbstractPort
            Get
                Return m_port
            End Get
        End Property

        ''' <summary>
        ''' True when the charger at slave has the larger chip (event logging, SoftwareLow images).
        ''' </summary>
        Public MustOverride Function IsLowMemoryValid(ByVal slave As Byte) As Boolean

        ''' <summary>
        ''' The charger's state when it answers at slave on the configured port, else Nothing.
        ''' Call while holding ChargerDevice.SyncRoot.
        ''' </summary>
        Friend Function Reach(ByVal slave As Byte) As ChargerState
            Dim st As ChargerState = ChargerDevice.Current()
            If st Is Nothing OrElse st.Slave <> slave Then Return Nothing
            If Not String.Equals(st.Port, m_port.PortName, StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Return st
        End Function
    End Class

    ''' <summary>
    ''' The Modbus protocol of the QuiQ charger.
    ''' </summary>
    Public Class ModbusProtocol
        Inherits AbstractProtocol

        Private Class ModbusPort
            Inherits AbstractPort
        End Class

        ''' <summary>
        ''' A protocol with its own serial port (settings as AbstractPort starts them).
        ''' </summary>
        Public Sub New()
            MyBase.New(New ModbusPort)
        End Sub

        Public Overrides Function IsLowMemoryValid(ByVal slave As Byte) As Boolean
            SyncLock ChargerDevice.SyncRoot
                Dim st As ChargerState = Reach(slave)
                Return st IsNot Nothing AndAlso st.LowMemory
            End SyncLock
        End Function

        ''' <summary>
        ''' Reads the good flag of each algorithm slot image (1 good, 0 corrupt) into flags.
        ''' goodFlag tells whether the charger answered; the result is True when it answered and
        ''' every image is good.
        ''' </summary>
        Public Function GetGoodFlags(ByVal slave As Byte, ByRef flags As List(Of UInt16), ByRef goodFlag As Boolean) As Boolean
            SyncLock ChargerDevice.SyncRoot
                If flags Is Nothing Then flags = New List(Of UInt16)
                flags.Clear()
                Dim st As ChargerState = Reach(slave)
                goodFlag = st IsNot Nothing
                If st Is Nothing Then Return False
                Dim bAllGood As Boolean = True
                For Each slot As SlotRecord In st.Slots
                    flags.Add(If(slot.good, 1US, 0US))
                    bAllGood = bAllGood AndAlso slot.good
                Next
                Return bAllGood
            End SyncLock
        End Function
    End Class

End Namespace
