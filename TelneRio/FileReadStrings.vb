Imports System.IO

''' <summary>
''' Reads one language's string file, "&lt;LANGUAGE&gt;.txt" beside the program (e.g. ENGLISH.txt).
''' Each line is KEY=text; blank lines and lines starting with ";" are skipped. The strings go into
''' the table as "KEY_LANGUAGE" in upper case, the form LangString.GetString looks up.
''' </summary>
Public Class FileReadStrings

    Private m_language As String

    Public Sub New(ByVal language As String)
        m_language = language.ToUpper()
    End Sub

    Public Function ReadFile(ByRef strings As Dictionary(Of String, String), ByRef strError As String) As Boolean
        Dim fileName As String = Path.Combine(Application.StartupPath, m_language + ".txt")
        Try
            For Each line As String In File.ReadAllLines(fileName, System.Text.Encoding.UTF8)
                Dim pos As Integer = line.IndexOf("="c)
                If line.Trim() = "" OrElse line.StartsWith(";") OrElse pos < 1 Then Continue For
                ' A key read again, e.g. by a second Init, replaces the earlier text.
                strings(line.Substring(0, pos).Trim().ToUpper() + "_" + m_language) = line.Substring(pos + 1).Trim()
            Next
        Catch ex As Exception
            strError = "Cannot read " + fileName + ": " + ex.Message
            Return False
        End Try
        Return True
    End Function

End Class
