' Shows one chosen quantity from the binary log on a row of LED controls that scale with the
' window. The constructor fixes which quantity (logType) the form shows. On Load the form records
' its initial layout, blanks the LEDs, sets its title and shows a zero reading. Only then does it
' subscribe DisplayValue to the logger's MoreDataAvailable event, and it unsubscribes when the
' form closes. Every reading goes through SetDisplay, which picks the matching field of the entry
' and draws a status word, an HH:MM:SS time, or a signed number with one or two decimals and a
' unit letter.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports System.Diagnostics

Public Class NumberView

#Region "Class Definitions"

    'Class definition for resize

    Private Structure SizePosLED
        ''' <summary>
        ''' Top-left corner and size of the ledSign control; every other LED is given the same top
        ''' and size.
        ''' </summary>
        Dim nTLX As Integer
        Dim nTLY As Integer
        Dim nHeight As Integer
        Dim nWidth As Integer
        ''' <summary>
        ''' Horizontal distance from ledSign to the next LED; LED k is placed k times this far to
        ''' the right, while nFarOver is the separate distance to ledExtraLetter.
        ''' </summary>
        Dim nNextOver As Integer
        Dim nFarOver As Integer
    End Structure

#End Region

#Region "Member Variables"
    Friend WithEvents m_dlgMain As MainDialog = Nothing
    Friend WithEvents m_binLog As BinaryLogging = Nothing

    ''' <summary>
    ''' Client-area size captured by InitSize; ResizeDisplay divides the current size by these, so
    ''' they must be set before any resize runs.
    ''' </summary>
    Private nInitHeight As Integer = 0
    Private nInitWidth As Integer = 0
    Private initPos As SizePosLED = Nothing

    ''' <summary>
    ''' Set at the end of Load; SizeChanged ignores events until then because the initial sizes are
    ''' still zero.
    ''' </summary>
    Private m_bDialogInitialized As Boolean = False

    'Type of data being displayed 
    Private m_logType As BinaryLogging.BinLogEntryType = BinaryLogging.BinLogEntryType.VoltBattFilt
#End Region

#Region "PublicSubroutines"
    ''' <summary>
    ''' Handler for the logger's MoreDataAvailable event; each new entry is drawn using the type
    ''' fixed at construction.
    ''' </summary>
    Public Sub DisplayValue(ByVal entry As BinaryLogging.BinLogEntry)
        'Write data to dialog box
        SetDisplay(entry, m_logType)
    End Sub

    Public Sub New(ByRef dlgMain As MainDialog, ByRef binLog As BinaryLogging, ByVal logType As BinaryLogging.BinLogEntryType)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_dlgMain = dlgMain
        m_binLog = binLog
        ' Fixes which field of each entry this form shows, and with it the title, unit letters and
        ' number format.
        m_logType = logType
    End Sub

#End Region

#Region "PrivateSubroutines"


#Region "InitializationSubroutines"
    ''' <summary>
    ''' Order matters: InitSize must capture the designer layout before ResizeDisplay scales from
    ''' it, and the handler is attached only after the display has been prepared.
    ''' </summary>
    Private Sub NumberView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Init data structure
        InitSize()

        'Start with blank display
        BlankDisplay()
        SetTitle(m_logType)

        'Clear display
        SetDisplay(Nothing, m_logType)

        'Resize display
        ResizeDisplay()

        'Start receiving and processing log events
        AddHandler m_binLog.MoreDataAvailable, AddressOf DisplayValue

        'Only process resize after loading is complete
        m_bDialogInitialized = True
    End Sub
