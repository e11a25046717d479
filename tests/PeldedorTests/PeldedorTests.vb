Imports System.IO
Imports System.Threading
Imports Peldedor.Adranon.ValueTypes
Imports Peldedor.Calcara.Threading.ResourceLocks
Imports Peldedor.Calcara.Threading.Tasks
Imports Peldedor.Galvalia.Config
Imports Peldedor.Galvalia.NetTrace
Imports Xunit

''' <summary>
''' The members take the values 0, 1 and 2 in order, which is why StringToEnumItem("2") gives
''' DM_RELE below.
''' </summary>
Public Enum Model
    DM_UNKNOWN
    DM_PROBE
    DM_RELE
End Enum

Public Enum Tags
    ''' <summary>
    ''' The Type attribute limits this tag to Error-level tracing. AllLevels has no attribute and
    ''' passes every level until it is disabled.
    ''' </summary>
    <Type(TraceLevel.Error)> OnlyErrors
    AllLevels
End Enum

Public Class PeldedorTests

    <Fact>
    Public Sub ContinuusThreadRepeatsDoWorkUntilCancelled()
        Dim passes As Integer = 0
        Dim th As New ContinuusThread
        ' The handler waits up to 5 ms on the cancel event it receives, so each pass is short and
        ' can end early once that event is signalled.
        AddHandler th.DoWork, Sub(cancel As ManualResetEvent)
                                  Interlocked.Increment(passes)
                                  cancel.WaitOne(5)
                              End Sub
        th.Start()
        Thread.Sleep(200)
        Assert.True(th.Cancel(2000))
        ' This snapshot is taken after Cancel(2000) returned True. Comparing it with passes 100 ms
        ' later shows that no pass ran after cancellation.
        Dim stoppedAt As Integer = passes
        Thread.Sleep(100)
        ' More than two passes in 200 ms shows that DoWork is called over and over, not just once.
        Assert.True(stoppedAt > 2)
        Assert.Equal(stoppedAt, passes)
        Assert.False(th.Running)
    End Sub

    <Fact>
    Public Sub ContinuusThreadCanBeStartedAgainAfterCancel()
        Dim passes As Integer = 0
        Dim th As New ContinuusThread
        ' Here DoWork does not wait, so passes run back to back.
        AddHandler th.DoWork, Sub(cancel As ManualResetEvent) Interlocked.Increment(passes)
        th.Start()
        ' Cancel is called without a timeout. The second Start on the same instance must run
        ' DoWork again, which the final check on passes confirms.
        th.Cancel()
        Dim before As Integer = passes
        th.Start()
        Thread.Sleep(50)
        th.Cancel()
        Assert.True(passes > before)
    End Sub

    <Fact>
    Public Sub WriterExcludesReadersAndReadersShare()
        Dim lk As New OneManyResourceLock
        Dim readerIn As New ManualResetEvent(False)
        ' The test thread holds the write lock, so the reader thread blocks in WaitToRead and
        ' readerIn stays unset for the 200 ms wait.
        Dim w = lk.WaitToWrite()
        Dim reader As New Thread(Sub()
                                     Using lk.WaitToRead()
                                         readerIn.Set()
                                     End Using
                                 End Sub)
        reader.Start()
        Assert.False(readerIn.WaitOne(200))
        ' Disposing the handle returned by WaitToWrite releases the writer and lets the waiting
        ' reader in.
        w.Dispose()
        Assert.True(readerIn.WaitOne(2000))
        reader.Join()

        ' While one read lock is held, a second thread takes another read lock and finishes within
        ' 2 s, which shows that readers do not block each other.
        Using lk.WaitToRead()
            Dim secondReader As Boolean = False
            Dim t2 As New Thread(Sub()
                                     Using lk.WaitToRead()
                                         ' t2 writes secondReader, and the test reads it only
                                         ' after Join, so the write comes first.
                                         secondReader = True
                                     End Using
                                 End Sub)
            t2.Start()
            Assert.True(t2.Join(2000))
            Assert.True(secondReader)
        End Using
    End Sub

    <Fact>
    Public Sub MonitorLockIsExclusiveForReadersToo()
        Dim lk As New MonitorResourceLock
        Dim got As New ManualResetEvent(False)
        ' Unlike OneManyResourceLock, this read lock must block a second reader until it is
        ' disposed.
        Dim r = lk.WaitToRead()
        Dim other As New Thread(Sub()
                                    Using lk.WaitToRead()
                                        got.Set()
                                    End Using
                                End Sub)
        other.Start()
        Assert.False(got.WaitOne(200))
        r.Dispose()
        Assert.True(got.WaitOne(2000))
    End Sub

    <Fact>
    Public Sub SettingsRoundTripThroughTheFile()
        ' The GUID-named folder does not exist beforehand. Reading the values back through a
        ' second XMLSettings shows they reached the file.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "nodeà1àCOM1.xml")
        Dim stamp As New Date(2020, 5, 6, 7, 8, 9)
        ' The second argument is True here. The next test passes False and expects no file, so
        ' this flag decides whether PutSetting writes to disk.
        Dim s As New XMLSettings(file, True)
        s.PutSetting("Dev1/LastEEpromReaded", 1234)
        s.PutSetting("Dev1/LastTime", stamp)
        s.PutSetting("Dev1/Expired", True)

        Dim again As New XMLSettings(file, True)
        ' missing starts at 9, so a result of 5 can only come from the default argument.
        Dim n As Integer, d As Date, b As Boolean, missing As Short = 9
        again.GetSetting("Dev1/LastEEpromReaded", 0, n)
        again.GetSetting("Dev1/LastTime", Date.MinValue, d)
        again.GetSetting("Dev1/Expired", False, b)
        ' A key that was never written yields the default passed in, here as a Short.
        again.GetSetting("Dev1/Nothing", CShort(5), missing)
        Assert.Equal(1234, n)
        Assert.Equal(stamp, d)
        Assert.True(b)
        Assert.Equal(CShort(5), missing)
    End Sub

    <Fact>
    Public Sub UnreadableSettingGivesTheDefault()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        Dim s As New XMLSettings(file, False)
        s.PutSetting("k", "not a number")
        Dim n As Integer = 3
        ' The stored text cannot be converted to Integer, so GetSetting writes the default 7 over
        ' the 3.
        s.GetSetting("k", 7, n)
        Assert.Equal(7, n)
        Assert.False(IO.File.Exists(file))
    End Sub

    <Fact>
    Public Sub EnumItemsConvertToAndFromTheirNames()
        Assert.Equal("DM_RELE", EnumsEx.Value.EnumItemToString(Model.DM_RELE))
        ' Names match without regard to case, numeric text selects a member by value, and unknown
        ' or empty text returns the given default.
        Assert.Equal(Model.DM_PROBE, CType(EnumsEx.Value.StringToEnumItem("dm_probe", Model.DM_UNKNOWN), Model))
        Assert.Equal(Model.DM_RELE, CType(EnumsEx.Value.StringToEnumItem("2", Model.DM_UNKNOWN), Model))
        Assert.Equal(Model.DM_UNKNOWN, CType(EnumsEx.Value.StringToEnumItem("DM_URT", Model.DM_UNKNOWN), Model))
        Assert.Equal(Model.DM_PROBE, CType(EnumsEx.Value.StringToEnumItem("", Model.DM_PROBE), Model))
    End Sub

    <Fact>
    Public Sub SubstringExStopsBeforeStop()
        ' With start 3 and stop 6, the result is the characters at positions 3, 4 and 5 of
        ' "-->abc<--", which is "abc". The character at stop is left out.
        Assert.Equal("abc", "-->abc<--".SubstringEx(3, 6))
    End Sub

    <Fact>
    Public Sub HighPriorityTasksGoFirstNewestFirst()
        Dim q As New TaskQueue
        Dim n1 As New Task, h1 As New Task, h2 As New Task, n2 As New Task
        q.Enqueue(New TaskExecution(n1, TASK_PRIORITY.TASK_PRIORITY_NORMAL, 0, False))
        q.Enqueue(New TaskExecution(h1, TASK_PRIORITY.TASK_PRIORITY_HIGH, 0, False))
        q.Enqueue(New TaskExecution(h2, TASK_PRIORITY.TASK_PRIORITY_HIGH, 0, False))
        q.Enqueue(New TaskExecution(n2, TASK_PRIORITY.TASK_PRIORITY_NORMAL, 0, False))
        ' HIGH tasks come out before NORMAL ones. Among HIGH, the last one enqueued comes first
        ' (h2 before h1), while NORMAL tasks keep their arrival order (n1 before n2). An empty
        ' queue returns Nothing.
        Assert.Same(h2, q.Dequeue().Task)
        Assert.Same(h1, q.Dequeue().Task)
        Assert.Same(n1, q.Dequeue().Task)
        Assert.Same(n2, q.Dequeue().Task)
        Assert.Null(q.Dequeue())
    End Sub

    <Fact>
    Public Sub ProcessingQueueRunsAnEmbeddedCommand()
        Dim q As New TaskProcessingQueue
        ' Run starts processing before the task is enqueued.
        q.Run()
        Dim t As New EmbeddedCommandTask
        ' The handler adds a return value to the task's command and sets success by reference.
        ' Both are read only after WaitForComplete returns.
        AddHandler t.DoWork, Sub(args As TaskCommandEventArgs, ByRef success As Boolean)
                                 args.Command.RtnArgs.Add(42)
                                 success = True
                             End Sub
        Dim ar As TaskAsyncResult = q.EnqueueTask(t)
        TaskAsyncResult.WaitForComplete(ar)
        Assert.True(ar.Success)
        Assert.Equal(42, t.Command.RtnArgs(0))
        ' Dispose is not in a Using block, so a failed assertion above skips it.
        q.Dispose()
    End Sub

    <Fact>
    Public Sub EmbeddedCommandWithoutHandlerFails()
        Dim t As New EmbeddedCommandTask
        ' RunSync runs the task on the calling thread with no DoWork handler attached, and the
        ' command reports failure.
        t.RunSync()
        Assert.False(t.Command.Success)
    End Sub

    <Fact>
    Public Sub TagTypeLimitsTheLevelsTraced()
        ' Tracer keeps tag state across calls, so the test turns AllLevels back on at the end.
        Assert.False(Tracer.TagEnabled(Tags.OnlyErrors, TraceLevel.Info))
        Assert.True(Tracer.TagEnabled(Tags.OnlyErrors, TraceLevel.Error))
        Assert.True(Tracer.TagEnabled(Tags.AllLevels, TraceLevel.Verbose))
        Tracer.SetTagEnabled(Tags.AllLevels, False)
        ' A disabled tag blocks every level, even Error.
        Assert.False(Tracer.TagEnabled(Tags.AllLevels, TraceLevel.Error))
        Tracer.SetTagEnabled(Tags.AllLevels, True)
    End Sub
End Class
