' Stand-in for System.Data.OleDb.OleDbDataReader with the Jet 4.0 provider: reads the rows of a
' SQLite query through Mono.Data.Sqlite. TIMESTAMP columns come back as DateTime, INT columns as
' Integer and NULL as DBNull.Value, as from Jet.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbDataReader

        Private m_reader As SqliteDataReader

        Friend Sub New(ByVal reader As SqliteDataReader)
            Me.m_reader = reader
        End Sub

        Public Function Read() As Boolean
            Try
                Return Me.m_reader.Read()
            Catch ex As Exception
                Throw New OleDbException(ex)
            End Try
        End Function

        Public ReadOnly Property FieldCount() As Integer
            Get
                Return Me.m_reader.FieldCount
            End Get
        End Property

        Public Function GetName(ByVal ordinal As Integer) As String
            Return Me.m_reader.GetName(ordinal)
        End Function

        Default Public ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Try
                    Return Me.m_reader.GetValue(ordinal)
                Catch ex As Exception
                    Throw New OleDbException(ex)
                End Try
            End Get
        End Property

        Public Sub Close()
            Me.m_reader.Close()
        End Sub

    End Class

End Namespace
