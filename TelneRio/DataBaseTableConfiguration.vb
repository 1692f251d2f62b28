' Holds a table name and two parallel arrays of column names and column types, filled from a grid
' with one row per column. It renders them as comma-joined lists or as a comma-joined "name type"
' column list. After construction the data is read-only and is read either by index or as a whole.
Option Strict On
Option Explicit On
Option Infer Off
Public Class DataBaseTableConfiguration

    Private m_name As String

    Private m_columnNames() As String
    Private m_columnTypes() As String


    Public Sub New(ByRef name As String, _
                    ByRef configuration As String(,))



        ' Each row must have exactly two entries: the name at index 0 and the type at index 1. Any
        ' other width raises, but the row count is not checked.
        If configuration.GetLength(1) <> 2 Then
            Throw New Exception("Invalid Database Table configuration")
        End If

        m_name = name
        ReDim m_columnNames(configuration.GetLength(0) - 1)
        ReDim m_columnTypes(configuration.GetLength(0) - 1)

        ' Row i of the grid becomes slot i of both arrays, so a name and its type stay paired by
        ' index.
        For i As Integer = 0 To configuration.GetLength(0) - 1
            m_columnNames.SetValue(configuration(i, 0), i)
            m_columnTypes.SetValue(configuration(i, 1), i)
        Next


    End Sub

    Public Function GetNames() As String
        Dim names As String = ""

        For Each strName As String In m_columnNames
            names &= strName & ","
        Next

        ' Drops the trailing comma, so names "id" and "ts" build "id,ts," and return "id,ts". With
        ' no columns the length is -1 and Substring throws.
        Return names.Substring(0, names.Length - 1)


    End Function

    Public Function GetColumnName(index As Integer) As String
        Return m_columnNames(index)
    End Function

    Public Function GetTypes() As String
        Dim types As String = ""

        For Each strType As String In m_columnTypes
            types &= strType & ","
        Next

        Return types.Substring(0, types.Length - 1)


    End Function

    Public Function GetColumnType(index As Integer) As String
        Return m_columnTypes(index)
    End Function

    Public Function GetCreateTableString() As String
        Dim strCmd As String = ""
        For i As Integer = 0 To m_columnNames.Length - 1
            strCmd &= m_columnNames(i) & " " & m_columnTypes(i) & ","
        Next

        ' For id/INTEGER and ts/TEXT this returns "id INTEGER,ts TEXT". That is only the column
        ' list, with no table name and no parentheses.
        Return strCmd.Substring(0, strCmd.Length - 1)

    End Function

    Public Function Size() As Integer
        Return m_columnNames.Length
    End Function

    Public Function TableName() As String
        Return m_name
    End Function

End Class
