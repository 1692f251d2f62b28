' Stand-in for System.Data.OleDb.OleDbConnection with the Jet 4.0 provider, which Mono does not
' have. The database file is a SQLite file opened through Mono.Data.Sqlite.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' One open database file. Of the Jet connection string only Data Source is used: Provider and
    ''' the Jet OLEDB keys, the password among them, are ignored.
    ''' </summary>
    Public Class OleDbConnection
        Implements IDisposable

        Private m_sqlite As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Dim builder As New SqliteConnectionStringBuilder()
            builder.DataSource = DataSourcePath(connectionString)
            Me.m_sqlite = New SqliteConnection(builder.ConnectionString)
        End Sub

        ''' <summary>
        ''' The Data Source of a Jet connection string as a path of this system: "\" becomes "/",
        ''' because the native SQLite library gets the path as it is.
        ''' </summary>
        Friend Shared Function DataSourcePath(ByVal connectionString As String) As String
            Dim builder As New Common.DbConnectionStringBuilder()
            builder.ConnectionString = connectionString
            Return CStr(builder("Data Source")).Replace("\", "/")
        End Function

        Friend ReadOnly Property Sqlite() As SqliteConnection
            Get
                Return Me.m_sqlite
            End Get
        End Property

        ''' <summary>
        ''' A file that is not a database fails here, as it does with Jet.
        ''' </summary>
        Public Sub Open()
            Try
                Me.m_sqlite.Open()
            Catch ex As Exception
                Throw New OleDbException(ex)
            End Try
        End Sub

        Public Sub Close()
            Me.m_sqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Me.m_sqlite.Dispose()
        End Sub

    End Class

End Namespace
