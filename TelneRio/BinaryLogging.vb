Imports System.IO

''' <summary>
''' BinaryLogging records the charger readings to a binary log file while the event is being run.
''' </summary>
''' <remarks></remarks>
<CLSCompliant(False)> _
Public Class BinaryLogging
    Implements System.IDisposable


    ''' <summary>
    ''' Readings go to an open BinaryWriter and to m_data at the same time. m_data is what
    ''' GetMoreData hands to the display, and localMutex guards it.
    ''' </summary>
    Private MAX_TIMEZONE_STRLEN As Integer = 32
    Private Const FIVE_SECONDS As Integer = 5000 '5000ms->5 seconds
    ''' <summary>
    ''' This is Shared, so every instance measures time offsets from the most recent StartLogging
    ''' call made by any instance.
    ''' </summary>
    Private Shared m_startTime As DateTime = Nothing
#Region "Member Variables"
    Private Const BINLOG_FOLDERNAME As String = "BinaryLogs"
    Private Const BINLOG_DEFAULTNAME As String = "UNKNOWN"
    Private Const HDRBLK_SIGNATURE As Int32 = 1893642508
    Private Const LINEEND_SIGNATURE As Int32 = 234950145
    Private localMutex As New Threading.Mutex


    Private serialNumber As String = ""
    Private fileName As String = ""
    Private eventNumber As Integer = 0
    Private startTime As DateTime = Nothing
    Private outWriter As BinaryWriter = Nothing
    Private endTime As DateTime = Nothing
