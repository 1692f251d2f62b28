' Stand-in for the background workers of the charger maker's communication library (not to be
' had): ChargerStatusApp polls the charger's status, ProgrammerApp reads events and programs
' software and algorithms. Both do their work on a thread of their own and raise their events on
' the thread that started them (the UI thread), as a BackgroundWorker's ProgressChanged does.

Imports System.Threading

Namespace TorvaNo.Communications

    ''' <summary>
    ''' Reads the charger's status about once a second while started.
    ''' </summary>
    Public Class ChargerStatusApp
        Private Const POLL_INTERVAL_MS As Integer = 1000

        ''' <summary>
        ''' A new status; raised on the thread that called StartWork.
        ''' </summary>
        Public Event ResultsReported(ByVal status As ChargerStatus)

        Private m_charger As QuiqCharger
        Private m_context As SynchronizationContext
        Private m_thread As Thread
        Private ReadOnly m_wake As New AutoResetEvent(False)
        Private m_bWorking As Boolean
        Private m_bCancel As Boolean
        Private m_bPending As Boolean
        Private m_nGeneration As Integer

        ''' <summary>
        ''' The charger to poll (a QuiqCharger).
        ''' </summary>
        Public Property Charger As AbstractCharger
            Get
                Return m_charger
            End Get
            Set(ByVal value As AbstractCharger)
                m_charger = CType(value, QuiqCharger)
            End Set
        End Property

        ''' <summary>
        ''' Starts (or resumes) polling; the first read follows at once.
        ''' </summary>
        Public Sub StartWork()
            m_context = SynchronizationContext.Current
            Interlocked.Increment(m_nGeneration)
            m_bWorking = True
            If m_thread Is Nothing Then
                m_thread = New Thread(AddressOf Poll)
                m_thread.IsBackground = True
                m_thread.Name = "ChargerStatusApp"
                m_thread.Start()
            End If
            m_wake.Set()
        End Sub

        ''' <summary>
        ''' Pauses polling; a status read before this is not reported any more.
        ''' </summary>
        Public Sub StopWork()
            m_bWorking = False
            Interlocked.Increment(m_nGeneration)
        End Sub

        ''' <summary>
        ''' Ends the polling thread, waiting for it at most timeout.
        ''' </summary>
        Public Sub CancelAsync(ByVal timeout As TimeSpan)
            m_bCancel = True
            StopWork()
            m_wake.Set()
            If m_thread IsNot Nothing Then m_thread.Join(timeout)
        End Sub

        Private Sub Poll()
            Do Until m_bCancel
                Dim nGeneration As Integer = m_nGeneration
                If m_bWorking AndAlso Not m_bPending AndAlso m_charger IsNot Nothing Then
                    Try
                        Report(m_charger.ReadStatus(), nGeneration)
                    Catch ex As Exception
                        Trace.WriteLine("ChargerStatusApp: " & ex.Message)
                    End Try
                End If
                m_wake.WaitOne(POLL_INTERVAL_MS)
            Loop
        End Sub

        Private Sub Report(ByVal status As ChargerStatus, ByVal nGeneration As Integer)
            Dim deliver As SendOrPostCallback = Sub(o)
                                                    m_bPending = False
                                                    If m_bWorking AndAlso Not m_bCancel AndAlso nGeneration = m_nGeneration Then
                                                        RaiseEvent ResultsReported(status)
                                                    End If
                                                End Sub
            Dim context As SynchronizationContext = m_context
            If context Is Nothing Then
                deliver(Nothing)
            Else
                m_bPending = True
                context.Post(deliver, Nothing)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Runs charger jobs (event read, programming, algorithm removal) one at a time in the
    ''' background. Each job ends with ProgrammingCompleted; both events are raised on the thread
    ''' that started the job.
    ''' </summary>
    Public Class ProgrammerApp

        ''' <summary>
        ''' Progress of the running job, 0..100, with the charger's status (ChargerLoading or
        ''' ChargerCommunicating) or Nothing.
        ''' </summary>
        Public Event ProgressReported(ByVal percentComplete As Integer, ByVal status As ChargerStatus)

        ''' <summary>
        ''' The job's result: Success, Full, NoChargerConnected, InvalidCharger, WrongKeyEncrypt or
        ''' Failed.
        ''' </summary>
        Public Event ProgrammingCompleted(ByVal result As ProgrammingResult)

        Private m_charger As QuiqCharger
        Private m_thread As Thread
        Private ReadOnly m_jobLock As New Object
        Private m_bCancel As Boolean

        ''' <summary>
        ''' The charger to work on (a QuiqCharger).
        ''' </summary>
        Public Property Charger As AbstractCharger
            Get
                Return m_charger
            End Get
            Set(ByVal value As AbstractCharger)
                m_charger = CType(value, QuiqCharger)
            End Set
        End Property

        ''' <summary>
        ''' Reads the charger's system, program and charge events into the charger's SystemEvents,
        ''' ProgramEvents and ChargeEvents. Ends Success, or WrongKeyEncrypt when the charger's key
        ''' is not this library's (its charge events are then not read).
        ''' </summary>
        Public Sub GetEvents()
            StartJob(Function(report)
                         Dim status As ChargerStatus = m_charger.ReadStatus()
                         If status.ChargerState = ChargerStatus.ChargerConnect.NoCharger Then Return ProgrammingResult.NoChargerConnected
                         If status.ChargerState = ChargerStatus.ChargerConnect.ChargerTethered Then Return ProgrammingResult.InvalidCharger
                         m_charger.BeginUpload(status)
                         Try
                             status.ChargerState = ChargerStatus.ChargerConnect.ChargerCommunicating
                             report(0, status)
                             Dim result As ProgrammingResult = ProgrammingResult.Success
                             For nLog As Integer = 0 To 2
                                 If m_bCancel Then Exit For
                                 result = m_charger.ReadEventLog(nLog)
                                 If result <> ProgrammingResult.Success Then Exit For
                                 report((nLog + 1) * 100 \ 3, status)
                             Next
                             Return result
                         Finally
                             m_charger.EndUpload()
                         End Try
                     End Function)
        End Sub

        ''' <summary>
        ''' Programs the software or the algorithms of one file.
        ''' </summary>
        Public Sub ProgramEncFileAsync(ByVal file As EncFile)
            Dim files As New EncFileList
            files.Add(file)
            ProgramEncFileAsync(files)
        End Sub

        ''' <summary>
        ''' Programs the files in order: a file's software (setting the charger's version) or its
        ''' algorithms (each into the slot of the same algorithm ID, else an empty slot). Stops at
        ''' the first file that fails: Full when no slot is free, InvalidCharger when the charger
        ''' cannot take it, Failed for a file with nothing to program.
        ''' </summary>
        Public Sub ProgramEncFileAsync(ByVal files As EncFileList)
            Dim list As New List(Of EncFile)(files)
            StartJob(Function(report)
                         Dim status As ChargerStatus = m_charger.ReadStatus()
                         If status.ChargerState = ChargerStatus.ChargerConnect.NoCharger Then Return ProgrammingResult.NoChargerConnected
                         Dim steps As New List(Of Func(Of ProgrammingResult))
                         For Each file As EncFile In list
                             Dim nImages As Integer = file.Software.Count + file.SoftwareLow.Count
                             If nImages + file.Algorithm.Count = 0 Then Return ProgrammingResult.Failed
                             If nImages > 0 Then
                                 For i As Integer = 0 To nImages - 1
                                     Dim bFirst As Boolean = (i = 0)
                                     Dim bLast As Boolean = (i = nImages - 1)
                                     steps.Add(Function() m_charger.ProgramSoftwareStep(file, bFirst, bLast))
                                 Next
                             Else
                                 For Each row As EncFile.AlgorithmRow In file.Algorithm
                                     steps.Add(Function() m_charger.ProgramAlgorithm(row))
                                 Next
                             End If
                         Next
                         If steps.Count = 0 Then Return ProgrammingResult.Failed
                         Return RunSteps(status, steps, report)
                     End Function)
        End Sub

        ''' <summary>
        ''' Empties the slots of the given algorithms.
        ''' </summary>
        Public Sub RemoveAlgorithmsAsync(ByVal slots As AlgorithmSlotList)
            Dim list As New List(Of AlgorithmSlot)(slots)
            StartJob(Function(report)
                         Dim status As ChargerStatus = m_charger.ReadStatus()
                         If status.ChargerState = ChargerStatus.ChargerConnect.NoCharger Then Return ProgrammingResult.NoChargerConnected
                         Return RunSteps(status, list.ConvertAll(Function(slot) New Func(Of ProgrammingResult)(Function() m_charger.RemoveAlgorithm(slot))), report)
                     End Function)
        End Sub

        ''' <summary>
        ''' Marks the charger ChargerLoading and runs the steps in order, reporting the share done
        ''' after each; stops at the first step that does not succeed, or Failed when cancelled.
        ''' </summary>
        Private Function RunSteps(ByVal status As ChargerStatus, ByVal steps As List(Of Func(Of ProgrammingResult)), ByVal report As Action(Of Integer, ChargerStatus)) As ProgrammingResult
            status.ChargerState = ChargerStatus.ChargerConnect.ChargerLoading
            report(0, status)
            For i As Integer = 0 To steps.Count - 1
                If m_bCancel Then Return ProgrammingResult.Failed
                Dim result As ProgrammingResult = steps(i)()
                If result <> ProgrammingResult.Success Then Return result
                report((i + 1) * 100 \ steps.Count, status)
            Next
            Return ProgrammingResult.Success
        End Function

        ''' <summary>
        ''' Stops the running job after its current step, waiting for it at most timeout; a
        ''' cancelled job raises no more events.
        ''' </summary>
        Public Sub CancelAsync(ByVal timeout As TimeSpan)
            m_bCancel = True
            Dim t As Thread = m_thread
            If t IsNot Nothing Then t.Join(timeout)
        End Sub

        ''' <summary>
        ''' Runs job on a new thread after any job still running; job reports progress through the
        ''' delegate it is given.
        ''' </summary>
        Private Sub StartJob(ByVal job As Func(Of Action(Of Integer, ChargerStatus), ProgrammingResult))
            Dim context As SynchronizationContext = SynchronizationContext.Current
            m_bCancel = False
            Dim post As Action(Of SendOrPostCallback) = Sub(callback)
                                                            If m_bCancel Then Return
                                                            If context Is Nothing Then
                                                                callback(Nothing)
                                                            Else
                                                                context.Post(callback, Nothing)
                                                            End If
                                                        End Sub
            Dim report As Action(Of Integer, ChargerStatus) = Sub(percent, status)
                                                                  Dim copy As ChargerStatus = If(status Is Nothing, Nothing, status.Copy())
                                                                  post(Sub(o) RaiseEvent ProgressReported(percent, copy))
                                                              End Sub
            m_thread = New Thread(Sub()
                                      SyncLock m_jobLock
                                          Dim result As ProgrammingResult
                                          Try
                                              result = job(report)
                                          Catch ex As Exception
                                              Trace.WriteLine("ProgrammerApp: " & ex.Message)
                                              result = ProgrammingResult.Failed
                                          End Try
                                          post(Sub(o) RaiseEvent ProgrammingCompleted(result))
                                      End SyncLock
                                  End Sub)
            m_thread.IsBackground = True
            m_thread.Name = "ProgrammerApp"
            m_thread.Start()
        End Sub
    End Class

End Namespace
