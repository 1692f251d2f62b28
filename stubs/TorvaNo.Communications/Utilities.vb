' Stand-in for the helper module of the charger maker's communication library (not to be had):
' the fixed-point conversions, the charger's 16-bit date and time stamps and the small helpers
' that TelneRio calls as TorvaNo.Utilities.* (and, through Imports, unqualified).

Imports System.Globalization
Imports System.Text

Namespace TorvaNo

    ''' <summary>
    ''' Conversions between the charger's raw values and display values.
    ''' </summary>
    ''' <remarks>
    ''' Date stamp (16 bits): (year - 2000) * 512 + month * 32 + day.
    ''' Time stamp (16 bits): hour * 2048 + minute * 32 + second \ 2.
    ''' A stamp that names no real date (e.g. 0, month 0) decodes to 1 January EARLIEST_YEAR, which
    ''' callers show as "no time".
    ''' </remarks>
    Public Module Utilities

        ''' <summary>
        ''' Stamps whose year is not after this year carry no valid time.
        ''' </summary>
        Public Const EARLIEST_YEAR As Integer = 2000
        Public Const NUMSECSINHOUR As Integer = 3600
        Public Const NUMSECSINDAY As Integer = 86400

        ''' <summary>
        ''' Raw amp-hours (Q2 fixed point, 2 fraction bits) to amp-hours, e.g. 10 gives 2.5.
        ''' </summary>
        Public Function Q2(ByVal value As Long) As Double
            Return value / 4.0
        End Function

        ''' <summary>
        ''' Raw signed 16-bit temperature (Q5 fixed point, 5 fraction bits) to degrees C, e.g. 800
        ''' gives 25.0 and 65504 (-32 as 16 bits) gives -1.0.
        ''' </summary>
        Public Function SignedQ5(ByVal value As Integer) As Double
            Dim raw As Integer = value And &HFFFF
            If raw > &H7FFF Then raw -= &H10000
            Return raw / 32.0
        End Function

        ''' <summary>
        ''' Decodes the charger's date and time stamps (see the module remarks).
        ''' </summary>
        Public Function GetDateTime(ByVal dateStamp As Integer, ByVal timeStamp As Integer) As DateTime
            Dim year As Integer = EARLIEST_YEAR + ((dateStamp >> 9) And &H7F)
            Dim month As Integer = (dateStamp >> 5) And &HF
            Dim day As Integer = dateStamp And &H1F
            Dim hour As Integer = (timeStamp >> 11) And &H1F
            Dim minute As Integer = (timeStamp >> 5) And &H3F
            Dim second As Integer = (timeStamp And &H1F) * 2
            If month < 1 OrElse month > 12 OrElse day < 1 OrElse day > DateTime.DaysInMonth(year, month) _
                OrElse hour > 23 OrElse minute > 59 OrElse second > 59 Then
                Return New DateTime(EARLIEST_YEAR, 1, 1)
            End If
            Return New DateTime(year, month, day, hour, minute, second)
        End Function

        ''' <summary>
        ''' The charger's date stamp for dt; years before EARLIEST_YEAR give 0.
        ''' </summary>
        Friend Function DateStamp(ByVal dt As DateTime) As Integer
            If dt.Year < EARLIEST_YEAR Then Return 0
            Return ((dt.Year - EARLIEST_YEAR) And &H7F) << 9 Or dt.Month << 5 Or dt.Day
        End Function

        ''' <summary>
        ''' The charger's time stamp for dt (two-second resolution).
        ''' </summary>
        Friend Function TimeStamp(ByVal dt As DateTime) As Integer
            Return dt.Hour << 11 Or dt.Minute << 5 Or dt.Second \ 2
        End Function

        ''' <summary>
        ''' Time text that can be part of a file name, e.g. 2024-05-01_13-45-07.
        ''' </summary>
        Public Function CreateTimeString(ByVal dt As DateTime) As String
            Return dt.ToString("yyyy-MM-dd_HH-mm-ss", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' The characters of s as single bytes (ASCII), e.g. "AB12CD" gives six bytes.
        ''' </summary>
        Public Function CStrToBytes(ByVal s As String) As Byte()
            If s Is Nothing Then Return New Byte() {}
            Return Encoding.ASCII.GetBytes(s)
        End Function

    End Module

End Namespace

Namespace TorvaNoLibrary

    ''' <summary>
    ''' Numeric helpers of the charger maker's library.
    ''' </summary>
    Public Module NumericUtilities

        ''' <summary>
        ''' Clamps value to min..max, e.g. Saturate(300, 0, 255) gives 255.
        ''' </summary>
        Public Function Saturate(ByVal value As Integer, ByVal min As Integer, ByVal max As Integer) As Integer
            If value < min Then Return min
            If value > max Then Return max
            Return value
        End Function

    End Module

End Namespace
