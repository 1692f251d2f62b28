''' <summary>
''' Holds localized strings for every known language in one shared dictionary and looks them up by a
''' key made from the string name and the current language. Init must run first: it registers the
''' language names and then loads each language's file into the dictionary, showing a message box
''' when a read fails.
''' </summary>
Public Class LangString

    Private Shared m_languageList As List(Of String) = New List(Of String)
    Private Shared m_language As String = "ENGLISH"
    Private Shared m_strings As System.Collections.Generic.Dictionary(Of String, String)

    Public Sub New()

    End Sub

    Public Shared Property Language() As String
        Get
            Return m_language
        End Get
        Set(ByVal value As String)
            m_language = value
        End Set
    End Property

    Public Sub Init()
        DefineKnownLanguages()
        LoadStringsAllLanguages()
    End Sub

    Public Function GetString(ByVal keyStr As String) As String
        ' Both parts are upper-cased, so "Title" with Language "French" looks up TITLE_FRENCH; a
        ' missing key returns an empty string.
        Dim key As String = keyStr.ToUpper() + "_" + m_language.ToUpper()
        Dim str As String = ""
        If m_strings.TryGetValue(key, str) Then
            Return (str)
        End If
        Return ""
    End Function

    Public Sub LoadStringsAllLanguages()
        m_strings = New System.Collections.Generic.Dictionary(Of String, String)

        For i As Integer = 0 To m_languageList.Count - 1
            LoadStrings(m_languageList(i))
        Next
    End Sub

    Public Sub LoadStrings(ByVal strLang As String)
        Dim readObj As FileReadStrings = New FileReadStrings(strLang)
        Dim strError As String = ""
        If Not readObj.ReadFile(m_strings, strError) Then
            MessageBox.Show(strError, "ERROR in reading language strings", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub DefineKnownLanguages()
        m_languageList.Add("ENGLISH")
        m_languageList.Add("FRENCH")
    End Sub
End Class
