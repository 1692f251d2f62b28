' Stand-in for the image-file classes of the charger maker's communication library (not to be
' had). The maker's encrypted .enc format is not decoded; these classes read a plain text format
' of their own:
'
' ================================== .enc file format ==================================
' One row a line; blank lines and lines starting with # are ignored; names are not
' case-sensitive. A row is a kind followed by name=value fields (no spaces inside a value):
'
'   SOFTWARE    version=3.1.0.12 data=0A1B2C3D...   firmware image; version is what the charger
'                                                   reports after loading (four parts: new type
'                                                   Major.Minor.Var.Build, two parts: old type Hi.Lo)
'   SOFTWARELOW version=3.1.0.12 data=...           firmware image for the low memory, only for a
'                                                   charger whose IsLowMemoryValid is True
'   ALGORITHM   id=12 version=3.4 data=...          charge algorithm: algorithm ID, version hi.lo
'                                                   (0..255 each), shown as AlgID12-v3.04
'
' data is the image as hexadecimal bytes (an even number of 0-9/A-F digits, at least one byte).
' A file holds software rows (SOFTWARE and/or SOFTWARELOW; the first one's version is installed)
' or ALGORITHM rows. TelneRio lists a file with software rows as software and one with only
' algorithm rows as algorithms, and takes a file larger than 1040 bytes for a composite of
' several algorithms: keep a single-algorithm file under 1040 bytes. Algorithm files are named
' like algid12-v3_4.enc (ID 12, version 3.4); the name is not read here.
' ======================================================================================

Imports System.Globalization
Imports System.IO

Namespace TorvaNo.Communications

    ''' <summary>
    ''' The rows of one .enc file (format at the top of this file).
    ''' </summary>
    Public Class EncFile

        ''' <summary>A firmware image.</summary>
        Public Class SoftwareRow
            Public version As String
            Public data As String
        End Class

        ''' <summary>A charge algorithm image.</summary>
        Public Class AlgorithmRow
            Public algId As Integer
            Public verHi As Integer
            Public verLo As Integer
            Public data As String
        End Class

        Public ReadOnly Software As New List(Of SoftwareRow)
        Public ReadOnly SoftwareLow As New List(Of SoftwareRow)
        Public ReadOnly Algorithm As New List(Of AlgorithmRow)

        ''' <summary>
        ''' Reads the file at path; False (and no rows) when it is missing, has no rows, or has a
        ''' row that is not in the format.
        ''' </summary>
        Public Function ReadENC(ByVal path As String) As Boolean
            Software.Clear()
            SoftwareLow.Clear()
            Algorithm.Clear()
            Try
                For Each text As String In File.ReadAllLines(path)
                    Dim line As String = text.Trim
                    If line = "" OrElse line.StartsWith("#") Then Continue For
                    Dim kind As String = ""
                    Dim pairs As New List(Of KeyValuePair(Of String, String))
                    If Not RecordText.SplitRecord(line, kind, pairs) Then Throw New FormatException("not a row: " & line)
                    Dim fields As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    For Each pair As KeyValuePair(Of String, String) In pairs
                        fields(pair.Key) = pair.Value
                    Next
                    Dim data As String = fields("data")
                    If data.Length = 0 OrElse data.Length Mod 2 <> 0 OrElse _
                       Not Array.TrueForAll(data.ToCharArray, AddressOf Uri.IsHexDigit) Then
                        Throw New FormatException("data is not hexadecimal bytes")
                    End If
                    Select Case kind.ToUpperInvariant
                        Case "SOFTWARE", "SOFTWARELOW"
                            Dim row As New SoftwareRow
                            row.version = fields("version")
                            If SoftwareVersion.Parse(row.version, True).IsValid = False Then Throw New FormatException("bad version " & row.version)
                            row.data = data
                            If kind.ToUpperInvariant = "SOFTWARE" Then Software.Add(row) Else SoftwareLow.Add(row)
                        Case "ALGORITHM"
                            Dim row As New AlgorithmRow
                            Dim ver() As String = fields("version").Split("."c)
                            If ver.Length <> 2 Then Throw New FormatException("bad version " & fields("version"))
                            row.algId = Integer.Parse(fields("id"), NumberStyles.None, CultureInfo.InvariantCulture)
                            row.verHi = Byte.Parse(ver(0), NumberStyles.None, CultureInfo.InvariantCulture)
                            row.verLo = Byte.Parse(ver(1), NumberStyles.None, CultureInfo.InvariantCulture)
                            row.data = data
                            Algorithm.Add(row)
                        Case Else
                            Throw New FormatException("unknown row " & kind)
                    End Select
                Next
            Catch ex As Exception
                Trace.WriteLine(String.Format("ReadENC {0}: {1}", path, ex.Message))
                Software.Clear()
                SoftwareLow.Clear()
                Algorithm.Clear()
                Return False
            End Try
            Return Software.Count + SoftwareLow.Count + Algorithm.Count > 0
        End Function
    End Class

    ''' <summary>
    ''' Several .enc files programmed in one job.
    ''' </summary>
    Public Class EncFileList
        Inherits List(Of EncFile)

        ''' <summary>
        ''' Reads the files in order; False when one of them could not be read (it is left out).
        ''' </summary>
        Public Function ReadENCs(ByVal paths As List(Of String)) As Boolean
            Dim bAll As Boolean = True
            Clear()
            For Each path As String In paths
                Dim file As New EncFile
                If file.ReadENC(path) Then
                    Add(file)
                Else
                    bAll = False
                End If
            Next
            Return bAll
        End Function
    End Class

    ''' <summary>
    ''' Identification of charge algorithms; one per process.
    ''' </summary>
    Public Class AlgoIdent
        Private Shared s_singleton As AlgoIdent

        Private Sub New()
        End Sub

        Public Shared Function GetSingleton() As AlgoIdent
            If s_singleton Is Nothing Then
                s_singleton = New AlgoIdent
            End If
            Return s_singleton
        End Function
    End Class

End Namespace