#End Region

    ''' <summary>
    ''' Clears the digit positions and leaves the decimal point lit; the numeric path in SetDisplay
    ''' never sets ledPoint itself, so the point comes from here.
    ''' </summary>
    Public Sub BlankDisplay()
        'Blank each section
        Me.ledTens.SetBlank()
        Me.ledOnes.SetBlank()

        Me.ledPoint.SetPoint()

        Me.ledTenths.SetBlank()
        Me.ledHundredths.SetBlank()

        Me.ledExtraLetter.SetBlank()
        Me.ledLetter.SetBlank()


        Me.ledSign.SetBlank()

    End Sub

    ''' <summary>
    ''' Writes the six lowest decimal digits of nTimeOffset across the LEDs with an S suffix, e.g.
    ''' 123456 gives sign 1, tens 2, ones 3, point 4, tenths 5, hundredths 6.
    ''' </summary>
    Private Sub SetTimeElapsed(ByVal entry As BinaryLogging.BinLogEntry)
        'set display to time
        Dim nOnes As Integer = entry.nTimeOffset Mod 10
        Dim nTens As Integer = (entry.nTimeOffset \ 10) Mod 10
        Dim nHund As Integer = (entry.nTimeOffset \ 100) Mod 10
        Dim nThou As Integer = (entry.nTimeOffset \ 1000) Mod 10
        Dim nTenThou As Integer = (entry.nTimeOffset \ 10000) Mod 10
        Dim nHunThou As Integer = (entry.nTimeOffset \ 100000) Mod 10

        Me.ledHundredths.SetNumber(nOnes)
        Me.ledTenths.SetNumber(nTens)

        Me.ledPoint.SetNumber(nHund)

        Me.ledOnes.SetNumber(nThou)
        Me.ledTens.SetNumber(nTenThou)
        Me.ledSign.SetNumber(nHunThou)

        Me.ledLetter.SetSLetter()
    End Sub

    ''' <summary>
    ''' With a Nothing entry the value stays 0, so most types show a zero reading; elapsed time then
    ''' reaches DisplayElapsedTime through the later branch and shows 00:00:00.
    ''' </summary>
    Public Sub SetDisplay(ByVal entry As BinaryLogging.BinLogEntry, ByVal logType As BinaryLogging.BinLogEntryType)
        Dim bStatusShown As Boolean
        Dim dValueToStore As Double = 0

        If Not IsNothing(entry) Then
            Select Case logType
                Case BinaryLogging.BinLogEntryType.VoltBattFilt
                    dValueToStore = entry.dVoltFilt
                Case BinaryLogging.BinLogEntryType.VoltBattTemp
                    dValueToStore = entry.dVoltTempComp
                Case BinaryLogging.BinLogEntryType.Current
                    dValueToStore = entry.dCurrent
                Case BinaryLogging.BinLogEntryType.BatteryTemp
                    dValueToStore = entry.dBattTemp
                Case BinaryLogging.BinLogEntryType.InternalTemp
                    dValueToStore = entry.dIntTemp
                Case BinaryLogging.BinLogEntryType.AmpHours
                    dValueToStore = entry.dAmpHours
                Case BinaryLogging.BinLogEntryType.ElapsedTime
                    dValueToStore = entry.nTimeOffset
            End Select

            'Write time to conform with quiqcharge - not digits 
            If logType = BinaryLogging.BinLogEntryType.ElapsedTime Then
                ' Elapsed time leaves here, so it skips the sign and status handling below.
                DisplayElapsedTime(dValueToStore)
                Exit Sub
            End If
        End If

        bStatusShown = False
        'Check for open or short on batttemp
        If (logType = BinaryLogging.BinLogEntryType.BatteryTemp) Then
            ' Converts °C to a count of 1/32 degree and wraps negatives into 16-bit two's
            ' complement, e.g. -1.5 becomes -48 and then 65488, the form passed to
            ' GetBatteryTempString.
            Dim nTemp As Integer = dValueToStore * 32
            If (nTemp < 0) Then
                nTemp = nTemp + &H10000
            End If
            Dim objStatus As StatusStrings = StatusStrings.GetSingleton()

            Dim stringMapTables As LangString = New LangString()

            Dim strTemp As String = objStatus.GetBatteryTempString(nTemp)
            ' The status text is compared against the two localised status strings; a match shows
            ' a word instead of the number, and any other result clears the LEDs before the number
            ' is drawn.
            If (strTemp = stringMapTables.GetString("TEMPSENS_ENLOW")) Then
                bStatusShown = True
                SetDispEnabled()
            ElseIf (strTemp = stringMapTables.GetString("TEMPSENS_ENHIGH")) Then
                bStatusShown = True
                SetDispOpen()
            Else
                'Erase "new"
                BlankDisplay()
            End If
        End If

        ' bStatusShown is True only while a status word is on display, which skips the numeric
        ' drawing.
        If Not bStatusShown Then
            'Check for amps, volts, temp, amphours
            If dValueToStore < 0 Then
                Me.ledSign.SetNegative()
            Else
                Me.ledSign.SetBlank()
            End If
            ' The sign is already on ledSign, so only the magnitude is formatted.
            dValueToStore = Math.Abs(dValueToStore)

            Dim strTemp As String = ""


            If logType = BinaryLogging.BinLogEntryType.ElapsedTime Then
                DisplayElapsedTime(dValueToStore)
            Else
                If logType = BinaryLogging.BinLogEntryType.AmpHours Then
                    ' Invariant culture guarantees the '.' separator that the Split below relies
                    ' on; amp-hours get two decimals, every other type one.
                    strTemp = String.Format(Globalization.CultureInfo.InvariantCulture, "{0:F2}", dValueToStore)
                Else
                    strTemp = String.Format(Globalization.CultureInfo.InvariantCulture, "{0:F1}", dValueToStore)
                End If
                Dim nDigits, nTensDigit, nOnesDigit, nTenths As Integer

                nOnesDigit = 0
                nTensDigit = 0

                nDigits = 0

                ' E.g. 12.34 V formats as "12.3", giving "12" and "3": hundreds blank, tens 1,
                ' ones 2, tenths 3; amp-hours of 5.678 give "5.68": ones 5, tenths 6, hundredths
                ' 8.
                Dim arrTemp() As String = Split(strTemp, ".")
                'Assumption - single line, single format, radix point

                'hundreds
                If (arrTemp(0).Length = 3) Then
                    ' Subtracting 48 from the character code turns an ASCII digit into its value.
                    nDigits = Asc(arrTemp(0).Chars(0)) - 48
                    Me.ledHundreds.SetNumber(nDigits)

                    'Tens
                    nTensDigit = Asc(arrTemp(0).Chars(1)) - 48
                    Me.ledTens.SetNumber(nTensDigit)

                    'Ones
                    nOnesDigit = Asc(arrTemp(0).Chars(2)) - 48
                ElseIf (arrTemp(0).Length = 2) Then
                    Me.ledHundreds.SetBlank()
                    'Tens
                    nTensDigit = Asc(arrTemp(0).Chars(0)) - 48
                    Me.ledTens.SetNumber(nTensDigit)

                    'Ones
                    nOnesDigit = Asc(arrTemp(0).Chars(1)) - 48
                Else
                    ' Any integer part that is neither three nor two characters long is treated as
                    ' a single digit.
                    Me.ledHundreds.SetBlank()
                    Me.ledTens.SetBlank()
                    'ones
                    nOnesDigit = Asc(arrTemp(0).Chars(0)) - 48
                End If
                Me.ledOnes.SetNumber(nOnesDigit)

                'Tenths
                nTenths = Asc(arrTemp(1).Chars(0)) - 48

                'Hundredths
                nDigits = 0
                ' Only F2 output has a second fractional digit, and it is shown only for
                ' amp-hours.
                If arrTemp(1).Length > 1 Then
                    nDigits = Asc(arrTemp(1).Chars(1)) - 48
                End If
                Me.ledTenths.SetNumber(nTenths)
                If (logType = BinaryLogging.BinLogEntryType.AmpHours) Then
                    Me.ledHundredths.SetNumber(nDigits)
                Else
                    Me.ledHundredths.SetBlank()
                End If


                ' Picks the unit letters: A with H for amp-hours, degrees C for both temperatures,
                ' A for current, V for both voltages.
                Select Case logType
                    Case BinaryLogging.BinLogEntryType.AmpHours
                        Me.ledLetter.SetAmpsLetter()
                        Me.ledExtraLetter.SetHLetter()
                    Case BinaryLogging.BinLogEntryType.BatteryTemp
                        Me.ledLetter.SetDegC()
                        Me.ledExtraLetter.SetBlank()
                    Case BinaryLogging.BinLogEntryType.InternalTemp
                        Me.ledLetter.SetDegC()
                        Me.ledExtraLetter.SetBlank()
                    Case BinaryLogging.BinLogEntryType.Current
                        Me.ledLetter.SetAmpsLetter()
                        Me.ledExtraLetter.SetBlank()
                    Case BinaryLogging.BinLogEntryType.VoltBattFilt
                        Me.ledLetter.SetVoltsLetter()
                        Me.ledExtraLetter.SetBlank()
                    Case BinaryLogging.BinLogEntryType.VoltBattTemp
                        Me.ledLetter.SetVoltsLetter()
                        Me.ledExtraLetter.SetBlank()
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Window title per type; a type not listed keeps the designer title.
    ''' </summary>
    Private Sub SetTitle(ByVal logType As BinaryLogging.BinLogEntryType)
        Select Case logType
            Case BinaryLogging.BinLogEntryType.ElapsedTime
                Me.Text = "Elapsed Charge Time (HH:MM:SS)"
            Case BinaryLogging.BinLogEntryType.AmpHours
                Me.Text = "Charge Amp Hours"
            Case BinaryLogging.BinLogEntryType.BatteryTemp
                Me.Text = "Battery Temperature (°C)"
            Case BinaryLogging.BinLogEntryType.InternalTemp
                Me.Text = "Internal Temperature (°C)"
            Case BinaryLogging.BinLogEntryType.Current
                Me.Text = "Current (Amps)"
            Case BinaryLogging.BinLogEntryType.VoltBattFilt
                Me.Text = "Voltage (Volts), Filtered "
            Case BinaryLogging.BinLogEntryType.VoltBattTemp
                Me.Text = "Voltage (Volts), Temperature Compensated"
        End Select
    End Sub

    ''' <summary>
    ''' Captures the load-time layout that ResizeDisplay scales from; only ledSign's geometry and
    ''' its spacing to ledHundreds and ledExtraLetter are stored, and the other LEDs are placed at
    ''' even steps of that spacing.
    ''' </summary>
    Private Sub InitSize()
        'Get initial size and position
        nInitHeight = Me.ClientRectangle.Height
        nInitWidth = Me.ClientRectangle.Width

        initPos.nTLX = Me.ledSign.Location.X
        initPos.nTLY = Me.ledSign.Location.Y

        initPos.nHeight = Me.ledSign.Height
        initPos.nWidth = Me.ledSign.Width

        initPos.nNextOver = Me.ledHundreds.Location.X - initPos.nTLX
        initPos.nFarOver = Me.ledExtraLetter.Location.X - initPos.nTLX

    End Sub

    'Resize and move window to fit new size
    Private Sub ResizeDisplay()
        Dim dCurHeight, dCurWidth As Double
        dCurHeight = Me.ClientRectangle.Height
        dCurWidth = Me.ClientRectangle.Width

        Dim dVertRatio, dHorizRatio As Double
        ' Scale factors against the load-time client size, e.g. width 400 grown to 600 gives 1.5,
        ' so a 40-pixel step becomes 60 and LED k moves to nTLX + k*60.
        dVertRatio = dCurHeight / nInitHeight
        dHorizRatio = dCurWidth / nInitWidth

        Dim sliCur As SizePosLED
        ' Assigning the Double products to Integer fields rounds them to whole pixels.
        sliCur.nTLX = initPos.nTLX * dHorizRatio
        sliCur.nTLY = initPos.nTLY * dVertRatio
        sliCur.nHeight = initPos.nHeight * dVertRatio
        sliCur.nWidth = initPos.nWidth * dHorizRatio

        sliCur.nNextOver = initPos.nNextOver * dHorizRatio
        sliCur.nFarOver = initPos.nFarOver * dHorizRatio

        'Resize all objects
        'Only sign and place in this dialog
        SetLEDPosition(ledSign, sliCur.nTLX, sliCur.nTLY, sliCur.nWidth, sliCur.nHeight)


        ' Steps 1 to 7 place hundreds, tens, ones, point, tenths, hundredths and letter; the extra
        ' letter uses its own scaled offset.
        SetLEDPosition(ledHundreds, sliCur.nTLX + sliCur.nNextOver, sliCur.nTLY, sliCur.nWidth, sliCur.nHeight)
        SetLEDPosition(ledTens, sliCur.nTLX + (2 * sliCur.nNextOver), sliCur.nTLY, sliCur.nWidth, sliCur.nHeight)
        SetLEDPosition(ledOnes, sliCur.nTLX + (3 * sliCur.nNextOver), sliCur.nTLY, sliCur.nWidth, sliCur.nHeight)

        SetLEDPosition(ledPoint, sliCur.nTLX + (4 * sliCur.nNextOver), sliCur.nTLY, sliCur.nWidth, sliCur.nHeight)

        SetLEDPosition(ledTenths, sliCur.nTLX + (5 * sliCur.nNextOver), sliCur.nTLY, sliCur.nWidth, sliCur.nHeight)
        SetLEDPosition(ledHundredths, sliCur.nTLX + (6 * sliCur.nNextOver), sliCur.nTLY, sliCur.nWidth, sliCur.nHeight)

        SetLEDPosition(ledLetter, sliCur.nTLX + (7 * sliCur.nNextOver), sliCur.nTLY, sliCur.nWidth, sliCur.nHeight)

        SetLEDPosition(ledExtraLetter, sliCur.nTLX + sliCur.nFarOver, sliCur.nTLY, sliCur.nWidth, sliCur.nHeight)

    End Sub

    Private Sub NumberView_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        ' Rescales once the user finishes dragging the window edge.
        ResizeDisplay()
    End Sub

    Private Sub SetLEDPosition(ByRef led As LED, ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer)
        led.Location = New Point(nLeft, nTop)
        led.Width = nWidth
        led.Height = nHeight
    End Sub

    Private Sub NumberView_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Keeps size changes made before Load has finished from dividing by the still-zero initial
        ' sizes.
        If m_bDialogInitialized Then
            Me.Cursor = Cursors.WaitCursor
            ResizeDisplay()
            Me.Cursor = Cursors.Default
        End If
    End Sub


    Private Sub NumberView_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Detaching the same DisplayValue delegate that Load attached stops the logger from
        ' calling into this form after it closes.
        Trace.WriteLine("Removing handlers for NumberView...")

        'stop receiving and processing log events
        RemoveHandler m_binLog.MoreDataAvailable, AddressOf DisplayValue

        Trace.WriteLine("Finished removing handlers for NumberView.")
    End Sub

