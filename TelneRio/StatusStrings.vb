Imports TorvaNo.Communications

''' <summary>
''' Turns charger fault, status, exception and event codes into display text, mostly through
''' LangString.
''' </summary>
<CLSCompliant(False)> _
Public Class StatusStrings
    ''' <summary>
    ''' Returned by GetInfoString whenever the joined text comes out empty, which covers an empty
    ''' list and also a list holding a single empty string. A list of two empty strings gives "; "
    ''' rather than "OK".
    ''' </summary>
    Private DEFAULTOK_STRING As String = "OK"

    ''' <summary>
    ''' Holds the one instance that GetSingleton hands out. It stays Nothing until the first call,
    ''' and nothing in this class ever resets it.
    ''' </summary>
    Private Shared singleton As StatusStrings

    ''' <summary>
    ''' Protected constructor; callers use GetSingleton, which creates the instance on the first
    ''' call and returns that same one afterwards.
    ''' </summary>
    Protected Sub New()
    End Sub

    Public Shared Function GetSingleton() As StatusStrings
        ' The instance is built lazily on first use, so merely loading the class creates no
        ' StatusStrings object.
        If singleton Is Nothing Then
            singleton = New StatusStrings
        End If
        Return singleton
    End Function

    ''' <summary>
    ''' Joins entries with "; ", e.g. {"A", "B"} gives "A; B". An empty list leaves the loop unrun
    ''' (nCount is -1) and returns "OK".
    ''' </summary>
    Private Function GetInfoString(ByRef strList As List(Of String)) As String
        Dim retStr As String = ""

        ' nCount is the last index, not the count. For {"A", "B", "C"} it is 2, and the loop runs
        ' for indexes 0, 1 and 2.
        Dim nCount As Integer = strList.Count - 1
        For index As Integer = 0 To nCount
            retStr += strList(index)
            ' The separator is added after every entry except the last. Three entries therefore
            ' give two "; " separators, and there is no trailing separator.
            If index <> nCount Then
                retStr += "; "
            End If
        Next

        ' If string is blank, then set as OK
        If retStr = "" Then
            retStr = DEFAULTOK_STRING
        End If
        Return retStr
    End Function

    ''' <summary>
    ''' This only forwards to GetProgramEventString, so both names always return the same text for
    ''' the same event.
    ''' </summary>
    Public Function GetProgEventString(ByVal nProgEvent As QuiqCharger.ProgEvents) As String
        Return GetProgramEventString(nProgEvent)
    End Function

    ''' <summary>
    ''' The flag pattern is expanded into a list and then joined. For example, BATT_HI_VOLT plus
    ''' TIME_OUT gives the high-voltage text, then "; ", then the timeout text, in the order the
    ''' tests are written. A pattern with none of the listed flags reads "OK".
    ''' </summary>
    Public Function GetChargeFaultString(ByVal chgFaultPattern As QuiqCharger.ChargeFaults) As String
        Return (GetInfoString(GetChargeFaultStrList(chgFaultPattern)))
    End Function

    ''' <summary>
    ''' This uses the same join as the fault version. A status with none of the tested flags set is
    ''' shown as "OK", not as an empty string.
    ''' </summary>
    Public Function GetChargeStatusString(ByVal nChargeStatus As QuiqCharger.ChargeStatus) As String
        Return (GetInfoString(GetChargeStatusStrList(nChargeStatus)))
    End Function

    ''' <summary>
    ''' Exceptions are joined the same way. A value with no tested flag set is shown as "OK".
    ''' </summary>
    Public Function GetChargeExceptionString(ByVal nChgException As QuiqCharger.ChargeExceptions) As String
        Return (GetInfoString(GetChargeExceptionStrList(nChgException)))
    End Function

    Public Function GetChargeFaultStrList(ByVal chgFaultPattern As QuiqCharger.ChargeFaults) As List(Of String)
        ' A new LangString is built on every call.
        Dim langStr As LangString = New LangString()
        ' The list starts empty and only grows by flag tests. Callers that use it directly,
        ' without GetInfoString, get an empty list rather than "OK" when no flag matches.
        Dim retArray As List(Of String) = New List(Of String)

        ' Each flag is tested on its own, so several faults give several entries, in this fixed
        ' order.
        If (chgFaultPattern And QuiqCharger.ChargeFaults.GALVENIA_FAULT) > 0 Then retArray.Add(langStr.GetString("CHGFLT_QUIQFAULT"))
        ' Each test masks one flag and checks for a nonzero result. Other set bits in the pattern
        ' that match no test are ignored without any entry.
        If (chgFaultPattern And QuiqCharger.ChargeFaults.BATT_HI_VOLT) > 0 Then retArray.Add(langStr.GetString("CHGFLT_HIGHBATTV"))
        If (chgFaultPattern And QuiqCharger.ChargeFaults.BATT_LO_VOLT) > 0 Then retArray.Add(langStr.GetString("CHGFLT_LOWBATTV"))
        If (chgFaultPattern And QuiqCharger.ChargeFaults.BATT_TEMP_OOR) > 0 Then retArray.Add(langStr.GetString("CHGFLT_BATTTEMP"))
        If (chgFaultPattern And QuiqCharger.ChargeFaults.OVERTEMP) > 0 Then retArray.Add(langStr.GetString("CHGFLT_OVERTEMP"))
        If (chgFaultPattern And QuiqCharger.ChargeFaults.BAD_BATT) > 0 Then retArray.Add(langStr.GetString("CHGFLT_BADBATT"))
        If (chgFaultPattern And QuiqCharger.ChargeFaults.TIME_OUT) > 0 Then retArray.Add(langStr.GetString("CHGFLT_TIMEOUT"))

        Return retArray
    End Function

    Public Function GetProgramEventString(ByVal nProgEvent As QuiqCharger.ProgEvents) As String
        ' The comparisons are separate If statements with no ElseIf, so all of them run. If two
        ' ProgEvents members shared a value, the later line would win.
        Dim langStr As LangString = New LangString()
        ' If no comparison matches, the untranslated "UNKNOWN" is returned.
        Dim strRet As String = "UNKNOWN"
        If (nProgEvent = QuiqCharger.ProgEvents.STARTCHARGE) Then strRet = langStr.GetString("PROGEVT_START")
        If (nProgEvent = QuiqCharger.ProgEvents.ENTERPROGCHARGE) Then strRet = langStr.GetString("PROGEVT_ENTER")
        If (nProgEvent = QuiqCharger.ProgEvents.MONA) Then strRet = langStr.GetString("PROGEVT_MON_A")
        If (nProgEvent = QuiqCharger.ProgEvents.MONB) Then strRet = langStr.GetString("PROGEVT_MON_B")
        If (nProgEvent = QuiqCharger.ProgEvents.MONC) Then strRet = langStr.GetString("PROGEVT_MON_C")
        If (nProgEvent = QuiqCharger.ProgEvents.TIMERA) Then strRet = langStr.GetString("PROGEVT_TIMER_A")
        If (nProgEvent = QuiqCharger.ProgEvents.TIMERB) Then strRet = langStr.GetString("PROGEVT_TIMER_B")
        If (nProgEvent = QuiqCharger.ProgEvents.TIMERC) Then strRet = langStr.GetString("PROGEVT_TIMER_C")
        If (nProgEvent = QuiqCharger.ProgEvents.EXTALGDISABLE) Then strRet = langStr.GetString("PROGEVT_ALGDISABLE")
        If (nProgEvent = QuiqCharger.ProgEvents.ACFAIL) Then strRet = langStr.GetString("PROGEVT_ACFAIL")
        If (nProgEvent = QuiqCharger.ProgEvents.DCBATTOFFRANGE) Then strRet = langStr.GetString("PROGEVT_DCOOR")
        If (nProgEvent = QuiqCharger.ProgEvents.INTERNALWATCHDOGTO) Then strRet = langStr.GetString("PROGEVT_WDTIMEOUT")
        ' UNKNOWNEVT is looked up through LangString. A value matching no line keeps the plain
        ' "UNKNOWN" set above.
        If (nProgEvent = QuiqCharger.ProgEvents.UNKNOWNEVT) Then strRet = langStr.GetString("PROGEVT_UNHANDLED")
        Return strRet
    End Function

    Public Function GetChargeStatusStrList(ByVal nChargeStatus As QuiqCharger.ChargeStatus) As List(Of String)
        Dim langStr As LangString = New LangString()
        Dim retArray As List(Of String) = New List(Of String)

        ' Status is a bit pattern; every set flag adds its own entry.
        If (nChargeStatus And QuiqCharger.ChargeStatus.LESSTHAN80) > 0 Then retArray.Add(langStr.GetString("CHGST_LESSTHAN80"))
        ' The status tests are independent, so a value with several flags set, such as ABOVE80 and
        ' FINISHING, yields one entry for each flag in this fixed order.
        If (nChargeStatus And QuiqCharger.ChargeStatus.ABOVE80) > 0 Then retArray.Add(langStr.GetString("CHGST_GREATERTHAN80"))
        If (nChargeStatus And QuiqCharger.ChargeStatus.RESTING) > 0 Then retArray.Add(langStr.GetString("CHGST_RESTING"))
        If (nChargeStatus And QuiqCharger.ChargeStatus.FINISHING) > 0 Then retArray.Add(langStr.GetString("CHGST_FINISHING"))
        If (nChargeStatus And QuiqCharger.ChargeStatus.EQUALIZATION) > 0 Then retArray.Add(langStr.GetString("CHGST_EQULISATION"))
        If (nChargeStatus And QuiqCharger.ChargeStatus.COMPLETE) > 0 Then retArray.Add(langStr.GetString("CHGST_COMPLETE"))
        If (nChargeStatus And QuiqCharger.ChargeStatus.INACTIVE) > 0 Then retArray.Add(langStr.GetString("CHGST_INACTIVE"))
        If (nChargeStatus And QuiqCharger.ChargeStatus.POWERSUPPLY) > 0 Then retArray.Add(langStr.GetString("CHGST_PWRSUPPLY"))

        Return retArray
    End Function

    Public Function GetChargeExceptionStrList(ByVal nChgException As QuiqCharger.ChargeExceptions) As List(Of String)
        Dim langStr As LangString = New LangString()
        Dim retArray As List(Of String) = New List(Of String)

        ' Exceptions are a bit pattern; every set flag adds its own entry.
        If (nChgException And QuiqCharger.ChargeExceptions.ENTERCHARGE_ACBROWNOUTSTS) > 0 Then retArray.Add(langStr.GetString("CHGEXCP_ACBROWNOUT"))
        ' These tests are independent of one another, so several AC or temperature exceptions in
        ' one value each add their own entry.
        If (nChgException And QuiqCharger.ChargeExceptions.ENTERCHARGE_ACOUTOFRANGESTS) > 0 Then retArray.Add(langStr.GetString("CHGEXCP_ACOUTRANGE"))
        If (nChgException And QuiqCharger.ChargeExceptions.ENTERCHARGE_TEMPUNDERRANGESTS) > 0 Then retArray.Add(langStr.GetString("CHGEXCP_UNDERTEMP"))
        If (nChgException And QuiqCharger.ChargeExceptions.TEMPCUTOUTSTS) > 0 Then retArray.Add(langStr.GetString("CHGEXCP_THERMCUT"))
        If (nChgException And QuiqCharger.ChargeExceptions.THERMALSHUTDOWNSTS) > 0 Then retArray.Add(langStr.GetString("CHGEXCP_THERMSHUT"))
        If (nChgException And QuiqCharger.ChargeExceptions.UNHANDLEDCHGEXCEPTION) > 0 Then retArray.Add(langStr.GetString("CHGEXCP_UNHANDLED"))
        If (nChgException And QuiqCharger.ChargeExceptions.MAINTCYCLESTS) > 0 Then retArray.Add(langStr.GetString("CHGEXCP_MAINTCYCLE"))

        Return retArray
    End Function

    ''' <summary>
    ''' Only codes 1 to 4 are translated; any other code, including 0, is shown as e.g. "Code=7".
    ''' </summary>
    Public Function GetTerminationReason(ByVal nIndex As Integer) As String
        Dim strRetVal As String
        Dim langStr As LangString = New LangString()
        Select Case nIndex
            Case 1
                strRetVal = langStr.GetString("TERMIN_ALGDISABLE")
            Case 2
                strRetVal = langStr.GetString("TERMIN_EXTDISABLE")
            Case 3
                strRetVal = langStr.GetString("TERMIN_ACFAIL")
            Case 4
                strRetVal = langStr.GetString("TERMIN_DCOUTOFRANGE")
            Case Else
                ' "{0:D}" prints the plain decimal value and keeps a minus sign, so -2 gives
                ' "Code=-2" and 0 gives "Code=0".
                strRetVal = String.Format("Code={0:D}", nIndex)
        End Select
        Return strRetVal
    End Function

    ''' <summary>
    ''' Only event types 32, 64 and 65 have text, and these strings do not go through LangString.
    ''' </summary>
    Public Function GetSystemEventDescription(ByVal nEventType As Integer) As String
        ' The initial empty string is always overwritten, because the Select has a Case Else.
        Dim strRetDescr As String = ""
        Select Case nEventType
            Case 32
                strRetDescr = "Battery Tapping"
            Case 64
                strRetDescr = "Set Algorithm"
            Case 65
                strRetDescr = "## NEW BATT ##"
            Case Else
                ' Every event type other than 32, 64 and 65 falls here, including 0 and negative
                ' values.
                strRetDescr = "UNKNOWN"
        End Select
        Return strRetDescr
    End Function

    ''' <summary>
    ''' Only 32768 and 32769 give text; any other value returns an empty string.
    ''' </summary>
    Public Function GetBatteryTempString(ByVal nVal As Integer) As String
        ' The function starts with an empty result, so any value that misses both tests returns ""
        ' rather than "UNKNOWN".
        Dim sRetVal As String = ""
        Dim langStr As LangString = New LangString()
        ' These are exact equality tests, so a value close to one of the two markers, such as
        ' 32770, still returns the empty string.
        If nVal = 32768 Then
            sRetVal = langStr.GetString("TEMPSENS_ENLOW")
        ElseIf nVal = 32769 Then
            sRetVal = langStr.GetString("TEMPSENS_ENHIGH")
        End If
        Return sRetVal
    End Function

    ' return the GalveNia Hardware type
    Public Function GetHWInfo(ByVal nVal As Integer) As String
        ' Hardware type is the 5 bits starting at bit 7 (0 to 31), e.g. nVal 1280: 1280 >> 7 = 10,
        ' And 31 = 10. Codes with no Case fall through to "UNKNOWN HW".
        Dim nHWType As Integer = (nVal >> 7) And &H1F

        ' The shift drops bits 0 to 6 and the mask keeps five bits. So nVal 1300 (1300 >> 7 = 10)
        ' gives the same result as 1280, and nVal 5376 (5376 >> 7 = 42, 42 And 31 = 10) also reads
        ' as type 10.
        Select Case nHWType
            ' This range covers four codes. For example, nVal 0, 384 (384 >> 7 = 3) and 4096 (4096
            ' >> 7 = 32, masked to 0) all give "Test Jig".
            Case 0 To 3
                Return "Test Jig"
            Case 4
                Return "24V 25A 800W 2mR relay 28mR"
            Case 6
                Return "216V 4A 1100W 10mR 22mR"
            Case 8
                Return "36V 21A 950W 2mR relay 28mR"
            Case 9
                Return "144V 6A 1100W 5mR relay 22mR"
            Case 10
                Return "42V 18A 950W 2mR relay 28mR"
            Case 11
                Return "84V 10.3A 1100W 2mR relay 28mR"
            Case 12
                Return "48V 18A 1050W 2mR relay 28mR"
            Case 18
                Return "96V 9A 1100W 2mR relay 28mR"
            Case 20
                Return "72V 12A 1100W 2mR relay 28mR"
            Case 21
                Return "288V 3A 1100W 15mR 22mR"
            Case 22
                Return "204V 4.25A 1100W 10mR 22mR"
            Case 25
                Return "192V 4.5A 1100W 10mR 22mR"
            Case 29
                Return "240V 3.6A 1100W 10mR 22mR"
            ' The Else branch is empty, so codes with no Case fall out of the Select and reach the
            ' return below. For example, nVal 1664 (1664 >> 7 = 13) gives "UNKNOWN HW".
            Case Else

        End Select
        Return "UNKNOWN HW"
    End Function

End Class