#End Region 'Member Variables

    ''' <summary>
    ''' Holds the fields that ReadSignatureBlock fills in. A header is accepted only when
    ''' nHdrSignature equals HDRBLK_SIGNATURE.
    ''' </summary>
    Public Structure BinLogHeader
        Public nVersionNum As Int32
        Public serialNumber As String
        Public nEventNum As Integer
        Public dPerCellFactor As Double
        Public nHdrSignature As Int32

    End Structure


    Public Enum BinLogEntryType
        VoltBattFilt
        VoltBattTemp
        Current
        InternalTemp
        BatteryTemp
        AmpHours
        ElapsedTime
    End Enum

    ''' <summary>
    ''' Negative values are failures found after the header. FileHeaderFailed is 0 and FileOK is 1.
    ''' </summary>
    Public Enum ReadFileState
        DataBlockBad = -3
        FirstDataBlockBad = -2
        NoDataBlocks = -1
        FileHeaderFailed = 0
        FileOK = 1
    End Enum

    ''' <summary>
    ''' What line entry entails
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure BinLogEntry
        ''' <summary>
        ''' The file layout is fixed by AddReadingToFile, not by this field order. There,
        ''' nStackSpace is written before dGPAmpHours.
        ''' </summary>
        Public nTimeOffset As Int32
        Public nEventID As Int32
        Public nAlgID As Int32
        Public nAlgVerHigh As Int32
        Public nAlgVerLow As Int32
        Public nSW As Int32
        Public nAlgState As Int32
        Public nDurationSec As Int32
        Public dVoltFilt As Double
        Public dVoltTempComp As Double
        Public dCurrent As Double
        Public dRefVoltage As Double
        Public dRefCurrent As Double
        Public nFaults As Int32
        Public nExceptions As Int32
        Public nChgStatus As Int32
        Public dIntTemp As Double
        Public dBattTemp As Double
        Public dAmpHours As Double
        Public nStackSpace As Int32
        Public dGPAmpHours As Double
        Public nLogSignature As Int32
    End Structure

    Private m_hdr As BinLogHeader
    ''' Keeps track of what data we are operating on
    Private m_data As List(Of BinLogEntry) = Nothing

    ''' <summary>
    ''' Raised on the thread that called AddReading, after the entry is in the file and in m_data.
    ''' </summary>
    Public Event MoreDataAvailable(ByVal logEntry As BinLogEntry)
    'Event for handlers that want to know when we are holding a finished product 

    ''' <summary>
    ''' Creates a subfolder to hold the logging data
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Init()
        CreateSubFolder()
    End Sub

    ''' <summary>
    ''' Reads the application version "x.x.x.x" and produces an int representation of it "AABBCCDD"
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetVersionInt() As Int32
        Dim nVerInt As Int32 = 0
        ' If there are fewer than four segments, a segment is not numeric, or the Int32 assignment
        ' overflows, the function returns 0.
        Try
            Dim nSegA, nSegB, nSegC, nSegD As Int32
            Dim versionSegments() As String = Split(Application.ProductVersion, ".")
            nSegA = Convert.ToInt32(versionSegments.GetValue(0))
            nSegB = Convert.ToInt32(versionSegments.GetValue(1))
            nSegC = Convert.ToInt32(versionSegments.GetValue(2))
            nSegD = Convert.ToInt32(versionSegments.GetValue(3))

            nVerInt = nSegA * &H1000000L '256*256*256
            nVerInt += nSegB * &H10000 '256 * 256
            nVerInt += nSegC * &H100
            nVerInt += nSegD
        Catch ex As Exception
            Trace.WriteLine("Failed in GetVersionInt - " + ex.Message)
        End Try
        Return nVerInt
    End Function 'GetVersionInt
    ''' <summary>
    ''' Call this before beginning a lap. First call writes the beginning of the file.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function StartLogging(ByVal strSN As String, ByVal nEventNum As Integer, dPerCellFactor As Double) As Boolean
        Dim bRetVal As Boolean
        ' A file still open from an earlier lap is closed first.
        EndLogging()

        ' All nTimeOffset values in AddReading are measured from this moment.
        m_startTime = DateTime.Now

        ' Define a file for our data.
        serialNumber = BINLOG_DEFAULTNAME
        If strSN.Trim.Length > 0 Then
            ' An empty or blank serial leaves the file name as UNKNOWN. Otherwise the serial is
            ' trimmed and upper-cased.
            serialNumber = strSN.ToUpper.Trim
        End If
        fileName = CreateBinaryLogFileName(serialNumber, nEventNum)
        Trace.WriteLine(fileName)

        Dim filePath As String
        filePath = Application.StartupPath + "\" + BINLOG_FOLDERNAME + "\" + fileName

        localMutex.WaitOne(FIVE_SECONDS)

        ' A fresh list is made for each log, so GetMoreData callers should restart their count at
        ' 0.
        m_data = New List(Of BinLogEntry)

        localMutex.ReleaseMutex()
        ' The name has only one-second resolution, so a restart within the same second reuses the
        ' path. Deleting first lets CreateNew succeed.
        If FileIO.FileSystem.FileExists(filePath) Then
            FileIO.FileSystem.DeleteFile(filePath)
        End If

        Try
            Dim saveFile As FileStream = File.Open(filePath, FileMode.CreateNew)
            outWriter = New BinaryWriter(saveFile)
            bRetVal = True
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

        If bRetVal Then WriteFileHeader(outWriter, nEventNum, dPerCellFactor)
        Return bRetVal
    End Function

    ''' <summary>
    ''' Calling this twice is harmless. Setting outWriter to Nothing makes the next AddReading open
    ''' a new file.
    ''' </summary>
    Public Sub EndLogging()
        If Not IsNothing(outWriter) Then
            outWriter.Flush()

            outWriter.Close()

            m_data.Clear()
        End If

        outWriter = Nothing
        m_data = Nothing
    End Sub
    ''' <summary>
    ''' User should call this when he wants to see any changes in the baseline data
    ''' </summary>
    ''' <param name="nNumPointsSoFar"></param>
    ''' <param name="retDataList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMoreData(ByRef nNumPointsSoFar As Int32, ByRef retDataList As List(Of BinLogEntry)) As Boolean
        'return false if no new data...
        'return true, and the new data to return in retDataList
        Dim nDataSize As Int32 = 0

        'lock access to logList so we can be sure the number is accurate
        If Not IsNothing(m_data) Then
            ' This only takes a snapshot of the count. Entries added later are picked up on the
            ' next call.
            localMutex.WaitOne(FIVE_SECONDS)
            nDataSize = m_data.Count
            localMutex.ReleaseMutex()
        End If

        If nNumPointsSoFar < nDataSize Then
            ' Starts one entry before the caller's count, so the last entry already returned is
            ' sent again. For example, if the caller has 5 and the list holds 8, indices 4 to 7
            ' are returned and nNumPointsSoFar becomes 8. On the first call (0), copying starts at
            ' 0.
            Dim currIndex As Int32 = nNumPointsSoFar - 1 'catch the last point that was only partially flushed in progress
            If currIndex < 0 Then
                currIndex = 0 'obviously
            End If
            retDataList = New List(Of BinLogEntry)
            Dim index As Int32
            For index = currIndex To nDataSize - 1

                Dim bleInstance As New BinLogEntry
                localMutex.WaitOne()
                bleInstance = m_data.Item(index)
                localMutex.ReleaseMutex()
                retDataList.Add(bleInstance)
            Next

            nNumPointsSoFar = nDataSize
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Call this when reading a new packet, as soon as the analysis is holding the result.
    ''' </summary>
    ''' <param name="strSN"></param>
    ''' <param name="nEventID"></param>
    ''' <param name="nPerCellFactor"></param>
    ''' <param name="nTimeOffset"></param>
    ''' <param name="dVoltFilt"></param>
    ''' <param name="dVoltTempComp"></param>
    ''' <param name="dCurrent"></param>
    ''' <param name="nAlgID"></param>
    ''' <param name="nAlgVerHigh"></param>
    ''' <param name="nAlgVerLow"></param>
    ''' <param name="nSW"></param>
    ''' <param name="nAlgState"></param>
    ''' <param name="nDurationSec"></param>
    ''' <param name="dRefVoltage"></param>
    ''' <param name="dRefCurrent"></param>
    ''' <param name="nFaults"></param>
    ''' <param name="nExceptions"></param>
    ''' <param name="nChgStatus"></param>
    ''' <param name="dIntTemp"></param>
    ''' <param name="dBattTemp"></param>
    ''' <param name="dAmpHours"></param>
    ''' <param name="dGPAmpHours"></param>
    ''' <param name="nStackSpace"></param>
    ''' <remarks></remarks>
    Public Sub AddReading(ByVal strSN As String, _
                          ByVal nEventID As Integer, _
                          ByVal nPerCellFactor As Integer, _
                          ByVal nTimeOffset As Integer, _
                          ByVal dVoltFilt As Double, _
                          ByVal dVoltTempComp As Double, _
                          ByVal dCurrent As Double, _
                          ByVal nAlgID As Integer, _
                          ByVal nAlgVerHigh As Integer, _
                          ByVal nAlgVerLow As Integer, _
                          ByVal nSW As Integer, _
                          ByVal nAlgState As Integer, _
                          ByVal nDurationSec As Integer, _
                          ByVal dRefVoltage As Double, _
                          ByVal dRefCurrent As Double, _
                          ByVal nFaults As Integer, _
                          ByVal nExceptions As Integer, _
                          ByVal nChgStatus As Integer, _
                          ByVal dIntTemp As Double, _
                          ByVal dBattTemp As Double, _
                          ByVal dAmpHours As Double, _
                          ByVal dGPAmpHours As Double, _
                          ByVal nStackSpace As Integer)
        ' The first reading after construction or EndLogging creates the folder and starts a new
        ' file. The serial, event and cell factor from that reading go into the header.
        If IsNothing(outWriter) Then
            Init()
            Dim dCellFactor As Double = 0.0
            If nPerCellFactor <> 0 Then
                ' The charger sends the factor as 16.16 fixed point. For example, 98304 / 65536 =
                ' 1.5.
                dCellFactor = nPerCellFactor / 65536.0
            End If
            ' Init and StartLogging run outside the Try, so a folder-creation failure reaches the
            ' caller of AddReading.
            StartLogging(strSN, nEventID, dCellFactor)
        End If


        Dim newLogEntry As New BinLogEntry

        Try
            Dim currTime As DateTime = DateTime.Now
            Dim tSpan As TimeSpan = currTime.Subtract(m_startTime)
            ' CInt rounds to the nearest whole second, with halves going to even. For example, 2.5
            ' s is stored as 2.
            newLogEntry.nTimeOffset = CInt(tSpan.TotalSeconds)
            newLogEntry.nEventID = nEventID
            newLogEntry.nAlgID = nAlgID
            newLogEntry.nAlgVerHigh = nAlgVerHigh
            newLogEntry.nAlgVerLow = nAlgVerLow
            newLogEntry.nAlgState = nAlgState
            newLogEntry.nDurationSec = nDurationSec
            newLogEntry.nSW = nSW
            newLogEntry.dVoltFilt = dVoltFilt
            newLogEntry.dVoltTempComp = dVoltTempComp
            newLogEntry.dCurrent = dCurrent
            newLogEntry.dRefVoltage = dRefVoltage
            newLogEntry.dRefCurrent = dRefCurrent
            newLogEntry.nFaults = nFaults
            newLogEntry.nExceptions = nExceptions
            newLogEntry.nChgStatus = nChgStatus
            newLogEntry.dIntTemp = dIntTemp
            newLogEntry.dBattTemp = dBattTemp
            newLogEntry.dAmpHours = dAmpHours
            newLogEntry.dGPAmpHours = dGPAmpHours
            newLogEntry.nStackSpace = nStackSpace
            newLogEntry.nLogSignature = LINEEND_SIGNATURE


            ' The entry is written to the file first. If the write throws, it is neither added to
            ' m_data nor raised to the display.
            AddReadingToFile(outWriter, newLogEntry)

            localMutex.WaitOne()
            m_data.Add(newLogEntry)
            localMutex.ReleaseMutex()

            RaiseEvent MoreDataAvailable(newLogEntry)

        Catch ex As Exception
            Trace.WriteLine("Failed AddReading in Binary Logging")
            Trace.WriteLine(ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Adds historical data to the file
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <param name="logEntry"></param>
    ''' <remarks></remarks>
    Private Sub AddReadingToFile(ByRef writer As System.IO.BinaryWriter, logEntry As BinLogEntry)
        ' Each record is 79 bytes, little-endian: 3 Int32, 3 bytes, 2 Int32, 5 Single, 3 Int32, 3
        ' Single, 1 Int32, 1 Single and the end signature.
        writer.Write(logEntry.nTimeOffset)
        writer.Write(logEntry.nEventID)
        writer.Write(logEntry.nAlgID)
        ' Only the low byte is kept. For example, &H1FF is stored as &HFF.
        writer.Write(CByte(logEntry.nAlgVerHigh And &HFF))
        writer.Write(CByte(logEntry.nAlgVerLow And &HFF))
        writer.Write(CByte(logEntry.nAlgState And &HFF))
        writer.Write(logEntry.nDurationSec)
        writer.Write(logEntry.nSW)
        ' Doubles are narrowed to Single, which keeps about 7 significant digits.
        writer.Write(CType(logEntry.dVoltFilt, Single))
        writer.Write(CType(logEntry.dVoltTempComp, Single))
        writer.Write(CType(logEntry.dCurrent, Single))
        writer.Write(CType(logEntry.dRefVoltage, Single))
        writer.Write(CType(logEntry.dRefCurrent, Single))
        writer.Write(logEntry.nFaults)
        writer.Write(logEntry.nExceptions)
        writer.Write(logEntry.nChgStatus)
        writer.Write(CType(logEntry.dIntTemp, Single))
        writer.Write(CType(logEntry.dBattTemp, Single))
        writer.Write(CType(logEntry.dAmpHours, Single))
        writer.Write(logEntry.nStackSpace)
        writer.Write(CType(logEntry.dGPAmpHours, Single))
        ' The constant is written, not logEntry.nLogSignature, so every record ends with
        ' LINEEND_SIGNATURE.
        writer.Write(LINEEND_SIGNATURE)
    End Sub
    ''' <summary>
    ''' Some kind of failure occurred reading the file.
    ''' Will write back what we CAN before exiting the File Write
    ''' </summary>
    ''' <param name="binHdr"></param>
    ''' <param name="dataList"></param>
    ''' <param name="strFullPath">file we have to rewrite</param>
    ''' <param name="failure"></param>
    ''' <remarks></remarks>
    Private Sub RewriteData(ByRef binHdr As BinLogHeader, ByRef dataList As List(Of BinLogEntry), _
                             strFullPath As String, failure As ReadFileState)
        Dim writer As BinaryWriter = Nothing
        Try
            ' Truncate needs the file to exist and empties it before anything is rewritten.
            writer = New BinaryWriter(New FileStream(strFullPath, FileMode.Truncate))
            ' A good header is written back with the serial, event and cell factor read from it.
            If failure <> ReadFileState.FileHeaderFailed Then
                serialNumber = binHdr.serialNumber
                WriteFileHeader(writer, binHdr.nEventNum, binHdr.dPerCellFactor)
            End If
            ' Only DataBlockBad writes the entries back.
            If failure = ReadFileState.DataBlockBad Then
                For Each entry In dataList
                    AddReadingToFile(writer, entry)
                Next
            End If

        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        Finally
            ' Closing the writer also closes the FileStream it wraps.
            If writer IsNot Nothing Then
                writer.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' VerNum, SerialNumber, Time, TimeZone, EventNum, PerCell Float
    ''' </summary>
    ''' <param name="reader"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReadSignatureBlock(ByRef binHdr As BinLogHeader, _
                                   ByRef reader As BinaryReader) As Boolean
        ' The fields are read in this order. Any read error, including end of file, returns False.
        Try

            binHdr.nVersionNum = reader.ReadInt32()
            binHdr.serialNumber = reader.ReadString()
            ' WriteFileHeader's time stamp (six Int32), daylight-saving flag and time zone name are
            ' skipped.
            For n As Integer = 1 To 7
                reader.ReadInt32()
            Next
            reader.ReadString()
            binHdr.nEventNum = reader.ReadInt32()
            binHdr.dPerCellFactor = reader.ReadDouble()
            binHdr.nHdrSignature = reader.ReadInt32()
            If binHdr.nHdrSignature = HDRBLK_SIGNATURE Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Builds the log file name from the serial number, the event number and the current time
    ''' </summary>
    ''' <param name="strSN"></param>
    ''' <param name="nEventNum"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateBinaryLogFileName(ByVal strSN As String, ByVal nEventNum As Integer) As String
        ' This also sets the startTime field as a side effect.
        startTime = DateTime.Now
        Dim strFormat As String
        ' For example, serial ABC and event 42 give CHG(ABC)-000042-yyyyMMdd-HHmmss.bin. The event
        ' number is zero-padded to 6 digits.
        strFormat = "CHG({0})-{1:D6}-{2:D4}{3:D2}{4:D2}-{5:D2}{6:D2}{7:D2}.bin"

        Return String.Format(strFormat, _
                                strSN, nEventNum, _
                                startTime.Year, startTime.Month, startTime.Day, _
                                startTime.Hour, startTime.Minute, startTime.Second)

    End Function
    ''' <summary>
    ''' VerNum, SerialNumber, Time, TimeZone, EventNum, PerCellFactor, Signature
    ''' </summary>
    ''' <param name="writer">Open file to write to</param>
    ''' <param name="nEventNum">What lap are we tracking</param>
    ''' <remarks></remarks>
    Private Sub WriteFileHeader(ByRef writer As BinaryWriter, ByVal nEventNum As Integer, dPerCellFactor As Double)
        writer.Write(GetVersionInt())
        ' BinaryWriter writes a string with a length prefix followed by its characters.
        writer.Write(serialNumber)

        Dim currTime As DateTime = DateTime.Now
        Dim timeZone As String
        Dim tzInfo As TimeZoneInfo
        tzInfo = TimeZoneInfo.Local
        timeZone = tzInfo.ToString

        ' Year, month, day, hour, minute and second are each written as a 4-byte Int32.
        writer.Write(currTime.Year)
        writer.Write(currTime.Month)
        writer.Write(currTime.Day)
        writer.Write(currTime.Hour)
        writer.Write(currTime.Minute)
        writer.Write(currTime.Second)

        ' CInt(True) is -1 in Visual Basic, so this field is -1 or 0.
        writer.Write(CInt(currTime.IsDaylightSavingTime()))
        ' This is the local zone's display name, written as a length-prefixed string.
        writer.Write(timeZone)

        writer.Write(nEventNum)
        writer.Write(dPerCellFactor)
        ' The header ends with this signature, which ReadSignatureBlock checks.
        writer.Write(HDRBLK_SIGNATURE)

    End Sub


    Private Sub CreateSubFolder()

        Dim folderPath As String
        folderPath = Application.StartupPath + "\" + BINLOG_FOLDERNAME

        If Not FileIO.FileSystem.DirectoryExists(folderPath) Then
            FileIO.FileSystem.CreateDirectory(folderPath)
            ' The folder is checked again after creation. On failure the user sees a message and
            ' the exception stops logging from starting.
            If Not FileIO.FileSystem.DirectoryExists(folderPath) Then
                Dim errMsg As String
                errMsg = "Computer could not create folder " + folderPath + "." + vbCrLf _
                + "Binary Logging will not function properly."
                MsgBox(errMsg, MsgBoxStyle.Critical, "Unable to create binary logging folder")
                Throw New ApplicationException("Fix Binary Logging Folder Problem")
            End If
        End If

    End Sub


    Protected Overridable Sub FreeUnmanagedResources()
        ' Nothing yet
    End Sub

    Protected Overridable Sub FreeSharedUnmanagedResources()
        ' Nothing yet
    End Sub

    Private disposedValue As Boolean = False   ' To detect redundant calls

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue makes repeated Dispose calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                EndLogging()
                FreeUnmanagedResources()
            End If

            FreeSharedUnmanagedResources()
        End If

        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
