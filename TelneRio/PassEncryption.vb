Imports System.Globalization
Imports System.Security.Cryptography
Imports System.Text
Imports Microsoft.Win32

''' <summary>
''' The program's licence and passcode check. A registration is issued by the maker as a text that
''' the user pastes between BEGIN and END (RegisterAppDlg); it is kept in the registry and verified
''' against the maker's public RSA key below, so only the maker can issue one.
''' </summary>
''' <remarks>
''' Registration text (the part between BEGIN and END, trimmed):
'''     FIELDS "." SIGNATURE
''' FIELDS is the field text as UTF-8 bytes and SIGNATURE the RSA signature (PKCS #1 v1.5, SHA-256,
''' made with the maker's private key) over exactly those bytes, both written as hexadecimal digits
''' (two per byte). White space inside the text is ignored. Hexadecimal holds no "BEGIN" or "END",
''' so the markers cannot be found inside the text itself.
''' The field text is twelve fields separated by line feeds (U+000A), in this order:
'''     timeStart     licence start, UTC, as yyyy-MM-ddTHH:mm:ssZ
'''     nLicenseDays  licence length in days from timeStart
'''     nNumLicenses  number of licenses issued
'''     strUserName, strAddress1, strAddress2, strState, strCountry, strPhone, strEmail
'''     strDevPW      developer passcode, empty for none
'''     strTechPW     technician passcode, empty for none
''' The text is stored as the string value "Registration" of the program's key
''' HKEY_LOCAL_MACHINE\SOFTWARE\TorvaNo Technologies Corp.\QuiQChargeTracking.
''' </remarks>
Public Class PassEncryption

    ''' <summary>
    ''' The operator level the program runs at.
    ''' </summary>
    Public Enum StartupMode
        User
        Technician
        Developer
    End Enum

    ''' <summary>
    ''' The fields of a validated registration.
    ''' </summary>
    Public Structure PassCryptRecord
        Public timeStart As Date
        Public nLicenseDays As Integer
        Public nNumLicenses As Integer
        Public strUserName As String
        Public strAddress1 As String
        Public strAddress2 As String
        Public strState As String
        Public strCountry As String
        Public strPhone As String
        Public strEmail As String
        Public strDevPW As String
        Public strTechPW As String
    End Structure

    ''' <summary>
    ''' The operator level chosen at login. Stays User unless LoginFormPW accepts a passcode.
    ''' </summary>
    Public Shared OperatorType As StartupMode = StartupMode.User

    ''' <summary>
    ''' The last registration that validated. Unset (timeStart at Date.MinValue) until one does.
    ''' </summary>
    Public Shared m_passCrypt As PassCryptRecord

    Private Const REG_KEY As String = "SOFTWARE\\TorvaNo Technologies Corp.\\QuiQChargeTracking"
    Private Const REG_VALUE As String = "Registration"
    Private Const FIELD_COUNT As Integer = 12
    Private Const TIME_FORMAT As String = "yyyy-MM-ddTHH:mm:ssZ"
    Private Const PUBLIC_KEY As String = "<RSAKeyValue><Modulus>kNVVEBqzFJJnXvS/CdzeEC+R1WKM4aO0OUIVTd6kVj8pPMHHiguctDeeibLxCzVYVix9yPHhvFIiCdTcJqTlz4BAQUYO227zGbgPoI3YJ3XjjosAUMAmJJGvyd3ziqPsZMxSFPXy5h6Te4TRgC/a181cgy1lmYgsv+F85Iy7Pf8lMnXG8qRMCg5WUR6SBB3C30CxuLnpvyvwsXYXnp5IwT+7YR6frW38CdwDEVMGGySwrv+0p9DgkgIzFy4+QKk+TsYDSFq2t6cE/p7U0gY7kFGYsgvt+PLtycSJc7kg+xvJLjsFLERNjQibOHaFbp6UeBBEH+KqwdfdJjR95DKpWw==</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"

    ''' <summary>
    ''' Loads the stored registration into m_passCrypt. Returns True only when one is stored and
    ''' validates.
    ''' </summary>
    Public Function GetRegisterPasscodes() As Boolean
        Dim strCipher As String = ReadReg()
        Return strCipher.Length > 0 AndAlso ValidateRegistration(strCipher)
    End Function

    ''' <summary>
    ''' True when the validated registration holds a technician or developer passcode and its time
    ''' has not run out.
    ''' </summary>
    Public Function IsValidTechPW() As Boolean
        Dim days, hours, minutes, seconds As Integer
        If String.IsNullOrEmpty(m_passCrypt.strTechPW) AndAlso String.IsNullOrEmpty(m_passCrypt.strDevPW) Then
            Return False
        End If
        Return GetTimeRemaining(m_passCrypt, days, hours, minutes, seconds)
    End Function

    ''' <summary>
    ''' Fills the licence time left. Returns False, leaving the counts as they were, when there is
    ''' no licence or its time has run out.
    ''' </summary>
    Public Function GetTimeRemaining(ByVal passCrypt As PassCryptRecord, ByRef days As Integer, ByRef hours As Integer, ByRef minutes As Integer, ByRef seconds As Integer) As Boolean
        Dim remain As TimeSpan = passCrypt.timeStart.AddDays(passCrypt.nLicenseDays) - Date.UtcNow
        If remain <= TimeSpan.Zero Then
            Return False
        End If
        days = remain.Days
        hours = remain.Hours
        minutes = remain.Minutes
        seconds = remain.Seconds
        Return True
    End Function

    ''' <summary>
    ''' Returns the stored registration text, or "" when none is stored.
    ''' </summary>
    Public Function ReadReg() As String
        Using regKey As RegistryKey = Registry.LocalMachine.OpenSubKey(REG_KEY, False)
            If regKey Is Nothing Then
                Return ""
            End If
            Return CStr(regKey.GetValue(REG_VALUE, ""))
        End Using
    End Function

    ''' <summary>
    ''' Stores the registration text, creating the program's key when it is missing.
    ''' </summary>
    Public Sub WriteCipher(ByVal strCipher As String)
        Using regKey As RegistryKey = Registry.LocalMachine.CreateSubKey(REG_KEY)
            regKey.SetValue(REG_VALUE, strCipher)
        End Using
    End Sub

    ''' <summary>
    ''' Returns True when the text is a registration signed by the maker (layout in the class
    ''' remarks), and then puts its fields in m_passCrypt. Otherwise m_passCrypt is left as it was.
    ''' </summary>
    Public Function ValidateRegistration(ByVal strCipher As String) As Boolean
        Dim parts() As String = System.Text.RegularExpressions.Regex.Replace(strCipher, "\s", "").Split("."c)
        If parts.Length <> 2 Then
            Return False
        End If
        Try
            Dim fieldBytes() As Byte = HexToBytes(parts(0))
            Dim signature() As Byte = HexToBytes(parts(1))
            Dim rec As New PassCryptRecord
            If Not ParseFields(Encoding.UTF8.GetString(fieldBytes), rec) Then
                Return False
            End If
            Using rsa As New RSACryptoServiceProvider()
                rsa.PersistKeyInCsp = False
                rsa.FromXmlString(PUBLIC_KEY)
                If Not rsa.VerifyData(fieldBytes, "SHA256", signature) Then
                    Return False
                End If
            End Using
            m_passCrypt = rec
            Return True
        Catch ex As FormatException
            Return False
        Catch ex As CryptographicException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Turns hexadecimal digits, two per byte, into bytes. Throws FormatException otherwise.
    ''' </summary>
    Private Shared Function HexToBytes(ByVal strHex As String) As Byte()
        If strHex.Length = 0 OrElse strHex.Length Mod 2 <> 0 Then
            Throw New FormatException("Odd or empty hexadecimal text.")
        End If
        Dim bytes(strHex.Length \ 2 - 1) As Byte
        For i As Integer = 0 To bytes.Length - 1
            If Not Byte.TryParse(strHex.Substring(2 * i, 2), NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, bytes(i)) Then
                Throw New FormatException("Not a hexadecimal digit pair.")
            End If
        Next
        Return bytes
    End Function

    ''' <summary>
    ''' Reads the field text (layout in the class remarks) into rec. Returns False when a field is
    ''' missing or a date or number does not parse.
    ''' </summary>
    Private Shared Function ParseFields(ByVal strFields As String, ByRef rec As PassCryptRecord) As Boolean
        Dim fields() As String = strFields.Split(ChrW(10))
        If fields.Length <> FIELD_COUNT Then
            Return False
        End If
        If Not Date.TryParseExact(fields(0), TIME_FORMAT, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal Or DateTimeStyles.AdjustToUniversal, rec.timeStart) _
            OrElse Not Integer.TryParse(fields(1), NumberStyles.None, CultureInfo.InvariantCulture, rec.nLicenseDays) _
            OrElse Not Integer.TryParse(fields(2), NumberStyles.None, CultureInfo.InvariantCulture, rec.nNumLicenses) Then
            Return False
        End If
        rec.strUserName = fields(3)
        rec.strAddress1 = fields(4)
        rec.strAddress2 = fields(5)
        rec.strState = fields(6)
        rec.strCountry = fields(7)
        rec.strPhone = fields(8)
        rec.strEmail = fields(9)
        rec.strDevPW = fields(10)
        rec.strTechPW = fields(11)
        Return True
    End Function
End Class
