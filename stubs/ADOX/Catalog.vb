' Stand-in for the ADOX.Catalog COM class (ADO extensions for DDL), which creates Jet database
' files. Here it creates the empty SQLite file that the OleDb stand-in (stubs/OleDb) opens.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite

Namespace Global.ADOX

    ''' <summary>
    ''' Found by CreateObject("ADOX.Catalog") through its ProgId, as the COM class is on Windows.
    ''' </summary>
    <ProgId("ADOX.Catalog")>
    Public Class Catalog

        ''' <summary>
        ''' Creates the database file named by Data Source in the Jet connection string. As with
        ''' ADOX, every failure is a COMException, and an existing file is not touched but fails
        ''' with "Database already exists.".
        ''' </summary>
        Public Sub Create(ByVal ConnectString As String)
            Const DATABASE_EXISTS As Integer = &H80040E17
            Dim path As String = Global.System.Data.OleDb.OleDbConnection.DataSourcePath(ConnectString)
            If File.Exists(path) Then
                Throw New COMException("Database already exists.", DATABASE_EXISTS)
            End If
            Try
                SqliteConnection.CreateFile(path)
            Catch ex As Exception
                Throw New COMException(ex.Message, ex.HResult)
            End Try
        End Sub

    End Class

End Namespace
