' Stand-in for System.Data.OleDb.OleDbException, OleDbErrorCollection and OleDbError, raised by
' the Jet stand-in (OleDbConnection, OleDbCommand, OleDbDataReader) for every failure.

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Carries the failure of the database engine as one OleDbError in Errors.
    ''' </summary>
    Public NotInheritable Class OleDbException
        Inherits Common.DbException

        Private m_errors As OleDbErrorCollection

        Friend Sub New(ByVal cause As Exception)
            MyBase.New(cause.Message, cause)
            Me.m_errors = New OleDbErrorCollection(New OleDbError(cause.Message))
        End Sub

        Public ReadOnly Property Errors() As OleDbErrorCollection
            Get
                Return Me.m_errors
            End Get
        End Property

    End Class

    Public NotInheritable Class OleDbErrorCollection
        Inherits Collections.ObjectModel.ReadOnlyCollection(Of OleDbError)

        Friend Sub New(ByVal ParamArray errors() As OleDbError)
            MyBase.New(errors)
        End Sub

    End Class

    Public NotInheritable Class OleDbError

        Private m_message As String

        Friend Sub New(ByVal message As String)
            Me.m_message = message
        End Sub

        ''' <summary>
        ''' The message of the error, as OleDbError.ToString gives it.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.m_message
        End Function

    End Class

End Namespace
