Imports System.Data.OleDb
Imports System.Math
Imports System.Runtime.InteropServices


''' <summary>
''' This will contain all the query oriented commands
''' </summary>
''' <remarks></remarks>
Public Class DataBase
    Implements System.IDisposable


    ''' <summary>
    ''' The database file is created if needed and the connection is opened in the constructor.
    ''' It stays open until Dispose.
    ''' </summary>
    Private m_dataPath As String
    Protected m_conn As OleDb.OleDbConnection = Nothing

    Public Enum AddRecordResult
        Success = 0
        Failed = 1
        DuplicateRecordFound = 2
        Header = 3
    End Enum

    ''' <summary>
    ''' The file must be created before connecting. If it already exists, creation fails
    ''' silently and the existing file is used.
    ''' </summary>
    Public Sub New(ByVal DataBaseFileName As String)
        Me.m_dataPath = DataBaseFileName
        CreateAccessDatabase(m_dataPath)
        m_conn = GetConnection()
        m_conn.Open()
    End Sub

    ''' <summary>
    ''' Returns Header, DuplicateRecordFound, Success or Failed. A row whose field count differs
    ''' from config.Size is Failed.
    ''' </summary>
    Protected Function AddRow(ByRef [record] As String, ByRef config As DataBaseTableConfiguration) As AddRecordResult
        Dim result As AddRecordResult = AddRecordResult.Failed
        ' Variables
        Dim values() As String = [record].Split(",")
        Dim i As Integer
        Dim insertCommand As String
        Dim index As Integer

        ' The header row is recognised only when it equals config.GetNames exactly, with the
        ' same spacing and case.
        If [record] = config.GetNames Then
            result = AddRecordResult.Header
        ElseIf values.Length = config.Size Then
            ' Convert Timestamps found in csv file to non-linux style
            For i = 0 To config.Size - 1
                If config.GetColumnType(i) = "TIMESTAMP" Then
                    values(i) = ConvertCsvTimestamp(values(i))
                End If
            Next

            ' Make sure the record to add is not already in the database.
            If RowExists(values, config) Then
                result = AddRecordResult.DuplicateRecordFound ' Duplicate found
            Else
                ' Read in from csv file. Break it into value fields
                ' Now we get the SQL command written and ready to run.
                insertCommand = _
                 "INSERT INTO " & config.TableName & " (" & _
                  config.GetNames & _
                  ") VALUES ("

                Dim insertSqlCommand As New OleDbCommand()

                ' Add the values to the table
                For index = 0 To config.Size - 1
                    ' OLE DB binds ? placeholders by position, so parameters must be added in
                    ' column order.
                    insertCommand += "?,"
                    AddColumnParameter(insertSqlCommand, config.GetColumnType(index), values(index), index)
                Next index
                ' Make the final, necessary changes 
                ' to our insert command.
                insertCommand = insertCommand.Substring(0, insertCommand.Length - 1)
                insertCommand += ")"

                insertSqlCommand.CommandText = insertCommand
                insertSqlCommand.Connection = m_conn
                If ExecuteParameterCommand(insertSqlCommand) Then
                    result = AddRecordResult.Success
                End If


            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Doubles the single quotes of a text value so it stays inside its SQL literal
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function EscapeSqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Adds a positional parameter holding a column value of the record
    ''' </summary>
    Private Sub AddColumnParameter(ByVal sqlCommand As OleDbCommand, ByVal columnType As String, ByVal value As String, ByVal index As Integer)
        ' The value starts as a string. It is retyped only if the column type parses.
        Dim parameter As OleDbParameter = sqlCommand.Parameters.AddWithValue("@p" & index.ToString(), value)
        Select Case columnType
            Case "VARCHAR"
            Case "TIMESTAMP"
                Dim dt As DateTime
                ' The exact pattern is the form produced by ConvertCsvTimestamp and
                ' GetTimeString. If neither parse succeeds, the raw string is bound.
                If DateTime.TryParseExact(value, "yyyy-MM-dd HH.mm.ss", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dt) _
                    OrElse DateTime.TryParse(value, Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None, dt) Then
                    parameter.OleDbType = OleDbType.Date
                    parameter.Value = dt
                End If
            Case Else
                Dim number As Double
                ' Invariant culture means "3.5" parses the same under any regional setting. An
                ' empty or non-numeric value stays a string.
                If Double.TryParse(value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then
                    parameter.OleDbType = OleDbType.Double
                    parameter.Value = number
                End If
        End Select
    End Sub

    Private Function ExecuteParameterCommand(ByVal aSqlCommand As OleDbCommand) As Boolean
        Dim strEx As String
        Dim bRetVal As Boolean = False
        Try
            ' Only OleDbException is caught. Any other exception reaches the caller.
            aSqlCommand.ExecuteNonQuery()
            bRetVal = True
        Catch ex As OleDbException
            strEx = ""
            For Each er As OleDb.OleDbError In ex.Errors
                strEx += er.ToString + ControlChars.NewLine
            Next
            Trace.WriteLine(strEx)
            ' The message box blocks until the user closes it, once per failed row.
            MsgBox(strEx, MsgBoxStyle.Exclamation)
        End Try
        Return bRetVal
    End Function

    Private Function ExecuteParameterScalar(ByVal aSqlCommand As OleDbCommand) As Object
        Dim returnValue As Object = Nothing
        Dim strEx As String
        Try
            ' Returns Nothing if the query fails.
            returnValue = aSqlCommand.ExecuteScalar
        Catch ex As OleDbException
            strEx = ""
            For Each er As OleDb.OleDbError In ex.Errors
                strEx += er.ToString + ControlChars.NewLine
            Next
            MsgBox(strEx, MsgBoxStyle.Exclamation)
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Allows read/write commands to the db...
    ''' </summary>
    ''' <param name="commandString"></param>
    Protected Function Command(ByRef commandString As String, Optional ByVal suppressMsgBox As Boolean = False) As Boolean
        Dim aSqlCommand As OleDbCommand
        Dim ex As OleDbException
        Dim strEx As String
        Dim er As OleDb.OleDbError

        Dim bRetVal As Boolean = False

        Try
            aSqlCommand = New OleDbCommand(commandString, m_conn)
            aSqlCommand.ExecuteNonQuery()
            bRetVal = True
        Catch ex
            strEx = ""
            For Each er In ex.Errors
                strEx += er.ToString + ControlChars.NewLine
            Next
            Trace.WriteLine(strEx)
            ' suppressMsgBox keeps the failure in the trace only.
            If Not suppressMsgBox Then
                MsgBox(strEx, MsgBoxStyle.Exclamation)
            End If
        End Try
        Return bRetVal
    End Function

    ''' <summary>
    ''' Executes command that returns a scalar. Returns a null
    ''' on failure
    ''' </summary>
    ''' <param name="commandString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function CommandScalar(ByRef commandString As String) As Object
        Dim returnValue As Object = Nothing
        Dim aSqlCommand As OleDbCommand
        Dim ex As OleDbException
        Dim strEx As String
        Dim er As OleDb.OleDbError

        Try
            aSqlCommand = New OleDbCommand(commandString, m_conn)
            returnValue = aSqlCommand.ExecuteScalar
        Catch ex
            strEx = ""
            For Each er In ex.Errors
                strEx += er.ToString + ControlChars.NewLine
            Next
            MsgBox(strEx, MsgBoxStyle.Exclamation)
        End Try
        Return returnValue
    End Function

    ' ReadAllRecords()
    ' This might be useful at some point, but 
    ' likely not for what we are doing here
    Protected Function ReadAllRecords(ByRef selectCommand As String) As String()
        Dim strReturnData() As String = {""}
        Dim reader As OleDbDataReader = Nothing
        Dim fieldIndex As Integer
        Dim rowIndex As Integer = 0

        reader = CommandReader(selectCommand)

        ' The first Read fetches a row, so column names are collected only when there is at
        ' least one row. With no rows, the result is a single empty string.
        If reader IsNot Nothing AndAlso reader.Read() Then
            ' Add header if possible
            For fieldIndex = 0 To reader.FieldCount - 1
                strReturnData(rowIndex) += reader.GetName(fieldIndex) + ","
            Next

            If strReturnData(rowIndex).Length < 1 Then
                strReturnData(rowIndex) = ""
            Else
                strReturnData(rowIndex) = strReturnData(rowIndex).Substring(0, strReturnData(rowIndex).Length - 1)
            End If


            rowIndex += 1
            ' Do...Loop While is used because the first row was already fetched by the Read
            ' above.
            Do
                ReDim Preserve strReturnData(rowIndex)
                ' Read in the comma delimited record...
                strReturnData(rowIndex) = ""
                For fieldIndex = 0 To reader.FieldCount - 1
                    ' Check for null values...
                    If reader.Item(fieldIndex) Is DBNull.Value Then
                        strReturnData(rowIndex) += ","
                    Else
                        strReturnData(rowIndex) += reader.Item(fieldIndex) & ","
                    End If
                Next

                If strReturnData(rowIndex).Length < 1 Then
                    strReturnData(rowIndex) = ""
                Else
                    strReturnData(rowIndex) = strReturnData(rowIndex).Substring(0, strReturnData(rowIndex).Length - 1)
                End If

                rowIndex += 1
            Loop While reader.Read
        End If
        If reader IsNot Nothing Then reader.Close()

        Return strReturnData


    End Function

    ''' <summary>
    ''' Returns null on exception, otherwise return the reader.
    ''' User MUST close the reader...
    ''' </summary>
    ''' <param name="commandString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function CommandReader(ByRef commandString As String) As OleDbDataReader
        ' Returns Nothing when the query fails, so callers must check for it before reading.
        Dim returnReader As OleDbDataReader = Nothing 'correct failure condition to return Nothing
        Dim aSqlCommand As OleDbCommand
        Dim ex As OleDbException
        Dim strEx As String
        Dim er As OleDb.OleDbError

        Try
            aSqlCommand = New OleDbCommand(commandString, m_conn)
            returnReader = aSqlCommand.ExecuteReader
        Catch ex
            strEx = ""
            For Each er In ex.Errors
                strEx += er.ToString + ControlChars.NewLine
            Next
            MsgBox(strEx, MsgBoxStyle.Exclamation)
        End Try
        Return returnReader


    End Function


    ''' <summary>
    ''' Takes a DateTime input and creates 
    ''' the string portion to be added to the record
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTimeString(ByVal dt As DateTime) As String
        ' The time uses dots, not colons. This matches the exact pattern AddColumnParameter
        ' tries first.
        Dim strTimeFormat As String = "{0:D4}-{1:D2}-{2:D2} {3:D2}.{4:D2}.{5:D2}"
        Return String.Format(strTimeFormat, _
                             dt.Year, dt.Month, dt.Day, _
                             dt.Hour, dt.Minute, dt.Second)
    End Function

    Private Function ConvertCsvTimestamp(ByRef csvTimeStamp As String) As String
        Dim year As Integer
        Dim month As Integer
        Dim day As Integer
        Dim hour As Integer
        Dim minute As Integer
        Dim second As Integer

        ' Expects 24 characters: a 3-letter day, space, 3-letter month, space, 2-digit day,
        ' space, HH:mm:ss, space and a 4-digit year. Any other length is returned unchanged.
        If csvTimeStamp.Length <> 24 Then
            Return csvTimeStamp
        End If

        ' The implicit string-to-Integer conversion throws if these positions are not digits,
        ' and the exception leaves AddRow.
        year = csvTimeStamp.Substring(20, 4)

        day = csvTimeStamp.Substring(8, 2)

        hour = csvTimeStamp.Substring(11, 2)
        minute = csvTimeStamp.Substring(14, 2)
        second = csvTimeStamp.Substring(17, 2)
        Select Case csvTimeStamp.Substring(4, 3).ToUpper
            Case "JAN"
                month = 1
            Case "FEB"
                month = 2
            Case "MAR"
                month = 3
            Case "APR"
                month = 4
            Case "MAY"
                month = 5
            Case "JUN"
                month = 6
            Case "JUL"
                month = 7
            Case "AUG"
                month = 8
            Case "SEP"
                month = 9
            Case "OCT"
                month = 10
            Case "NOV"
                month = 11
            Case "DEC"
                month = 12
            Case Else
                ' An unrecognised month leaves the value unchanged.
                Return csvTimeStamp
        End Select

        Dim strTimeFormat As String = "{0:D4}-{1:D2}-{2:D2} {3:D2}.{4:D2}.{5:D2}"
        Return String.Format(strTimeFormat, _
                             year, month, day, _
                             hour, minute, second)
    End Function

    ''' <summary>
    ''' Creates the actual access database in Microsoft Jet
    ''' Format. Call this BEFORE attempting to connect to db file
    ''' </summary>
    ''' <param name="DatabaseFullPath">DB file to create</param>
    ''' <returns>True on success. False on failure</returns>
    ''' <remarks></remarks>
    Private Function CreateAccessDatabase(ByRef DatabaseFullPath As String) As Boolean
        ' The catalog is found by its ProgId.
        Dim cat As ADOX.Catalog
        Dim bRetVal As Boolean = False
        cat = CreateObject("ADOX.Catalog")
        Try
            ' The password here must match the one in GetConnection, or the new file cannot be
            ' opened.
            cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + DatabaseFullPath + ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD")
            bRetVal = True
        Catch exc As System.Runtime.InteropServices.COMException

        Finally
            cat = Nothing
        End Try
        Return bRetVal
    End Function

    Private Function GetConnection() As OleDbConnection
        Dim connection As OleDbConnection = Nothing

        ' Only builds the connection. The constructor opens it.
        connection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + m_dataPath + ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD")
        If Not IsNothing(connection) Then
            Return connection
        Else
            Return New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + m_dataPath)
        End If
    End Function

    ''' <summary>
    ''' A row counts as present when every column of the
    ''' record matches a row in the table
    ''' </summary>
    ''' <param name="record">We are checking if this row exists in the db</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function RowExists(ByRef [record] As String(), ByRef config As DataBaseTableConfiguration) As Boolean
        Dim selectQuery As String
        Dim rowFound As Boolean
        Dim index As Integer

        rowFound = False

        selectQuery = "SELECT COUNT(*) " + _
                      "FROM " + config.TableName + " " + _
                      "WHERE "

        Dim selectSqlCommand As New OleDbCommand()

        For index = 0 To config.Size - 1
            ' Each column is compared with equality, so a row counts as present only if every
            ' column matches.
            selectQuery += config.GetColumnName(index) + " = ? AND "
            AddColumnParameter(selectSqlCommand, config.GetColumnType(index), [record](index), index)
        Next
        ' Removes the trailing " AND " (5 characters).
        selectQuery = selectQuery.Substring(0, selectQuery.Length - 5)

        selectSqlCommand.CommandText = selectQuery
        selectSqlCommand.Connection = m_conn
        If CInt(ExecuteParameterScalar(selectSqlCommand)) > 0 Then
            rowFound = True
        End If

        Return rowFound
    End Function


    Private disposedValue As Boolean = False        ' To detect redundant calls
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The connection is closed only on the first Dispose.
                m_conn.Close()
                m_conn.Dispose()
            End If
        End If

        Me.disposedValue = True
    End Sub


    ''' <summary>
    ''' Implement IDisposable. Do not make this method 
    ''' overridable. A derived class should not be able 
    ''' to override this method.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  
        ' Put cleanup code in Dispose(ByVal disposing As Boolean)
        '       above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
