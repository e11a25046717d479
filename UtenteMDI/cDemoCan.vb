''' <summary>
''' Simulates one input channel for demo use. Each Genera call checks whether a sample period has
''' passed since mUltimaGen, and only then makes a new value: a sine wave for analog inputs or a
''' random 0/1 for digital ones. When DataLogger is on, it also queues the sample into DLBlock
''' entries in List and rolls a random communication result every TempoDownload minutes. Otherwise,
''' analog and digital channels roll that result on every sample. ComRes and ErrDescr report the
''' outcome.
''' </summary>
Public Class cDemoCan
    Private mID As String
    Private mTipo As ConfigurazioneCanali.cIngresso.TIPO_INGRESSO
    Private mTempoCampionamento As Integer
    Private mDataLogger As Boolean
    Private mTempoDownload As Integer
    Private mFase As Integer = 0
    Private mAnalogValue As Single
    ''' <summary>
    ''' Starts at 1, a value Genera never assigns (it sets only 0, -1 or -2), so it stays 1 until
    ''' the first result is produced.
    ''' </summary>
    Private mComRes As Integer = 1
    Private mErrDescr As String
    Private mList As New List(Of StruttureDati.Datalogger.DLBlock)
    ''' <summary>
    ''' Set 30 minutes in the past, so the first Genera call produces a sample at once for any
    ''' sampling period up to 1800 seconds.
    ''' </summary>
    Private mUltimaGen As Date = Now.AddMinutes(-30)
    Private mUltimoDown As Date = Now
    Private MyTempInt As Integer = 0

    Public Property ID() As String
        Get
            Return mID
        End Get
        Set(ByVal value As String)
            mID = value
        End Set
    End Property

    Public Property Tipo() As ConfigurazioneCanali.cIngresso.TIPO_INGRESSO
        Get
            Return mTipo
        End Get
        Set(ByVal value As ConfigurazioneCanali.cIngresso.TIPO_INGRESSO)
            mTipo = value
        End Set
    End Property

    Public Property TempoCampionamento() As Integer
        Get
            Return mTempoCampionamento
        End Get
        Set(ByVal value As Integer)
            mTempoCampionamento = value
        End Set
    End Property

    Public Property DataLogger() As Boolean
        Get
            Return mDataLogger
        End Get
        Set(ByVal value As Boolean)
            mDataLogger = value
        End Set
    End Property

    Public Property TempoDownload() As Integer
        Get
            Return mTempoDownload
        End Get
        Set(ByVal value As Integer)
            mTempoDownload = value
        End Set
    End Property

    Public Property Fase() As Integer
        Get
            Return mFase
        End Get
        Set(ByVal value As Integer)
            mFase = value
        End Set
    End Property

    Public ReadOnly Property AnalogValue() As Single
        Get
            Return mAnalogValue
        End Get
    End Property

    Public Property ComRes() As Integer
        Get
            Return mComRes
        End Get
        Set(ByVal value As Integer)
            mComRes = value
        End Set
    End Property

    Public ReadOnly Property ErrDescr() As String
        Get
            Return mErrDescr
        End Get
    End Property

    Public ReadOnly Property List() As List(Of StruttureDati.Datalogger.DLBlock)
        Get
            Return mList
        End Get
    End Property

    ''' <summary>
    ''' Swaps in a new list instance, so a reference taken earlier from List keeps pointing at the
    ''' old, now-empty list.
    ''' </summary>
    Public Sub CancellaLista()
        mList.Clear()
        mList.TrimExcess()
        mList = New List(Of StruttureDati.Datalogger.DLBlock)
    End Sub

    Public Function Genera() As Boolean
        Dim tRis As Boolean = True

        Try
            If Now >= mUltimaGen.AddSeconds(mTempoCampionamento) Then

                Select Case mTipo
                    Case ConfigurazioneCanali.cIngresso.TIPO_INGRESSO.ANALOGICO
                        ' Phase is (MyTempInt / 20 + Fase) radians, amplitude is 15, and the
                        ' result is rounded to 2 decimals. For example, MyTempInt 31 with Fase 0
                        ' gives sin(1.55)·15 ≈ 15.00.
                        mAnalogValue = CSng(FormatNumber(Math.Sin((MyTempInt / 20) + mFase) * 15, 2))

                    Case ConfigurazioneCanali.cIngresso.TIPO_INGRESSO.DIGITALE
                        ' A digital value is redrawn only on every fifth sample (counter 0, 5,
                        ' 10…) and holds between draws. Int(2·Rnd + 1) - 1 yields only 0 or 1.
                        If MyTempInt Mod 5 = 0 Then
                            Randomize()
                            mAnalogValue = CByte(Int((2 * Rnd()) + 1) - 1)
                        End If
                End Select
                MyTempInt += 1

                If mDataLogger Then

                    If mList.Count = 0 Then
                        Dim TstBl As New StruttureDati.Datalogger.DLBlock(Now, mTempoCampionamento)
                        mList.Add(TstBl)
                    End If

                    Dim TestBlock As StruttureDati.Datalogger.DLBlock = mList(mList.Count - 1)

                    ' A new block starts whenever the sampling period changes, so each block holds
                    ' entries of a single interval.
                    If CInt(TestBlock.Interval) <> mTempoCampionamento Then
                        TestBlock = New StruttureDati.Datalogger.DLBlock(Now, mTempoCampionamento)
                        mList.Add(TestBlock)
                    End If

                    Dim TestEntry As New StruttureDati.Datalogger.DLEntry(Now, mAnalogValue)
                    TestBlock.Enqueue(TestEntry)

                    If Now >= mUltimoDown.AddMinutes(mTempoDownload) Then
                        Randomize(Now.Millisecond)
                        ' Int(100·Rnd + 1) - 2 ranges from -1 to 98. After clamping, only -1 (when
                        ' Rnd < 0.01) becomes an error; every other roll gives 0.
                        Dim Tmp As Integer = CInt(Int((100 * Rnd()) + 1) - 2)
                        If Tmp > 0 Then Tmp = 0
                        Dim tDescr As String = ""
                        If Tmp < 0 Then Tmp = -1 : tDescr = VariabiliGlobali.gErrGen
                        mComRes = Tmp
                        mErrDescr = tDescr
                        ' Steps forward by one period instead of jumping to Now, which keeps a
                        ' fixed schedule. Missed periods are caught up one per sample.
                        mUltimoDown = mUltimoDown.AddMinutes(mTempoDownload)
                    End If
                ElseIf mTipo = ConfigurazioneCanali.cIngresso.TIPO_INGRESSO.ANALOGICO Or mTipo = ConfigurazioneCanali.cIngresso.TIPO_INGRESSO.DIGITALE Then
                    Randomize(Now.Millisecond)
                    Dim Tmp As Integer = CInt(Int((100 * Rnd()) + 1) - 2)
                    If Tmp > 0 Then Tmp = 0
                    Dim tDescr As String = ""
                    If Tmp < 0 Then Tmp = -1 : tDescr = VariabiliGlobali.gErrGen
                    mComRes = Tmp
                    mErrDescr = tDescr
                Else
                    mComRes = 0
                End If


                ' If more than two periods were missed, resync to Now; otherwise step by one
                ' period. For a 10 s period with base 12:00:00, a call at 12:00:13 sets the base
                ' to 12:00:10, while a call at 12:00:25 resets it to 12:00:25.
                If Now >= mUltimaGen.AddSeconds(2 * mTempoCampionamento) Then
                    mUltimaGen = Now
                Else
                    mUltimaGen = mUltimaGen.AddSeconds(mTempoCampionamento)
                End If

            End If

        Catch ex As Exception
            ' Any exception is reported as ComRes -2 with its message, and Genera returns False.
            mComRes = -2 : mErrDescr = ex.Message : tRis = False
        End Try

        Return tRis
    End Function
End Class
