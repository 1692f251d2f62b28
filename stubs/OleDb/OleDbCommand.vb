' Stand-in for System.Data.OleDb.OleDbCommand, OleDbParameterCollection, OleDbParameter and
' OleDbType with the Jet 4.0 provider. The Jet SQL of the program runs on SQLite through
' Mono.Data.Sqlite; the few places where Jet and SQLite differ are bridged here.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' The parameter types the program sets. A parameter made from text is VarWChar.
    ''' </summary>
    Public Enum OleDbType
        [Double] = 5
        [Date] = 7
        VarWChar = 202
    End Enum

    Public Class OleDbParameter

        Private m_type As OleDbType = OleDbType.VarWChar
        Private m_value As Object

        Friend Sub New(ByVal value As Object)
            Me.m_value = value
        End Sub

        Public Property OleDbType() As OleDbType
            Get
                Return Me.m_type
            End Get
            Set(ByVal value As OleDbType)
                Me.m_type = value
            End Set
        End Property

        Public Property Value() As Object
            Get
                Return Me.m_value
            End Get
            Set(ByVal value As Object)
                Me.m_value = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Jet binds the ? placeholders by position, so the parameter names are not kept.
    ''' </summary>
    Public Class OleDbParameterCollection

        Private m_list As New List(Of OleDbParameter)

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Dim parameter As New OleDbParameter(value)
            Me.m_list.Add(parameter)
            Return parameter
        End Function

        Friend ReadOnly Property Items() As List(Of OleDbParameter)
            Get
                Return Me.m_list
            End Get
        End Property

    End Class

    ''' <summary>
    ''' One SQL statement in Jet's dialect on a connection. Every failure of the engine is raised as
    ''' an OleDbException.
    ''' </summary>
    Public Class OleDbCommand

        Private m_commandText As String
        Private m_connection As OleDbConnection
        Private m_parameters As New OleDbParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            Me.m_commandText = cmdText
            Me.m_connection = connection
        End Sub

        Public Property CommandText() As String
            Get
                Return Me.m_commandText
            End Get
            Set(ByVal value As String)
                Me.m_commandText = value
            End Set
        End Property

        Public Property Connection() As OleDbConnection
            Get
                Return Me.m_connection
            End Get
            Set(ByVal value As OleDbConnection)
                Me.m_connection = value
            End Set
        End Property

        Public ReadOnly Property Parameters() As OleDbParameterCollection
            Get
                Return Me.m_parameters
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Try
                Return CreateSqliteCommand().ExecuteNonQuery()
            Catch ex As Exception
                Throw New OleDbException(ex)
            End Try
        End Function

        Public Function ExecuteScalar() As Object
            Try
                Return CreateSqliteCommand().ExecuteScalar()
            Catch ex As Exception
                Throw New OleDbException(ex)
            End Try
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Try
                Return New OleDbDataReader(CreateSqliteCommand().ExecuteReader())
            Catch ex As Exception
                Throw New OleDbException(ex)
            End Try
        End Function

        ''' <summary>
        ''' Jet's "DELETE * FROM" is SQLite's "DELETE FROM". Jet compares text without regard to
        ''' case, so a text column made by CREATE TABLE gets COLLATE NOCASE, which also holds for
        ''' its indexes, views and ORDER BY.
        ''' </summary>
        Private Shared Function ToSqlite(ByVal jetSql As String) As String
            Dim sql As String = Regex.Replace(jetSql, "^\s*DELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            If Regex.IsMatch(sql, "^\s*CREATE\s+TABLE\b", RegexOptions.IgnoreCase) Then
                sql = Regex.Replace(sql, "\bVARCHAR\b(\s*\(\s*\d+\s*\))?", "$0 COLLATE NOCASE", RegexOptions.IgnoreCase)
            End If
            Return sql
        End Function

        Private Function CreateSqliteCommand() As SqliteCommand
            Dim command As New SqliteCommand(ToSqlite(Me.m_commandText), Me.m_connection.Sqlite)
            Dim columnTypes As List(Of String) = Nothing
            Dim index As Integer = 0
            For Each parameter As OleDbParameter In Me.m_parameters.Items
                Dim sqliteParameter As New SqliteParameter()
                Select Case parameter.OleDbType
                    Case OleDbType.Date
                        sqliteParameter.DbType = DbType.DateTime
                        sqliteParameter.Value = parameter.Value
                    Case OleDbType.Double
                        sqliteParameter.DbType = DbType.Double
                        sqliteParameter.Value = parameter.Value
                    Case Else
                        If columnTypes Is Nothing Then
                            columnTypes = ParameterColumnTypes()
                        End If
                        sqliteParameter.Value = ConvertText(parameter.Value, If(index < columnTypes.Count, columnTypes(index), ""))
                End Select
                command.Parameters.Add(sqliteParameter)
                index += 1
            Next
            Return command
        End Function

        ''' <summary>
        ''' The declared type of the column that each ? is stored in or compared with: the column
        ''' list of an INSERT, otherwise the "column = ?" terms. "" where it is not known.
        ''' </summary>
        Private Function ParameterColumnTypes() As List(Of String)
            Dim names As New List(Of String)
            Dim insert As Match = Regex.Match(Me.m_commandText, "^\s*INSERT\s+INTO\s+\w+\s*\(([^)]*)\)", RegexOptions.IgnoreCase)
            If insert.Success Then
                For Each name As String In insert.Groups(1).Value.Split(","c)
                    names.Add(name.Trim())
                Next
            Else
                For Each term As Match In Regex.Matches(Me.m_commandText, "(\w+)\s*=\s*\?")
                    names.Add(term.Groups(1).Value)
                Next
            End If

            Dim declared As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim table As Match = Regex.Match(Me.m_commandText, "\b(?:INTO|FROM)\s+(\w+)", RegexOptions.IgnoreCase)
            Using info As New SqliteCommand("PRAGMA table_info(" & table.Groups(1).Value & ")", Me.m_connection.Sqlite)
                Using reader As SqliteDataReader = info.ExecuteReader()
                    While reader.Read()
                        declared(CStr(reader("name"))) = CStr(reader("type"))
                    End While
                End Using
            End Using

            Dim types As New List(Of String)
            For Each name As String In names
                types.Add(If(declared.ContainsKey(name), declared(name).ToUpperInvariant(), ""))
            Next
            Return types
        End Function

        ''' <summary>
        ''' Jet reads text meant for a date or number column in the regional format and refuses
        ''' text it cannot read; SQLite would keep the text as it is.
        ''' </summary>
        Private Shared Function ConvertText(ByVal value As Object, ByVal columnType As String) As Object
            If Not TypeOf value Is String Then
                Return value
            End If
            Select Case columnType
                Case "TIMESTAMP"
                    Dim dt As DateTime
                    If DateTime.TryParse(CStr(value), Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None, dt) Then
                        Return dt
                    End If
                Case "INT"
                    Dim number As Double
                    If Double.TryParse(CStr(value), Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, number) Then
                        Return number
                    End If
                Case Else
                    Return value
            End Select
            Throw New InvalidCastException("Data type mismatch in criteria expression.")
        End Function

    End Class

End Namespace