#Region "display state handling"
    ''' <summary>
    ''' Spells OPEN across the first four LEDs and blanks the rest.
    ''' </summary>
    Private Sub SetDispOpen()
        Me.ledSign.SetOLetter()
        Me.ledHundreds.SetPLetter()
        Me.ledTens.SetELetter()
        Me.ledOnes.SetNLetter()

        Me.ledPoint.SetBlank()
        Me.ledTenths.SetBlank()
        Me.ledHundredths.SetBlank()

        Me.ledLetter.SetBlank()
        Me.ledExtraLetter.SetBlank()

    End Sub

    ''' <summary>
    ''' Spells ENABLED across the first seven positions, using ledPoint for the L.
    ''' </summary>
    Private Sub SetDispEnabled()
        Me.ledSign.SetELetter()
        Me.ledHundreds.SetNLetter()
        Me.ledTens.SetALetter()
        Me.ledOnes.SetBLetter()

        Me.ledPoint.SetLLetter()

        Me.ledTenths.SetELetter()
        Me.ledHundredths.SetDLetter()

        Me.ledLetter.SetBlank()
        Me.ledExtraLetter.SetBlank()

    End Sub

    ''' <summary>
    ''' Splits seconds into hours, minutes and seconds, e.g. 3725 gives 1, 2 and 5, shown as
    ''' 01:02:05 with hours on sign and hundreds, minutes on ones and point, and seconds on
    ''' hundredths and letter.
    ''' </summary>
    Private Sub DisplayElapsedTime(ByVal dVal As Double)
        Dim nHours, nMins, nSecs As Integer

        ' The \ operator on a Double rounds it to a whole number before dividing.
        nHours = dVal \ 3600
        nMins = (dVal - (nHours * 3600)) \ 60
        nSecs = dVal - (nHours * 3600) - (nMins * 60)

        Me.ledTens.SetColon()
        Me.ledTenths.SetColon()
        Me.ledExtraLetter.SetBlank()
        'Enter hours - 100 ahead of others on timetype

        If (nHours > 99) Then
            'Out of range, display max value
            Me.ledSign.SetNumber(9)
            ' Two digits cannot hold more than 99 hours, so 99:99:99 is shown instead.
            Me.ledHundreds.SetNumber(9)

            Me.ledOnes.SetNumber(9)
            Me.ledPoint.SetNumber(9)

            Me.ledHundredths.SetNumber(9)
            Me.ledLetter.SetNumber(9)
        Else

            Me.ledSign.SetNumber(nHours \ 10)
            Me.ledHundreds.SetNumber(nHours Mod 10)

            Me.ledOnes.SetNumber(nMins \ 10)
            Me.ledPoint.SetNumber(nMins Mod 10)

            Me.ledHundredths.SetNumber(nSecs \ 10)
            Me.ledLetter.SetNumber(nSecs Mod 10)
        End If
    End Sub
#End Region

#End Region

End Class
