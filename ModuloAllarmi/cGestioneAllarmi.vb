' Runs alarm detection for input channels loaded from ConfCanali into the inherited keyed
' collection of cIngAll. Readings and datalogger blocks arrive through AggiornaValoreIngresso and
' AggiornaBatchIngresso, and the thread from IniziaThread calls ControlIngAll every 100 ms to
' check set points, start delays, the communication-error slot 4 and repetitions. Delays and
' repetition times persist in TempAllarmi and RipetizioneAllarmi, and CaricaRitardi and
' CaricaRipetizioni restore them after CaricaDati has run. Notifications become cEventoAzione
' items in a bounded queue read through CodaAzioni, and AccettaAllarme handles acceptance under
' the criticality rules. Separate mutexes guard the values, the queue, acceptance and two change
' flags.
Imports System.Data.SqlClient
Imports System.Threading
Imports ClassiBase
Imports ConfigurazioneCanali
Imports GestioneUtenti

Partial Public Class cGestioneAllarmi
    Inherits cMyTableColl(Of cIngAll, String)
    Implements ILanguage
    ''' <summary>
    ''' Message and stack trace of the latest caught exception. Every failing method overwrites them
    ''' and then returns False (or -1), so they describe only the most recent failure, which may
    ''' have happened on the worker thread.
    ''' </summary>
    Private mExMessage As String
    Private mStackTrace As String

    ''' <summary>
    ''' mMutTac guards acceptance in AccettaAllarme. mMutVal guards input values while they are
    ''' written and evaluated. mMutAtt and mMutNewAl guard the two read-and-clear flags, and mMutQue
    ''' guards the action queue. A Mutex belongs to the thread that acquired it, so each WaitOne is
    ''' paired with a ReleaseMutex on the same thread, mostly in a Finally block.
    ''' </summary>
    Private mMutTac As New Mutex
    Private mMutVal As New Mutex
    Private mMutAtt As New Mutex
    Private mMutNewAl As New Mutex
    Private mMutQue As New Mutex

    Private mFineThread As Boolean = False
    ''' <summary>
    ''' Raised after each evaluation with whether any of the five slots of that input is active.
    ''' When it comes from ControlIngAll it runs on the worker thread while mMutVal is held, so a
    ''' slow handler delays incoming values.
    ''' </summary>
    Public Event AllarmeIngresso(ByVal IDIng As String, ByVal All As Boolean)
    Public Event NotificaAzione(ByVal IDIng As String, ByVal All As cIngresso.TIPO_ALLARME, ByVal Az As cIngresso.TIPO_ATTIVITA)
    Public Event CambiataAttivi()
    ''' <summary>
    ''' Carries mExMessage each time a pass of the worker loop reports failure, and again when the
    ''' loop itself ends on an exception.
    ''' </summary>
    Public Event Errore(ByVal Msg As String)

    ''' <summary>
    ''' Set by EventoListaAttivi when an acceptance changes the active list; cleared when
    ''' CambiataListaAttivi is read.
    ''' </summary>
    Private mCambiataListaAttivi As Boolean
    ''' <summary>
    ''' Identifier and content of the action row most recently loaded by ControllaAzioni. They keep
    ''' their old values when that call finds no due row.
    ''' </summary>
    Public ReadOnly Property IDAzione() As Integer
        Get
            Return mIDAz
        End Get
    End Property
    Public ReadOnly Property AzioneDb() As cEventoAzione
        Get
            Return mDbAz
        End Get
    End Property
    ''' <summary>
    ''' Milliseconds that EvaluateIngAll may spend draining one datalogger input's queue in a pass.
    ''' Zero or a negative value drains the whole queue.
    ''' </summary>
    Public Property TimeoutAllarmi() As Integer
        Get
            Return mTimeoutAllarmi
        End Get
        Set(ByVal value As Integer)
            mTimeoutAllarmi = value
        End Set
    End Property
    Public ReadOnly Property ExMessage() As String
        Get
            Return mExMessage
        End Get
    End Property
    Public ReadOnly Property StackTrace() As String
        Get
            Return mStackTrace
        End Get
    End Property
    Private mNuovoAllarme As Boolean
    Private mCodaAzioni As New Queue(Of cEventoAzione)
    Private mInizio() As Boolean = {False, False}
    Private mFine() As Boolean = {False, False}
    Public Property CodaAzioni() As Queue(Of cEventoAzione)
        Get
            ' The queued actions are handed over in a new queue and the live one is emptied, both
            ' under mMutQue, so the caller never shares a queue with EventoAzione.
            Me.mMutQue.WaitOne()
            Dim myqueue As New Queue(Of cEventoAzione)(mCodaAzioni)
            mCodaAzioni.Clear()
            Me.mMutQue.ReleaseMutex()
            Return myqueue
        End Get
        Set(ByVal value As Queue(Of cEventoAzione))
            ' The setter swaps in the given queue as the one EventoAzione appends to.
            mCodaAzioni = value
        End Set
    End Property
    ''' <summary>
    ''' Read-and-clear flag for pollers. The first read after EventoListaAttivi returns True and
    ''' resets the flag; later reads return False until the next change. The value to return is
    ''' taken before the mutex, and the reset happens under it.
    ''' </summary>
    Public Property CambiataListaAttivi() As Boolean
        Get
            Dim myFlag As Boolean = mCambiataListaAttivi
            mMutAtt.WaitOne()
            If mCambiataListaAttivi = True Then
                mCambiataListaAttivi = False
            End If
            mMutAtt.ReleaseMutex()
            Return myFlag
        End Get
        Set(ByVal value As Boolean)
            mCambiataListaAttivi = value
        End Set
    End Property
    ''' <summary>
    ''' Same read-and-clear pattern as CambiataListaAttivi, except that here the setter also takes
    ''' mMutNewAl.
    ''' </summary>
    Public Property NuovoAllarme() As Boolean
        Get
            Dim myFlag As Boolean = mNuovoAllarme
            mMutNewAl.WaitOne()
            If mNuovoAllarme = True Then
                mNuovoAllarme = False
            End If
            mMutNewAl.ReleaseMutex()
            Return myFlag
        End Get
        Set(ByVal value As Boolean)
            mMutNewAl.WaitOne()
            mNuovoAllarme = value
            mMutNewAl.ReleaseMutex()
        End Set
    End Property

    Public Property FineThread() As Boolean
        Get
            Return mFineThread
        End Get
        Set(ByVal value As Boolean)
            mFineThread = value
        End Set
    End Property


    ''' <summary>
    ''' Stores one live reading for a non-datalogger input. Evaluation happens later on the worker
    ''' thread, which sees ComResult below 1 and runs EvaluateIngAll. An unknown ID is ignored and
    ''' still returns True. Digital inputs keep CByte(value), which rounds and throws outside 0 to
    ''' 255; that exception is caught and recorded, and the call returns False.
    ''' </summary>
    Public Function AggiornaValoreIngresso(ByVal IDIng As String, ByVal value As Single, ByVal ComRes As Integer, ByVal ErrDescr As String, ByVal Tempo As Date) As Boolean
        Dim myreturn As Boolean = True
        If MyBase.Tipi.Contains(IDIng) Then
            Dim MyIng As cIngAll = MyBase.Tipi(IDIng)
            Try
                ' Holding mMutVal keeps EvaluateIngAll, which takes the same mutex, from reading a
                ' record that is half written.
                mMutVal.WaitOne()
                With MyIng
                    If .TipoIngresso = cIngresso.TIPO_INGRESSO.DIGITALE Then
                        .DigitalValue = CByte(value)
                    Else
                        .AnalogValue = value
                    End If
                    .Tempo = Tempo
                    .ComResult = ComRes
                    ' Cut to 100 characters, the size of the @Descr parameter that InsertAllarme
                    ' sends this text in.
                    .ErrDescr = Microsoft.VisualBasic.Left(ErrDescr, 100)
                End With
            Catch ex As Exception
                myreturn = False
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
            Finally
                mMutVal.ReleaseMutex()
            End Try
        End If
        Return myreturn
    End Function
    ''' <summary>
    ''' Appends datalogger blocks to the input's queue Coda, which EvaluateIngAll drains entry by
    ''' entry using each entry's own time. The status fields are updated on every call, but blocks
    ''' are added only when ComRes is 0 or negative; a positive result leaves the queue untouched.
    ''' Each incoming block is wrapped in a new DLBlock built from it before it is queued.
    ''' </summary>
    Public Function AggiornaBatchIngresso(ByVal IDIng As String, ByVal Struct As IEnumerable(Of StruttureDati.Datalogger.DLBlock), ByVal ComRes As Integer, ByVal ErrDescr As String, ByVal Tempo As Date) As Boolean
        Dim myreturn As Boolean = True
        If MyBase.Tipi.Contains(IDIng) Then
            Dim MyIng As cIngAll = MyBase.Tipi(IDIng)
            Try
                mMutVal.WaitOne()
                With MyIng
                    .ComResult = ComRes
                    .ErrDescr = Microsoft.VisualBasic.Left(ErrDescr, 100)
                    .Tempo = Tempo
                    If .ComResult <= 0 Then
                        Dim myBlock As StruttureDati.Datalogger.DLBlock, myEntry As StruttureDati.Datalogger.DLBlock
                        For Each myEntry In Struct
                            myBlock = New StruttureDati.Datalogger.DLBlock(myEntry)
                            .Coda.Add(myBlock)
                        Next
                    End If
                End With
            Catch ex As Exception
                myreturn = False
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
            Finally
                mMutVal.ReleaseMutex()
            End Try
        End If
        Return myreturn
    End Function
    ''' <summary>
    ''' Rebuilds the whole input collection from ConfCanali, then reloads the criticality and output
    ''' lists that acceptance and relay actions consult. The collection is cleared before the rows
    ''' are read, so a conversion error on any row leaves only the earlier rows loaded and returns
    ''' False. A failed Open leaves through Exit Function, whose implicit result is False.
    ''' </summary>
    Public Function CaricaDati() As Boolean
        Dim myreturn As Boolean = True
        Using myConn As New SqlConnection(MyBase.ConnectionString)
            Try
                myConn.Open()
            Catch exConn As Exception
                mExMessage = exConn.Message
                myreturn = False
                Exit Function
            End Try
            Try
                Dim myadapter As SqlDataAdapter
                Dim myDs As New DataSet
                Dim SQLClientiConnessi As String
                SQLClientiConnessi = "SELECT * FROM ConfCanali"
                myadapter = New SqlDataAdapter(SQLClientiConnessi, myConn)
                myadapter.Fill(myDs, "ConfCanali")
                MyBase.Tipi.Clear()
                Dim MyIng As cIngAll
                For Each myRow As DataRow In myDs.Tables("ConfCanali").Rows
                    MyIng = New cIngAll
                    With MyIng
                        .ID = myRow("CC_ID").ToString.Trim
                        .Abilitato = CBool(myRow("CC_Abilitato"))
                        .TipoIngresso = CInt(myRow("CC_TipoIngresso"))
                        .DataLogger = CBool(myRow("CC_DataLogger"))
                        ' Slots 0 to 3 read columns numbered one higher, with a second digit for
                        ' the action channel. Slot 0 reads CC_Allarme1, CC_Sp1, CC_Attivita11 and
                        ' CC_Uscita12; slot 3 reads CC_Allarme4 and CC_Attivita42.
                        For i As Integer = 0 To 3
                            .Allarme(i) = CInt(myRow("CC_Allarme" & i + 1))
                            .SetPoint(i) = CSng(myRow("CC_Sp" & i + 1))
                            .Ritardo(i) = CInt(myRow("CC_Ritardo" & i + 1))
                            .Criticita(i) = CShort(myRow("CC_Criticita" & i + 1))
                            .Attivita1(i) = CInt(myRow("CC_Attivita" & i + 1 & "1"))
                            .Uscita1(i) = myRow("CC_Uscita" & i + 1 & "1").ToString
                            .Attivita2(i) = CInt(myRow("CC_Attivita" & i + 1 & "2"))
                            .Uscita2(i) = myRow("CC_Uscita" & i + 1 & "2").ToString
                        Next
                        ' Slot 4 is the communication-error slot. It has no alarm type or set
                        ' point columns, only a delay, a criticality and the two actions, read
                        ' from the columns numbered 5.
                        .Ritardo(4) = CInt(myRow("CC_Ritardo5"))
                        .Criticita(4) = CShort(myRow("CC_Criticita5"))
                        .Attivita1(4) = CInt(myRow("CC_Attivita51"))
                        .Uscita1(4) = myRow("CC_Uscita51").ToString
                        .Attivita2(4) = CInt(myRow("CC_Attivita52"))
                        .Uscita2(4) = myRow("CC_Uscita52").ToString
                    End With
                    MyBase.Inserisci(MyIng)
                Next
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myreturn = False
                Return myreturn
            End Try
        End Using
        ' The result is reassigned by each load, so the value returned is that of the outputs
        ' load. A criticality failure still leaves its message in mExMessage unless the outputs
        ' load also fails.
        Me.mListaCriticita.ConnectionString = mConnStr
        myreturn = Me.mListaCriticita.CaricaDati
        If Not myreturn Then
            mExMessage = Me.mListaCriticita.ExMessage
        End If
        Me.mListaUscite.ConnectionString = mConnStr
        myreturn = Me.mListaUscite.CaricaDati
        If Not myreturn Then
            mExMessage = Me.mListaUscite.ExMessage
        End If
        Return myreturn
    End Function
    ''' <summary>
    ''' Restores pending start delays after a restart. Each TempAllarmi row for a known, enabled
    ''' input marks its slot as started at TA_Inizio, so the delay resumes from that time instead of
    ''' starting over. Rows for unknown or disabled inputs are deleted through CancellaRitardo. Rows
    ''' come sorted by TA_Inizio, so if one input and slot appear twice, the later start wins. Call
    ''' this after CaricaDati, because the lookup uses the loaded collection.
    ''' </summary>
    Public Function CaricaRitardi() As Boolean
        Dim myreturn As Boolean = True
        Dim myIndex As Integer, myIng As cIngAll
        Using myConn As New SqlConnection(MyBase.ConnectionString)
            Try
                myConn.Open()
            Catch exConn As Exception
                mExMessage = exConn.Message
                mStackTrace = exConn.StackTrace
                myreturn = False
                Exit Function
            End Try
            Try
                Dim myadapter As SqlDataAdapter
                Dim myDs As New DataSet
                Dim SQLClientiConnessi As String
                SQLClientiConnessi = "SELECT * FROM TempAllarmi order by TA_Inizio"
                myadapter = New SqlDataAdapter(SQLClientiConnessi, myConn)
                myadapter.Fill(myDs, "TempAllarmi")
                For Each myRow As DataRow In myDs.Tables("TempAllarmi").Rows
                    If MyBase.Tipi.Contains(myRow("TA_IDIng").ToString.Trim) Then
                        myIng = MyBase.Tipi(myRow("TA_IDIng").ToString.Trim)
                        If myIng.Abilitato Then
                            myIndex = CInt(myRow("TA_All"))
                            myIng.Iniziato(myIndex) = True
                            myIng.Inizio(myIndex) = CDate(myRow("TA_Inizio"))
                        Else
                            CancellaRitardo(myRow("TA_IDIng").ToString.Trim, CInt(myRow("TA_All")))
                        End If
                    Else
                        CancellaRitardo(myRow("TA_IDIng").ToString.Trim, CInt(myRow("TA_All")))
                    End If
                Next
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myreturn = False
            End Try
        End Using
        Return myreturn
    End Function

    ''' <summary>
    ''' Restores, for each enabled input and slot, the last send time, the alarm start and the value
    ''' at start from RipetizioneAllarmi. ControllaRipetizioniAllarme needs these to time the next
    ''' repetition. Stale rows are removed the same way as in CaricaRitardi, and this also depends
    ''' on CaricaDati having run.
    ''' </summary>
    Public Function CaricaRipetizioni() As Boolean
        Dim myreturn As Boolean = True
        Dim myIndex As Integer, myIng As cIngAll
        Using myConn As New SqlConnection(MyBase.ConnectionString)
            Try
                myConn.Open()
            Catch exConn As Exception
                mExMessage = exConn.Message
                mStackTrace = exConn.StackTrace
                myreturn = False
                Exit Function
            End Try
            Try
                Dim myadapter As SqlDataAdapter
                Dim myDs As New DataSet
                Dim SQLClientiConnessi As String
                SQLClientiConnessi = "SELECT * FROM RipetizioneAllarmi"
                myadapter = New SqlDataAdapter(SQLClientiConnessi, myConn)
                myadapter.Fill(myDs, "RipetizioneAllarmi")
                For Each myRow As DataRow In myDs.Tables("RipetizioneAllarmi").Rows
                    If MyBase.Tipi.Contains(myRow("RA_Ingresso").ToString.Trim) Then
                        myIng = MyBase.Tipi(myRow("RA_Ingresso").ToString.Trim)
                        If myIng.Abilitato Then
                            myIndex = CInt(myRow("RA_Allarme"))
                            myIng.UltimoInvio(myIndex) = CDate(myRow("RA_UltimoInvio"))
                            myIng.UltimoInizio(myIndex) = CDate(myRow("RA_Tempo"))
                            myIng.UltimoValore(myIndex) = CSng(myRow("RA_Valore"))
                        Else
                            CancellaRipetizione(myRow("RA_Ingresso").ToString.Trim, CInt(myRow("RA_Allarme")))
                        End If
                    Else
                        CancellaRipetizione(myRow("RA_Ingresso").ToString.Trim, CInt(myRow("RA_Allarme")))
                    End If
                Next
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myreturn = False
            End Try
        End Using
        Return myreturn
    End Function
    ''' <summary>
    ''' One pass of the worker loop over the inputs that are both Active and enabled. Datalogger
    ''' inputs are evaluated on every pass. Live inputs are evaluated only when ComResult is below
    ''' 1, meaning AggiornaValoreIngresso delivered something since EvaluateIngAll last set it to 1;
    ''' otherwise only elapsed delays are checked. Results are joined with the non-short-circuit
    ''' And, so one failure still lets every other input be processed while the pass returns False.
    ''' </summary>
    Public Function ControlIngAll() As Boolean
        Dim myBoolOut As Boolean = True
        Try
            For Each MyIng As cIngAll In MyBase.Tipi.Values
                If MyIng.Active AndAlso MyIng.Abilitato Then
                    If MyIng.DataLogger Then
                        'ingresso di tipo datalogger: gestisco TUTTI i valori in coda
                        myBoolOut = myBoolOut And EvaluateIngAll(MyIng)
                    Else
                        'ingresso di tipo acquisitore solo SE IL COMRESULT è < 1
                        If MyIng.ComResult < 1 Then 'readresult=-1 or =0
                            myBoolOut = myBoolOut And EvaluateIngAll(MyIng)
                        Else
                            myBoolOut = myBoolOut And ControllaRitardiIngresso(MyIng)
                        End If
                    End If
                    ' Repetitions are timed on every pass, whether or not a new value arrived.
                    myBoolOut = myBoolOut And ControllaRipetizioni(MyIng)
                End If
            Next
        Catch ex As Exception
            mExMessage = ex.Message
            mStackTrace = ex.StackTrace
            myBoolOut = False
        End Try
        Return myBoolOut
    End Function
    ''' <summary>
    ''' Evaluates one input under mMutVal. A negative ComResult is a communication error: it is
    ''' copied to ErrNum and drives slot 4 through ControllaRitardo. Zero is a good read that ends
    ''' an active slot-4 alarm. For any ComResult of zero or more, and for datalogger inputs in
    ''' every case, the values are then checked against the slot alarms. ComResult is set to 1 at
    ''' the end, and AllarmeIngresso reports whether any slot is active.
    ''' </summary>
    Private Function EvaluateIngAll(ByRef MyIngAll As cIngAll) As Boolean
        Dim myReturn As Boolean = True
        Dim DoVal As Boolean = False
        ' A datalogger input keeps evaluating its queue during a communication error, since its
        ' queued blocks came from earlier reads.
        If MyIngAll.DataLogger Then DoVal = True
        Try
            mMutVal.WaitOne()
            If MyIngAll.ComResult < 0 Then
                MyIngAll.ErrNum = MyIngAll.ComResult
                ' Slot 4 goes through ControllaRitardo only while it is not yet active, so
                ' repeated error readings do not restart it, and its delay counts from the Tempo
                ' of the first error.
                If Not MyIngAll(4) Then
                    myReturn = ControllaRitardo(MyIngAll, 4)
                End If
            Else
                If MyIngAll.ComResult = 0 Then
                    If MyIngAll(4) Then
                        myReturn = DisattivaAllarme(MyIngAll, MyIngAll.Tempo, 4)
                    End If
                    ' A good read before the delay runs out cancels the pending error alarm. With
                    ' Ritardo(4) of 60 and an outage of 20 seconds, the first error starts the
                    ' timer, the good read at +20 s clears it, and no alarm starts.
                    If MyIngAll.Iniziato(4) Then
                        CancellaRitardo(MyIngAll.ID, 4)
                    End If
                    MyIngAll.Iniziato(4) = False
                End If
                DoVal = True
            End If
            If DoVal Then
                'controllo ed eventuale attivazione di allarmi
                If MyIngAll.DataLogger Then
                    'allarmi in DataLogger: consideriamo tutte le entry in coda, controllando pero' i singoli tempi
                    If MyIngAll.Coda.Count > 0 Then
                        ' With no timeout the queue is drained completely. While the first block's
                        ' Read is True, one entry is dequeued, copied into the value and Tempo,
                        ' and evaluated; when Read turns False the block is removed and the next
                        ' one becomes first. Each entry therefore runs through ValutaAllarmi with
                        ' its own timestamp, which ControllaRitardo uses for datalogger delays.
                        If mTimeoutAllarmi <= 0 Then
                            While MyIngAll.Coda.Count > 0
                                Dim myBlock As StruttureDati.Datalogger.DLBlock = MyIngAll.Coda(0)
                                If myBlock.Read Then
                                    Dim myEntry As StruttureDati.Datalogger.DLEntry
                                    myEntry = myBlock.Dequeue
                                    If MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.DIGITALE Then
                                        MyIngAll.DigitalValue = CByte(myEntry.Value)
                                    Else
                                        MyIngAll.AnalogValue = CSng(myEntry.Value)
                                    End If
                                    MyIngAll.Tempo = myEntry.Time
                                    myReturn = myReturn And ValutaAllarmi(MyIngAll)
                                Else
                                    MyIngAll.Coda.Remove(myBlock)
                                End If
                            End While
                        Else
                            'lavoriamo scartando i dati che cadono dopo il tempo limite definito dal timeout allarme
                            Dim myLimitTimeStamp As Date = Now
                            While myLimitTimeStamp.AddMilliseconds(mTimeoutAllarmi) > Now
                                If MyIngAll.Coda.Count > 0 Then
                                    Dim myBlock As StruttureDati.Datalogger.DLBlock = MyIngAll.Coda(0)
                                    If myBlock.Read Then
                                        Dim myEntry As StruttureDati.Datalogger.DLEntry
                                        myEntry = myBlock.Dequeue
                                        If MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.DIGITALE Then
                                            MyIngAll.DigitalValue = CByte(myEntry.Value)
                                        Else
                                            MyIngAll.AnalogValue = CSng(myEntry.Value)
                                        End If
                                        MyIngAll.Tempo = myEntry.Time
                                        myReturn = myReturn And ValutaAllarmi(MyIngAll)
                                    Else
                                        MyIngAll.Coda.Remove(myBlock)
                                    End If
                                Else
                                    Exit While
                                End If
                            End While
                        End If
                        'prima di uscire, riduciamo la coda
                        MyIngAll.Coda.TrimExcess()
                    End If
                Else
                    'allarmi in acquisitore: ValutaAllarmi
                    Me.ValutaAllarmi(MyIngAll)
                End If
            End If
            MyIngAll.ComResult = 1 'settiamolo cosi la prossima volta gia entriamo in uno dei vari casi presenti
            ' The summary covers all five slots, so an active communication error on its own makes
            ' the event report True.
            Dim myall As Boolean = False
            For i As Integer = 0 To 4
                If MyIngAll(i) Then
                    myall = True
                End If
            Next
            Dim myEvento As New cEventoAllarme
            myEvento.IDIng = MyIngAll.ID
            myEvento.All = myall
            RaiseEvent AllarmeIngresso(MyIngAll.ID, myall)
        Catch ex As Exception
            mExMessage = ex.Message
            mStackTrace = ex.StackTrace
            myReturn = False
        Finally
            mMutVal.ReleaseMutex()
        End Try
        Return myReturn
    End Function
    ''' <summary>
    ''' Runs the per-slot checks for the current value. A timestamp more than one hour ahead of the
    ''' local clock is skipped with True and changes nothing. Analog, totalizer and formula inputs
    ''' check slots 0 to 3 through ValAllAna; every other type checks only slots 0 and 1 through
    ''' ValAllDig. Slots whose alarm type is NONE are not checked.
    ''' </summary>
    Private Function ValutaAllarmi(ByRef MyIngAll As cIngAll) As Boolean
        Dim myreturn As Boolean = True
        If MyIngAll.Tempo > Now.AddHours(1) Then
            Return True
        End If
        Try
            If MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.ANALOGICO Or _
               MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.TOTALIZZATORE Or _
               MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.FORMULA Then
                For i As Integer = 0 To 3
                    If MyIngAll.Allarme(i) <> cIngresso.TIPO_ALLARME.NONE Then
                        myreturn = myreturn And Me.ValAllAna(MyIngAll, i)
                    End If
                Next
            Else
                For i As Integer = 0 To 1
                    If MyIngAll.Allarme(i) <> cIngresso.TIPO_ALLARME.NONE Then
                        myreturn = myreturn And Me.ValAllDig(MyIngAll, i)
                    End If
                Next
            End If
        Catch ex As Exception
            myreturn = False
            mExMessage = ex.Message
            mStackTrace = ex.StackTrace
        End Try
        Return myreturn
    End Function
    ''' <summary>
    ''' Used for a live input that has no new reading. Slot 4 and each configured slot are checked
    ''' only for a start delay that has run out on the clock, so an alarm can still begin while no
    ''' values are arriving.
    ''' </summary>
    Private Function ControllaRitardiIngresso(ByRef MyIngAll As cIngAll) As Boolean
        Dim myreturn As Boolean = True
        myreturn = Me.ControllaRitardoSincro(MyIngAll, 4)
        If MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.ANALOGICO Or _
           MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.TOTALIZZATORE Or _
           MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.FORMULA Then
            For i As Integer = 0 To 3    'attenzione che allarme=0 vuol dire che non è attivo!!!!!!!
                If MyIngAll.Allarme(i) <> cIngresso.TIPO_ALLARME.NONE Then
                    myreturn = myreturn And Me.ControllaRitardoSincro(MyIngAll, i)
                End If
            Next
        Else
            For i As Integer = 0 To 1
                If MyIngAll.Allarme(i) <> cIngresso.TIPO_ALLARME.NONE Then
                    myreturn = myreturn And Me.ControllaRitardoSincro(MyIngAll, i)
                End If
            Next
        End If
        Return myreturn
    End Function
    ''' <summary>
    ''' Activates a slot whose delay has elapsed, without needing a new reading. It acts only when
    ''' the slot is not active, has a positive delay and has a started timer. The alarm is stamped
    ''' with the moment the delay ended, not with Now: Inizio 10:00:00 with Ritardo 30 gives
    ''' 10:00:30 for the activation, the notification, UltimoInvio and UltimoInizio, even if the
    ''' pass runs at 10:00:31. The timer is then cleared in memory and in TempAllarmi.
    ''' </summary>
    Private Function ControllaRitardoSincro(ByRef MyIngAll As cIngAll, ByVal index As Integer) As Boolean
        Dim myreturn As Boolean = True
        If Not MyIngAll(index) AndAlso MyIngAll.Ritardo(index) > 0 AndAlso MyIngAll.Iniziato(index) Then
            Dim myTempoOraDouble As Date = MyIngAll.Inizio(index).AddSeconds(MyIngAll.Ritardo(index))
            If Now >= myTempoOraDouble Then
                myreturn = AttivaAllarme(MyIngAll, myTempoOraDouble, index)
                myreturn = myreturn And NotificaAzioni(MyIngAll, myTempoOraDouble, index, "Inizio")
                MyIngAll.UltimoInvio(index) = myTempoOraDouble
                MyIngAll.UltimoInizio(index) = myTempoOraDouble
                If MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.ANALOGICO Or _
                 MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.TOTALIZZATORE Or _
                 MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.FORMULA Then
                    MyIngAll.UltimoValore(index) = MyIngAll.AnalogValue
                Else
                    MyIngAll.UltimoValore(index) = MyIngAll.DigitalValue
                End If
                myreturn = myreturn And Me.InserisciRipetizione(MyIngAll.ID, index, MyIngAll.UltimoInvio(index), MyIngAll.UltimoInizio(index), MyIngAll.UltimoValore(index))
                MyIngAll.Iniziato(index) = False
                CancellaRitardo(MyIngAll.ID, index)
            End If
        End If
        Return myreturn
    End Function
    ''' <summary>
    ''' Called when a slot's condition holds and the slot is not active. With Ritardo 0 the alarm
    ''' starts at once at the reading time Tempo, sends its notifications and records the start for
    ''' repetitions. Otherwise the first call only starts the timer at Tempo and stores it in
    ''' TempAllarmi; a later call activates the alarm once the delay has passed, stamping it with
    ''' the start plus the delay.
    ''' </summary>
    Private Function ControllaRitardo(ByRef MyIngAll As cIngAll, ByVal index As Integer) As Boolean
        Dim myreturn As Boolean = True
        If MyIngAll.Ritardo(index) = 0 Then
            myreturn = AttivaAllarme(MyIngAll, MyIngAll.Tempo, index)
            myreturn = myreturn And NotificaAzioni(MyIngAll, MyIngAll.Tempo, index, "Inizio")
            MyIngAll.UltimoInvio(index) = Now
            MyIngAll.UltimoInizio(index) = MyIngAll.Tempo
            If MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.ANALOGICO Or _
                         MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.TOTALIZZATORE Or _
                         MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.FORMULA Then
                MyIngAll.UltimoValore(index) = MyIngAll.AnalogValue
            Else
                MyIngAll.UltimoValore(index) = MyIngAll.DigitalValue
            End If
            myreturn = myreturn And Me.InserisciRipetizione(MyIngAll.ID, index, MyIngAll.UltimoInvio(index), MyIngAll.UltimoInizio(index), MyIngAll.UltimoValore(index))
        Else
            If MyIngAll.Iniziato(index) Then
                Dim TempoDouble As Date
                Dim myTempoOraDouble As Date = MyIngAll.Inizio(index).AddSeconds(MyIngAll.Ritardo(index))
                ' Datalogger slots 0 to 3 measure the delay in data time. Back-filled entries at
                ' 09:00:00 and 09:00:40 with Ritardo 30 activate on the second entry, stamped
                ' 09:00:30. Slot 4 and live inputs compare against the clock instead.
                If MyIngAll.DataLogger And index < 4 Then
                    TempoDouble = MyIngAll.Tempo
                Else
                    TempoDouble = Now
                End If
                If TempoDouble >= myTempoOraDouble Then
                    myreturn = AttivaAllarme(MyIngAll, myTempoOraDouble, index)
                    myreturn = myreturn And NotificaAzioni(MyIngAll, myTempoOraDouble, index, "Inizio")
                    ' UltimoInvio takes Now, so the next repetition is counted from the moment of
                    ' sending, while UltimoInizio keeps the computed start.
                    MyIngAll.UltimoInvio(index) = Now
                    MyIngAll.UltimoInizio(index) = myTempoOraDouble
                    If MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.ANALOGICO Or _
                         MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.TOTALIZZATORE Or _
                         MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.FORMULA Then
                        MyIngAll.UltimoValore(index) = MyIngAll.AnalogValue
                    Else
                        MyIngAll.UltimoValore(index) = MyIngAll.DigitalValue
                    End If
                    myreturn = myreturn And Me.InserisciRipetizione(MyIngAll.ID, index, MyIngAll.UltimoInvio(index), MyIngAll.UltimoInizio(index), MyIngAll.UltimoValore(index))
                    MyIngAll.Iniziato(index) = False
                    CancellaRitardo(MyIngAll.ID, index)
                End If
            Else
                MyIngAll.Iniziato(index) = True
                MyIngAll.Inizio(index) = MyIngAll.Tempo
                ' The started timer is also stored so that CaricaRitardi can resume it after a
                ' restart.
                IniziaConteggioRitardo(MyIngAll.ID, index, MyIngAll.Inizio(index))
            End If
        End If
        Return myreturn
    End Function
    Private Function InsertAllarme(ByRef MyIngAll As cIngAll, ByVal Tempo As Date, ByVal index As Integer) As Boolean
        Dim myReturn As Boolean = True
        Using iConn As New SqlConnection(MyBase.ConnectionString)
            Try
                iConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myReturn = False
                Exit Function
            End Try
            Try
                Dim iCommand As New SqlCommand("INSERT_ALLARMIATTIVI", iConn)
                Dim iParam As SqlParameter
                iCommand.CommandType = CommandType.StoredProcedure
                ' Dates are sent as text in the yyyy-dd-MM HH:mm:ss pattern. In a custom format,
                ' ':' stands for the culture's time separator, which some cultures write as '.',
                ' so Replace turns it back into ':'.
                Dim Data As String = Tempo.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                iParam = iCommand.Parameters.Add("@DataOra", SqlDbType.VarChar, 20)
                iParam.Value = Data
                iParam = iCommand.Parameters.Add("@IDIngresso", SqlDbType.VarChar, 20)
                iParam.Value = MyIngAll.ID
                iParam = iCommand.Parameters.Add("@TipoAll", SqlDbType.VarChar, 5)
                iParam.Value = ConfigurazioneCanali.VariabiliGlobali.StringaTipoAllarme(MyIngAll.Allarme(index))
                iParam = iCommand.Parameters.Add("@Codice", SqlDbType.Int)
                If index = 4 Then
                    iParam.Value = MyIngAll.ErrNum
                Else
                    iParam.Value = 0
                End If
                iParam = iCommand.Parameters.Add("@Descr", SqlDbType.VarChar, 100)
                iParam.Value = MyIngAll.ErrDescr
                iParam = iCommand.Parameters.Add("@NumAll", SqlDbType.Int)
                iParam.Direction = ParameterDirection.Output

                ' The output parameter is filled only once the reader is closed, so Close must
                ' come before @NumAll is read.
                Dim iReader As SqlDataReader = iCommand.ExecuteReader
                iReader.Close()

                ' If the procedure leaves @NumAll as DBNull, CInt throws, and the catch returns
                ' False with IDAll unchanged.
                MyIngAll.IDAll(index) = CInt(iCommand.Parameters("@NumAll").Value)
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myReturn = False
            End Try
        End Using
        Return myReturn
    End Function

    ''' <summary>
    ''' Writes the alarm number into history through INSERT_STORICOALLARMI, together with the
    ''' accepting user and note. AccettaAllarme uses this when the accepted alarm is no longer
    ''' active or is not the current occurrence.
    ''' </summary>
    Private Function FinisciAllarme(ByVal IDAll As Integer, ByVal Tempo As Date, ByVal iUtente As Int16, ByVal iNote As String) As Boolean
        Dim myReturn As Boolean = True
        Using iConn As New SqlConnection(MyBase.ConnectionString)
            Try
                iConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myReturn = False
                Exit Function
            End Try
            Try
                Dim iCommand As New SqlCommand("INSERT_STORICOALLARMI", iConn)
                Dim iParam As SqlParameter
                iCommand.CommandType = CommandType.StoredProcedure
                Dim Data As String = Tempo.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                iParam = iCommand.Parameters.Add("@DataOra", SqlDbType.VarChar, 20)
                iParam.Value = Data
                iParam = iCommand.Parameters.Add("@IDAllarme", SqlDbType.Int)
                iParam.Value = IDAll
                iParam = iCommand.Parameters.Add("@Utente", SqlDbType.SmallInt)
                iParam.Value = iUtente
                iParam = iCommand.Parameters.Add("@Note", SqlDbType.VarChar, 200)
                iParam.Value = iNote
                iCommand.ExecuteNonQuery()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myReturn = False
            End Try
        End Using
        Return myReturn
    End Function
    Private Function AggiornaAllarme(ByVal IDAll As Integer, ByVal Tempo As Date, ByVal Fine As Boolean, ByVal iUtente As Int16, ByVal iNota As String) As Boolean
        Dim myReturn As Boolean = True
        Using iConn As New SqlConnection(MyBase.ConnectionString)
            Try
                iConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myReturn = False
                Exit Function
            End Try
            Try
                Dim iCommand As New SqlCommand("UPDATE_ALLARMIATTIVI", iConn)
                Dim iParam As SqlParameter
                iCommand.CommandType = CommandType.StoredProcedure
                Dim Data As String = Tempo.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                iParam = iCommand.Parameters.Add("@DataOraAcc", SqlDbType.VarChar, 20)
                If Fine Then
                    iParam.Value = ""
                Else
                    iParam.Value = Data
                End If
                iParam = iCommand.Parameters.Add("@DataOraFine", SqlDbType.VarChar, 20)
                If Fine Then
                    iParam.Value = Data
                Else
                    iParam.Value = ""
                End If
                iParam = iCommand.Parameters.Add("@IDAllarme", SqlDbType.Int)
                iParam.Value = IDAll
                iParam = iCommand.Parameters.Add("@Utente", SqlDbType.SmallInt)
                iParam.Value = iUtente
                iParam = iCommand.Parameters.Add("@Note", SqlDbType.VarChar, 200)
                iParam.Value = iNota
                iCommand.ExecuteNonQuery()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myReturn = False
            End Try
        End Using
        Return myReturn
    End Function
    ''' <summary>
    ''' Returned through mExMessage when a user's level is too low to accept an alarm.
    ''' UpdateLanguage can replace it with a translation.
    ''' </summary>
    Private mNoLivello As String = "Livello insufficiente per accettare questo allarme"
    Private mTipoStr() As String = {"Inizio", "Fine", "Acc & Fine", "Fine Relé", "Rip", "Acc"}
    ''' <summary>
    ''' Threshold check for one analog slot. HI and Hi_Pre are in alarm strictly above the set
    ''' point, and LO and Lo_Pre strictly below, so a value equal to it counts as normal: with set
    ''' point 50 and HI, 50.0 clears and 50.1 goes to ControllaRitardo. Going back to normal ends an
    ''' active alarm at the reading time and drops any pending delay, in memory and in TempAllarmi.
    ''' Other alarm types do nothing and give True.
    ''' </summary>
    Private Function ValAllAna(ByRef MyIngAll As cIngAll, ByVal index As Integer) As Boolean
        Dim myreturn As Boolean = False
        Dim myAllarme As Boolean = True

        Select Case MyIngAll.Allarme(index)
            Case cIngresso.TIPO_ALLARME.HI, cIngresso.TIPO_ALLARME.Hi_Pre
                If MyIngAll.AnalogValue > MyIngAll.SetPoint(index) Then
                    If Not MyIngAll(index) Then
                        myAllarme = Me.ControllaRitardo(MyIngAll, index)
                    End If
                Else
                    If MyIngAll(index) Then
                        myAllarme = Me.DisattivaAllarme(MyIngAll, MyIngAll.Tempo, index)
                    End If
                    If MyIngAll.Iniziato(index) Then
                        CancellaRitardo(MyIngAll.ID, index)
                    End If
                    MyIngAll.Iniziato(index) = False
                End If
            Case cIngresso.TIPO_ALLARME.LO, cIngresso.TIPO_ALLARME.Lo_Pre
                If MyIngAll.AnalogValue < MyIngAll.SetPoint(index) Then
                    If Not MyIngAll(index) Then
                        myAllarme = Me.ControllaRitardo(MyIngAll, index)
                    End If
                Else
                    If MyIngAll(index) Then
                        myAllarme = Me.DisattivaAllarme(MyIngAll, MyIngAll.Tempo, index)
                    End If
                    If MyIngAll.Iniziato(index) Then
                        CancellaRitardo(MyIngAll.ID, index)
                    End If
                    MyIngAll.Iniziato(index) = False
                End If
        End Select
        Return myAllarme
    End Function
    ''' <summary>
    ''' Same state handling for digital slots: HI is in alarm for any non-zero value, and LO only
    ''' for zero. Hi_Pre and Lo_Pre get no case here.
    ''' </summary>
    Private Function ValAllDig(ByRef MyIngAll As cIngAll, ByVal index As Integer) As Boolean
        Dim myreturn As Boolean = False
        Dim myAllarme As Boolean = True
        Select Case MyIngAll.Allarme(index)
            Case cIngresso.TIPO_ALLARME.HI
                If MyIngAll.DigitalValue > 0 Then
                    If Not MyIngAll(index) Then
                        myAllarme = Me.ControllaRitardo(MyIngAll, index)
                    End If
                Else
                    If MyIngAll(index) Then
                        myAllarme = DisattivaAllarme(MyIngAll, MyIngAll.Tempo, index)
                    End If
                    If MyIngAll.Iniziato(index) Then
                        CancellaRitardo(MyIngAll.ID, index)
                    End If
                    MyIngAll.Iniziato(index) = False
                End If
            Case cIngresso.TIPO_ALLARME.LO
                If MyIngAll.DigitalValue = 0 Then
                    If Not MyIngAll(index) Then
                        myAllarme = Me.ControllaRitardo(MyIngAll, index)
                    End If
                Else
                    If MyIngAll(index) Then
                        myAllarme = Me.DisattivaAllarme(MyIngAll, MyIngAll.Tempo, index)
                    End If
                    If MyIngAll.Iniziato(index) Then
                        CancellaRitardo(MyIngAll.ID, index)
                    End If
                    MyIngAll.Iniziato(index) = False
                End If
        End Select
        Return myAllarme
    End Function
    ''' <summary>
    ''' Turns one alarm event into actions on the slot's two channels. Tipo is a label compared as
    ''' text, such as Inizio, Rip, Acc or Acc &amp; Fine. A silenced slot sends nothing for Inizio.
    ''' By activity, ALLARME types act on every label except Fine Relé; BYPASS_AUDIO and ECC_RELE2
    ''' act only on Inizio; ECC_RELE types act on Inizio and Fine Relé. Each action is queued by
    ''' MiaAzione and announced with NotificaAzione, and the result is True in every case.
    ''' </summary>
    Public Function NotificaAzioni(ByRef MyIngAll As cIngAll, ByVal Tempo As Date, ByVal index As Integer, ByVal Tipo As String) As Boolean
        Dim myreturn As Boolean = True

        ' Tacita is set by acceptance, and here it suppresses only new starts, not repetitions or
        ' acceptance notices.
        If MyIngAll.Tacita(index) And Tipo = "Inizio" Then Return True
        'uscita 1
        Select Case MyIngAll.Attivita1(index)
            Case cIngresso.TIPO_ATTIVITA.ALLARME, cIngresso.TIPO_ATTIVITA.ALLARME_AUDIO
                If Tipo = "Fine Relé" Then
                    ' Nothing
                Else
                    MiaAzione(MyIngAll, index, Tipo, 1, Tempo)
                    RaiseEvent NotificaAzione(MyIngAll.ID, MyIngAll.Allarme(index), MyIngAll.Attivita1(index))
                End If


            Case cIngresso.TIPO_ATTIVITA.BYPASS_AUDIO
                'bypass non deve fare niente in notifica, in quanto e' gestito in una
                'poilezza interna che controlla il relativo BY
                'ma devo settare l'audio
                If Tipo = "Inizio" Then
                    MiaAzione(MyIngAll, index, Tipo, 1, Tempo)
                    RaiseEvent NotificaAzione(MyIngAll.ID, MyIngAll.Allarme(index), MyIngAll.Attivita1(index))
                End If
            ' Relay activities act only when their output is listed in mListaUscite and enabled;
            ' an unknown output ID sends nothing.
            Case cIngresso.TIPO_ATTIVITA.ECC_RELE, cIngresso.TIPO_ATTIVITA.ECC_RELE_AUDIO
                If Tipo = "Inizio" Or Tipo = "Fine Relé" Then
                    If mListaUscite.Tipi.Contains(MyIngAll.Uscita1(index)) Then
                        Dim MyUscita As cUscita = mListaUscite.Tipi(MyIngAll.Uscita1(index))
                        If MyUscita.Abilitato Then
                            'cambio rele
                            MiaAzione(MyIngAll, index, Tipo, 1, Tempo)
                            RaiseEvent NotificaAzione(MyIngAll.ID, MyIngAll.Allarme(index), MyIngAll.Attivita1(index))
                        End If
                    End If
                End If
            Case cIngresso.TIPO_ATTIVITA.ECC_RELE2
                If Tipo = "Inizio" Then
                    If mListaUscite.Tipi.Contains(MyIngAll.Uscita1(index)) Then
                        Dim MyUscita As cUscita = mListaUscite.Tipi(MyIngAll.Uscita1(index))
                        If MyUscita.Abilitato Then
                            'cambio rele
                            MiaAzione(MyIngAll, index, Tipo, 1, Tempo)
                            RaiseEvent NotificaAzione(MyIngAll.ID, MyIngAll.Allarme(index), MyIngAll.Attivita1(index))
                        End If
                    End If
                End If
            ' The target of ECC_SET is another input in this collection, not a relay. It must
            ' be enabled and FORMULA (a computed input), and it is acted on at start only.
            Case cIngresso.TIPO_ATTIVITA.ECC_SET
                If Tipo = "Inizio" AndAlso MyIngAll.Uscita1(index) <> "" Then
                    If mTipi.Contains(MyIngAll.Uscita1(index)) Then
                        Dim MyUscita As cIngAll = mTipi(MyIngAll.Uscita1(index))
                        If MyUscita.Abilitato And MyUscita.TipoIngresso = cIngresso.TIPO_INGRESSO.FORMULA Then
                            'cambio rele
                            MiaAzione(MyIngAll, index, Tipo, 1, Tempo)
                            RaiseEvent NotificaAzione(MyIngAll.ID, MyIngAll.Allarme(index), MyIngAll.Attivita1(index))
                        End If
                    End If
                End If
        End Select
        ' The second channel repeats the same rules with Attivita2 and Uscita2, and its actions
        ' are built as channel 2 in MiaAzione.
        Select Case MyIngAll.Attivita2(index)
            Case cIngresso.TIPO_ATTIVITA.ALLARME, cIngresso.TIPO_ATTIVITA.ALLARME_AUDIO
                If Tipo = "Fine Relé" Then
                    ' Nothing
                Else
                    MiaAzione(MyIngAll, index, Tipo, 2, Tempo)
                    RaiseEvent NotificaAzione(MyIngAll.ID, MyIngAll.Allarme(index), MyIngAll.Attivita2(index))
                End If
            Case cIngresso.TIPO_ATTIVITA.BYPASS_AUDIO
                'bypass non deve fare niente in notifica, in quanto e' gestito in una
                'poilezza interna che controlla il relativo BY
                'ma devo settare l'audio
                If Tipo = "Inizio" Then
                    MiaAzione(MyIngAll, index, Tipo, 2, Tempo)
                    RaiseEvent NotificaAzione(MyIngAll.ID, MyIngAll.Allarme(index), MyIngAll.Attivita2(index))
                End If
            Case cIngresso.TIPO_ATTIVITA.ECC_RELE, cIngresso.TIPO_ATTIVITA.ECC_RELE_AUDIO
                If Tipo = "Inizio" Or Tipo = "Fine Relé" Then
                    If mListaUscite.Tipi.Contains(MyIngAll.Uscita2(index)) Then
                        Dim MyUscita As cUscita = mListaUscite.Tipi(MyIngAll.Uscita2(index))
                        If MyUscita.Abilitato Then
                            'cambio rele
                            MiaAzione(MyIngAll, index, Tipo, 2, Tempo)
                            RaiseEvent NotificaAzione(MyIngAll.ID, MyIngAll.Allarme(index), MyIngAll.Attivita2(index))
                        End If
                    End If
                End If
            Case cIngresso.TIPO_ATTIVITA.ECC_RELE2
                If Tipo = "Inizio" Then
                    If mListaUscite.Tipi.Contains(MyIngAll.Uscita2(index)) Then
                        Dim MyUscita As cUscita = mListaUscite.Tipi(MyIngAll.Uscita2(index))
                        If MyUscita.Abilitato Then
                            'cambio rele
                            MiaAzione(MyIngAll, index, Tipo, 2, Tempo)
                            RaiseEvent NotificaAzione(MyIngAll.ID, MyIngAll.Allarme(index), MyIngAll.Attivita2(index))
                        End If
                    End If
                End If
            Case cIngresso.TIPO_ATTIVITA.ECC_SET
                If Tipo = "Inizio" AndAlso MyIngAll.Uscita2(index) <> "" Then
                    If mTipi.Contains(MyIngAll.Uscita2(index)) Then
                        Dim MyUscita As cIngAll = mTipi(MyIngAll.Uscita2(index))
                        If MyUscita.Abilitato And MyUscita.TipoIngresso = cIngresso.TIPO_INGRESSO.FORMULA Then
                            'cambio rele
                            MiaAzione(MyIngAll, index, Tipo, 2, Tempo)
                            RaiseEvent NotificaAzione(MyIngAll.ID, MyIngAll.Allarme(index), MyIngAll.Attivita2(index))
                        End If
                    End If
                End If
        End Select
        Return myreturn
    End Function
    ''' <summary>
    ''' Builds and queues one cEventoAzione for channel Az. For Fine Relé, the relay action is
    ''' swapped between ECC_RELE and ECC_RELE_AUDIO, and any other activity is dropped. A repetition
    ''' is stamped with the alarm's UltimoInizio and carries UltimoValore, so every repeat shows
    ''' when the alarm began and its value at that time. A communication error carries ErrNum and
    ''' ErrDescr instead of a reading.
    ''' </summary>
    Private Sub MiaAzione(ByRef MyIngAll As cIngAll, ByVal index As Integer, ByVal Tipo As String, ByVal Az As Integer, ByVal Tempo As Date)
        Dim MyAzi As New cEventoAzione
        MyAzi.IDIng = MyIngAll.ID
        MyAzi.Allarme = MyIngAll.Allarme(index)

        If Az = 1 Then
            If Tipo = "Fine Relé" Then
                Select Case MyIngAll.Attivita1(index)
                    Case cIngresso.TIPO_ATTIVITA.ECC_RELE_AUDIO
                        MyAzi.Azione = cIngresso.TIPO_ATTIVITA.ECC_RELE
                    Case cIngresso.TIPO_ATTIVITA.ECC_RELE
                        MyAzi.Azione = cIngresso.TIPO_ATTIVITA.ECC_RELE_AUDIO
                    Case Else
                        Return
                End Select
            Else
                MyAzi.Azione = MyIngAll.Attivita1(index)
            End If
            MyAzi.IDUscita = MyIngAll.Uscita1(index)
        Else
            If Tipo = "Fine Relé" Then
                Select Case MyIngAll.Attivita2(index)
                    Case cIngresso.TIPO_ATTIVITA.ECC_RELE_AUDIO
                        MyAzi.Azione = cIngresso.TIPO_ATTIVITA.ECC_RELE
                    Case cIngresso.TIPO_ATTIVITA.ECC_RELE
                        MyAzi.Azione = cIngresso.TIPO_ATTIVITA.ECC_RELE_AUDIO
                    Case Else
                        Return
                End Select
            Else
                MyAzi.Azione = MyIngAll.Attivita2(index)
            End If
            MyAzi.IDUscita = MyIngAll.Uscita2(index)
        End If
        MyAzi.Tipo = Tipo
        If Tipo = "Rip" Then
            MyAzi.Tempo = MyIngAll.UltimoInizio(index)
        Else
            MyAzi.Tempo = Tempo
        End If
        If MyAzi.Allarme = cIngresso.TIPO_ALLARME.Errore_Com Then
            MyAzi.Valore = MyIngAll.ErrNum
            MyAzi.Descrizione = MyIngAll.ErrDescr
        ElseIf MyAzi.Allarme <> cIngresso.TIPO_ALLARME.Errore_Com Then
            If Tipo = "Rip" Then
                MyAzi.Valore = MyIngAll.UltimoValore(index)
            Else
                If MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.ANALOGICO Or _
                             MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.TOTALIZZATORE Or _
                             MyIngAll.TipoIngresso = cIngresso.TIPO_INGRESSO.FORMULA Then
                    MyAzi.Valore = MyIngAll.AnalogValue
                Else
                    MyAzi.Valore = MyIngAll.DigitalValue
                End If
            End If
            MyAzi.Descrizione = ""
        End If
        EventoAzione(MyAzi)
    End Sub
    ''' <summary>
    ''' Criticality entries, looked up by each slot's Criticita code, decide who may accept, whether
    ''' a note is asked for, what is sent on acceptance and how repetitions run. The output list
    ''' decides whether relay actions may act. Both lists are filled at the end of CaricaDati.
    ''' </summary>
    Private mListaCriticita As New cListaCriticita
    Private mListaUscite As New cConfUscite

    ''' <summary>
    ''' Tells the caller, before acceptance, which case applies: TN_NOACC when the user's level is
    ''' too low, TN_NOTA when the slot's criticality asks for a note, and TN_NONOTA otherwise. An
    ''' unknown input, or an alarm type not configured on any slot, gives TN_NONOTA. Errore_Com maps
    ''' to slot 4; other types map to the first of slots 0 to 3 with that type, so if slots 0 and 2
    ''' are both HI, slot 0 decides.
    ''' </summary>
    Public Function ControllaNotaAcc(ByVal IDIng As String, ByVal All As String, ByVal iUtente As cUtente) As ConfigurazioneCanali.VariabiliGlobali.TIPO_NOTA
        Dim myReturn As ConfigurazioneCanali.VariabiliGlobali.TIPO_NOTA = ConfigurazioneCanali.VariabiliGlobali.TIPO_NOTA.TN_NONOTA
        If MyBase.Tipi.Contains(IDIng) Then
            Dim MyAll As cIngresso.TIPO_ALLARME = ConfigurazioneCanali.VariabiliGlobali.StringToAllarm(All)
            Dim MyInd As cIngAll = MyBase.Tipi(IDIng)
            If MyAll = cIngresso.TIPO_ALLARME.Errore_Com Then
                If Not ControllaSeAccettare(MyInd, 4, iUtente) Then myReturn = ConfigurazioneCanali.VariabiliGlobali.TIPO_NOTA.TN_NOACC : Return myReturn
                If ControllaSeChiedereNota(MyInd, 4) Then
                    myReturn = ConfigurazioneCanali.VariabiliGlobali.TIPO_NOTA.TN_NOTA
                Else
                    myReturn = ConfigurazioneCanali.VariabiliGlobali.TIPO_NOTA.TN_NONOTA
                End If
            Else
                For i As Integer = 0 To 3
                    If MyInd.Allarme(i) = MyAll Then
                        If Not ControllaSeAccettare(MyInd, i, iUtente) Then myReturn = ConfigurazioneCanali.VariabiliGlobali.TIPO_NOTA.TN_NOACC : Exit For
                        If ControllaSeChiedereNota(MyInd, i) Then
                            myReturn = ConfigurazioneCanali.VariabiliGlobali.TIPO_NOTA.TN_NOTA
                        Else
                            myReturn = ConfigurazioneCanali.VariabiliGlobali.TIPO_NOTA.TN_NONOTA
                        End If
                        Exit For
                    End If
                Next
            End If
        End If
        Return myReturn
    End Function
    ''' <summary>
    ''' When no criticality entry is found, no note is requested.
    ''' </summary>
    Private Function ControllaSeChiedereNota(ByVal MyIngAll As cIngAll, ByVal index As Integer) As Boolean
        Dim myReturn As Boolean = False
        Dim myCriticita As Criticita = mListaCriticita.GetByID(MyIngAll.Criticita(index))
        If Not myCriticita Is Nothing Then
            myReturn = myCriticita.RichiediNotaAcc
        End If
        Return myReturn
    End Function
    ''' <summary>
    ''' Accepts one alarm occurrence, identified by input, type text and record number NumAll. If
    ''' the number matches the slot's current IDAll and the slot is not yet silenced, a still-active
    ''' alarm gets its acceptance date and an ended one goes to history. Extra notices are then
    ''' sent, and the slot is marked Tacitato and Tacita. A number that matches no current
    ''' occurrence is closed in history directly. Level checks run before any change and set
    ''' mExMessage to mNoLivello on refusal.
    ''' </summary>
    Public Function AccettaAllarme(ByVal IDIng As String, ByVal Tempo As Date, ByVal All As String, ByVal NumAll As Integer, ByVal iUtente As cUtente, ByVal Nota As String) As Boolean
        Dim myreturn As Boolean
        Dim Found As Boolean = False
        myreturn = True
        If MyBase.Tipi.Contains(IDIng) Then
            Dim MyAll As cIngresso.TIPO_ALLARME = ConfigurazioneCanali.VariabiliGlobali.StringToAllarm(All)
            Dim MyInd As cIngAll = MyBase.Tipi(IDIng)
            If MyAll = cIngresso.TIPO_ALLARME.Errore_Com Then
                ' For Errore_Com the level is checked on slot 4 before the mutex is taken.
                If Not ControllaSeAccettare(MyInd, 4, iUtente) Then myreturn = False : mExMessage = mNoLivello : Return myreturn
                Try
                    mMutTac.WaitOne()
                    ' A Return inside this Try still passes through Finally, so mMutTac is
                    ' released on every exit.
                    If MyInd.IDAll(4) = NumAll Then
                        If MyInd.Tacita(4) Then Return True
                        If MyInd(4) Then
                            myreturn = AggiornaAllarme(NumAll, Tempo, False, iUtente.ID, Nota)
                            EventoListaAttivi()
                            'acc
                        Else
                            myreturn = FinisciAllarme(NumAll, Tempo, iUtente.ID, Nota)
                            EventoListaAttivi()
                        End If
                        VerificaInvioAccettazione(MyInd, Tempo, 4, False)
                        MyInd.Tacitato(4) = True
                        MyInd.Tacita(4) = True
                    Else
                        myreturn = FinisciAllarme(NumAll, Tempo, iUtente.ID, Nota)
                        EventoListaAttivi()
                    End If
                Catch ex As Exception
                    mExMessage = ex.Message
                    mStackTrace = ex.StackTrace
                    myreturn = False
                Finally
                    mMutTac.ReleaseMutex()
                End Try
            Else
                ' myIndex keeps the last slot with this type, for the level check used when no
                ' slot holds this number. Each slot takes and releases mMutTac separately, so the
                ' acceptance of another alarm can interleave between slots.
                Dim myIndex As Integer = -1
                For i As Integer = 0 To 3
                    Try
                        mMutTac.WaitOne()
                        If MyInd.Allarme(i) = MyAll Then myIndex = i
                        If MyInd.Allarme(i) = MyAll And MyInd.IDAll(i) = NumAll Then
                            Found = True
                            If Not ControllaSeAccettare(MyInd, i, iUtente) Then myreturn = False : mExMessage = mNoLivello : Return myreturn
                            ' An occurrence that is already silenced is left unchanged but still
                            ' counts as found, so nothing is written and True is returned.
                            If Not MyInd.Tacita(i) Then
                                'allarme non accettato: tacitiamolo, e facciamo finire l'allarme 
                                'se è rientrato nel salvaallarmi e storico 
                                If MyInd(i) Then
                                    myreturn = AggiornaAllarme(NumAll, Tempo, False, iUtente.ID, Nota)
                                    EventoListaAttivi()
                                    'acc
                                Else
                                    myreturn = FinisciAllarme(NumAll, Tempo, iUtente.ID, Nota)
                                    EventoListaAttivi()
                                End If
                                VerificaInvioAccettazione(MyInd, Tempo, i, False)
                                MyInd.Tacitato(i) = True
                                MyInd.Tacita(i) = True
                            End If
                            Exit For
                        End If
                    Catch ex As Exception
                        mExMessage = ex.Message
                        mStackTrace = ex.StackTrace
                        myreturn = False
                        Return myreturn
                    Finally
                        mMutTac.ReleaseMutex()
                    End Try
                Next
                ' No slot holds this number, as happens for an older occurrence. The record is
                ' closed in history, with a level check against a slot of the same type when there
                ' is one, and without any level check otherwise.
                If Not Found Then
                    If myIndex >= 0 Then
                        If Not ControllaSeAccettare(MyInd, myIndex, iUtente) Then myreturn = False : mExMessage = mNoLivello : Return myreturn
                        myreturn = FinisciAllarme(NumAll, Tempo, iUtente.ID, Nota)
                        EventoListaAttivi()
                    Else
                        'All doesn't exist
                        myreturn = FinisciAllarme(NumAll, Tempo, iUtente.ID, Nota)
                        EventoListaAttivi()
                    End If
                End If
            End If
        End If
        Return myreturn
    End Function
    ''' <summary>
    ''' Sends the acceptance notice that the criticality asks for. EXTRA and EXTRA_AUDIO send Acc,
    ''' which NotificaAzioni turns into actions only for ALLARME activities. TUTTI sends Acc &amp;
    ''' Fine only when the alarm is already over or Obs is True; AccettaAllarme passes False, so a
    ''' still-active alarm gets nothing here.
    ''' </summary>
    Private Sub VerificaInvioAccettazione(ByVal MyIngAll As cIngAll, ByVal Tempo As Date, ByVal index As Integer, ByVal Obs As Boolean)
        Dim CriticitaObj As Criticita = mListaCriticita.GetByID(MyIngAll.Criticita(index))
        If Not CriticitaObj Is Nothing Then
            Select Case CriticitaObj.Invio
                Case Criticita.INVIOAGGIUNTIVO.EXTRA, Criticita.INVIOAGGIUNTIVO.EXTRA_AUDIO
                    NotificaAzioni(MyIngAll, Tempo, index, "Acc")
                Case Criticita.INVIOAGGIUNTIVO.TUTTI 'ora quando tacito se rientrato invio BN
                    If Not MyIngAll(index) Or Obs Then
                        NotificaAzioni(MyIngAll, Tempo, index, "Acc & Fine")
                    End If
                Case Else
                    'resta com'è
                    'quindi nel caso di spegnimento allarme mi muovo verso 
                    'operazioni di rientro, e questa e' gestita internamente
            End Select
        End If
    End Sub
    ''' <summary>
    ''' User ID 0 bypasses the level check. A SUPERVISOR criticality accepts only LU_SUPERVISORE,
    ''' TUTTI refuses only LU_OPERATORE, and any other setting, or a missing criticality, allows
    ''' everyone.
    ''' </summary>
    Private Function ControllaSeAccettare(ByVal MyIngAll As cIngAll, ByVal index As Integer, ByVal iUtente As cUtente) As Boolean
        Dim myreturn As Boolean = True
        If iUtente.ID = 0 Then
            'Forma automatica
        Else
            Dim CriticitaObj As Criticita = mListaCriticita.GetByID(MyIngAll.Criticita(index))
            If Not CriticitaObj Is Nothing Then
                Select Case CriticitaObj.Accetta
                    Case Criticita.ACCETTADA.SUPERVISOR
                        If iUtente.Livello = GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_SUPERVISORE Then
                            'ok va bene
                        Else
                            myreturn = False
                        End If
                    Case Criticita.ACCETTADA.TUTTI
                        If iUtente.Livello = GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_OPERATORE Then
                            myreturn = False
                        End If
                    Case Else
                        'ok
                End Select
            End If

        End If
        Return myreturn
    End Function
    ''' <summary>
    ''' Notifies subscribers through CambiataAttivi and pollers through the read-and-clear flag. The
    ''' event is raised before the flag is set.
    ''' </summary>
    Private Sub EventoListaAttivi()
        RaiseEvent CambiataAttivi()
        mMutAtt.WaitOne()
        mCambiataListaAttivi = True
        mMutAtt.ReleaseMutex()
    End Sub
    ''' <summary>
    ''' Appends under mMutQue and caps the queue: when a new action makes 99 entries, the oldest is
    ''' dropped, so at most 98 wait for CodaAzioni. An exception is recorded but not passed on, so
    ''' MiaAzione sees no failure.
    ''' </summary>
    Private Sub EventoAzione(ByRef MyAz As cEventoAzione)
        Try
            mMutQue.WaitOne()
            mCodaAzioni.Enqueue(MyAz)
            If mCodaAzioni.Count > 98 Then
                mCodaAzioni.Dequeue()
            End If
        Catch ex As Exception
            mExMessage = ex.Message
            mStackTrace = ex.StackTrace
        Finally
            mMutQue.ReleaseMutex()
        End Try
    End Sub
    Dim mThread As Threading.Thread
    ''' <summary>
    ''' Starts the worker loop on a new thread and keeps it in mThread for FinisciThread.
    ''' </summary>
    Public Sub IniziaThread()
        Me.mThread = New Threading.Thread(AddressOf Esegui)
        mThread.Start()
    End Sub
    ''' <summary>
    ''' Stops the worker with Thread.Abort. The resulting ThreadAbortException lands in the Catch of
    ''' Esegui, which records it and raises Errore before the thread ends.
    ''' </summary>
    Public Sub FinisciThread()
        Me.mThread.Abort()
    End Sub
    ''' <summary>
    ''' Worker loop: one ControlIngAll pass, then a 100 ms pause, with no exit condition of its own.
    ''' A pass that returns False only raises Errore, and the loop goes on. The loop stops when an
    ''' exception reaches its Catch, such as the abort from FinisciThread.
    ''' </summary>
    Private Sub Esegui()
        Try
            Do
                If Not ControlIngAll() Then
                    RaiseEvent Errore(mExMessage)
                End If
                ' The pause sets how often delays and repetitions are checked, so an activation
                ' can lag by up to one pause plus the time of a pass.
                Threading.Thread.Sleep(100)
            Loop
        Catch ex As Exception
            mExMessage = ex.Message
            mStackTrace = ex.StackTrace
            RaiseEvent Errore(mExMessage)
        End Try
    End Sub
    Private mIDAz As Integer
    Private mDbAz As cEventoAzione
    Private mTimeoutAllarmi As Integer = 0
    Public Function InsertAzione(ByRef MyAz As cEventoAzione, ByVal MyDate As Date) As Boolean
        Dim myReturn As Boolean = True
        Using iConn As New SqlConnection(MyBase.ConnectionString)
            Try
                iConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myReturn = False
                Exit Function
            End Try
            Try
                Dim iCommand As New SqlCommand("INSERT_AZIONI", iConn)
                Dim iParam As SqlParameter
                iCommand.CommandType = CommandType.StoredProcedure
                Dim Data As String = MyDate.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                iParam = iCommand.Parameters.Add("@Data", SqlDbType.VarChar, 20)
                iParam.Value = Data
                Data = MyAz.Tempo.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                iParam = iCommand.Parameters.Add("@DataAzione", SqlDbType.VarChar, 20)
                iParam.Value = Data
                iParam = iCommand.Parameters.Add("@Ingresso", SqlDbType.VarChar, 20)
                iParam.Value = MyAz.IDIng
                iParam = iCommand.Parameters.Add("@Allarme", SqlDbType.TinyInt)
                iParam.Value = MyAz.Allarme
                iParam = iCommand.Parameters.Add("@Azione", SqlDbType.TinyInt)
                iParam.Value = MyAz.Azione
                iParam = iCommand.Parameters.Add("@Uscita", SqlDbType.VarChar, 20)
                iParam.Value = MyAz.IDUscita
                iParam = iCommand.Parameters.Add("@Valore", SqlDbType.Real)
                iParam.Value = MyAz.Valore
                iParam = iCommand.Parameters.Add("@Descr", SqlDbType.VarChar, 100)
                iParam.Value = MyAz.Descrizione
                iParam = iCommand.Parameters.Add("@Tipo", SqlDbType.VarChar, 50)
                iParam.Value = MyAz.Tipo

                iCommand.ExecuteNonQuery()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myReturn = False
            End Try
        End Using
        Return myReturn
    End Function
    ''' <summary>
    ''' Sets the date of the Azioni row with this ID through UPDATE_AZIONE.
    ''' </summary>
    Public Function AggiornaAzione(ByVal ID As Integer, ByVal MyDate As Date) As Boolean
        Dim myReturn As Boolean = True
        Using iConn As New SqlConnection(MyBase.ConnectionString)
            Try
                iConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myReturn = False
                Exit Function
            End Try
            Try
                Dim iCommand As New SqlCommand("UPDATE_AZIONE", iConn)
                Dim iParam As SqlParameter
                iCommand.CommandType = CommandType.StoredProcedure
                Dim Data As String = MyDate.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                iParam = iCommand.Parameters.Add("@Data", SqlDbType.VarChar, 20)
                iParam.Value = Data
                iParam = iCommand.Parameters.Add("@ID", SqlDbType.Int)
                iParam.Value = ID
                iCommand.ExecuteNonQuery()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myReturn = False
            End Try
        End Using
        Return myReturn
    End Function
    ''' <summary>
    ''' Deletes the Azioni row with this ID. A missing ID deletes nothing and still returns True.
    ''' </summary>
    Public Function CancellaAzione(ByVal ID As Integer) As Boolean
        Dim MyReturn As Boolean = True
        Using MyConn As New SqlConnection(MyBase.ConnectionString)
            Try
                MyConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                MyReturn = False
                Exit Function
            End Try
            Try
                Dim DeleteString As String = ""
                DeleteString = "delete from Azioni where AZ_ID=@ID"
                Dim MyCommand As New SqlCommand(DeleteString, MyConn)
                MyCommand.Parameters.Add("@ID", SqlDbType.Int).Value = ID

                MyCommand.ExecuteNonQuery()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                MyReturn = False
            End Try
        End Using
        Return MyReturn
    End Function
    ''' <summary>
    ''' Loads the earliest Azioni row whose AZ_Tempo is before now into mIDAz and mDbAz, which are
    ''' read back through IDAzione and AzioneDb. It returns -1 on failure, 1 when no row is due, and
    ''' 0 when a row was loaded; only the first row of the sorted result is taken. The cutoff is the
    ''' current time in the same yyyy-dd-MM text pattern used when writing.
    ''' </summary>
    Public Function ControllaAzioni() As Integer
        Dim MyReturn As Integer = 0
        Dim MyTime As String
        Using MyConn As New SqlConnection(MyBase.ConnectionString)
            Try
                MyConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                MyReturn = -1
                Return MyReturn
            End Try
            Try
                Dim MyAdapter As SqlDataAdapter
                Dim MyDS As DataSet
                Dim SqlClientiConnessi As String
                Dim MyTimeDate As Date
                MyTimeDate = Now
                MyTime = MyTimeDate.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")

                MyDS = New DataSet
                SqlClientiConnessi = "SELECT * FROM Azioni where AZ_Tempo<@Tempo order by AZ_Tempo"

                Dim MyAzi As New cEventoAzione

                MyAdapter = New SqlDataAdapter(SqlClientiConnessi, MyConn)
                MyAdapter.SelectCommand.Parameters.Add("@Tempo", SqlDbType.VarChar, 20).Value = MyTime
                MyAdapter.Fill(MyDS, "Azioni")
                If MyDS.Tables("Azioni").Rows.Count = 0 Then
                    MyReturn = 1
                End If
                Dim MyRow As DataRow
                For Each MyRow In MyDS.Tables("Azioni").Rows
                    With MyAzi
                        ' AzioneDb receives a new cEventoAzione on each call that finds a row.
                        mIDAz = CInt(MyRow.Item("AZ_ID"))
                        .IDIng = MyRow.Item("AZ_Ing").ToString.Trim
                        .Allarme = CInt(MyRow.Item("AZ_All"))
                        .Azione = CInt(MyRow.Item("AZ_Azione"))
                        .IDUscita = MyRow.Item("AZ_Uscita").ToString
                        .Valore = CSng(MyRow.Item("AZ_Valore"))
                        .Descrizione = MyRow.Item("AZ_Descr").ToString.Trim
                        .Tempo = CDate(MyRow.Item("AZ_TempoAzione"))
                        .Tipo = MyRow.Item("AZ_Tipo").ToString.Trim
                    End With
                    mDbAz = MyAzi
                    Exit For
                Next
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                MyReturn = -1
            End Try
        End Using
        Return MyReturn
    End Function


#Region "Stato allarmi"
    ''' <summary>
    ''' True when any of the five slots is active, including the communication-error slot 4. An
    ''' unknown ID gives False.
    ''' </summary>
    Public Function IsAllarm(ByVal iId As String) As Boolean
        Dim myreturn As Boolean = False
        If MyBase.Tipi.Contains(iId) Then
            Dim MyIng As cIngAll = MyBase.Tipi(iId)
            For i As Integer = 0 To 4
                If MyIng(i) Then
                    Return True
                End If
            Next
        End If
        Return myreturn
    End Function
    ''' <summary>
    ''' True if any input has an active slot. An exception while enumerating the collection is
    ''' swallowed and gives False.
    ''' </summary>
    Public Function IsGeneralAllarm() As Boolean
        Dim myreturn As Boolean = False
        Try
            For Each MyIng As cIngAll In MyBase.Tipi.Values
                If Me.IsAllarm(MyIng.ID) Then Return True
            Next
        Catch ex As Exception

        End Try
        Return myreturn
    End Function
    ''' <summary>
    ''' Sends a byte state for one input ID to UPDATE_RIEPILOGOINGRESSI.
    ''' </summary>
    Private Function AggiornaActValue(ByVal ID As String, ByVal Val As Byte) As Boolean
        Dim myReturn As Boolean = True
        Using iConn As New SqlConnection(MyBase.ConnectionString)
            Try
                iConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myReturn = False
                Exit Function
            End Try
            Try
                Dim iCommand As New SqlCommand("UPDATE_RIEPILOGOINGRESSI", iConn)
                Dim iParam As SqlParameter
                iCommand.CommandType = CommandType.StoredProcedure

                iParam = iCommand.Parameters.Add("@ID", SqlDbType.VarChar, 20)
                iParam.Value = ID
                iParam = iCommand.Parameters.Add("@Allarme", SqlDbType.TinyInt)
                iParam.Value = Val
                iCommand.ExecuteNonQuery()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myReturn = False
            End Try
        End Using
        Return myReturn
    End Function
#End Region

#Region "Ritardi allarme"
    ''' <summary>
    ''' Stores a started delay timer in TempAllarmi through INSERT_TEMPALLARMI, under the input ID
    ''' and slot index that CaricaRitardi reads back.
    ''' </summary>
    Public Function IniziaConteggioRitardo(ByVal Ing As String, ByVal Index As Integer, ByVal MyDate As Date) As Boolean
        Dim myReturn As Boolean = True
        Using iConn As New SqlConnection(MyBase.ConnectionString)
            Try
                iConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myReturn = False
                Exit Function
            End Try
            Try
                Dim iCommand As New SqlCommand("INSERT_TEMPALLARMI", iConn)
                Dim iParam As SqlParameter
                iCommand.CommandType = CommandType.StoredProcedure
                Dim Data As String = MyDate.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                iParam = iCommand.Parameters.Add("@Inizio", SqlDbType.VarChar, 20)
                iParam.Value = Data
                iParam = iCommand.Parameters.Add("@Index", SqlDbType.Int)
                iParam.Value = Index
                iParam = iCommand.Parameters.Add("@Ingresso", SqlDbType.VarChar, 20)
                iParam.Value = Ing
                iCommand.ExecuteNonQuery()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myReturn = False
            End Try
        End Using
        Return myReturn
    End Function
    ''' <summary>
    ''' Removes the stored timer for one input and slot. It runs when a delay fires, when the
    ''' condition clears and when CaricaRitardi finds a stale row. Deleting a row that is not there
    ''' affects no rows and returns True.
    ''' </summary>
    Public Function CancellaRitardo(ByVal Ing As String, ByVal Index As Integer) As Boolean
        Dim myreturn As Boolean = True
        Using MyConn As New SqlConnection(MyBase.ConnectionString)
            Try
                MyConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myreturn = False
                Exit Function
            End Try
            Try
                Dim CommandString As String
                CommandString = "delete from TempAllarmi where TA_IDIng=@Ing and TA_All=@All"
                Dim MyCommand As New SqlCommand(CommandString, MyConn)
                MyCommand.Parameters.Add("@Ing", SqlDbType.VarChar).Value = Ing
                MyCommand.Parameters.Add("@All", SqlDbType.Int).Value = Index

                MyCommand.ExecuteNonQuery()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myreturn = False
            End Try
        End Using
        Return myreturn
    End Function
#End Region
#Region "Ripetizioni allarme"
    ''' <summary>
    ''' Checks repetitions for slot 4 in every case, and for slots 0 to 3 only when an alarm type is
    ''' configured. All results are combined with And.
    ''' </summary>
    Public Function ControllaRipetizioni(ByRef MyIngAll As cIngAll) As Boolean
        Dim myreturn As Boolean = True
        'errore com come allarme indep!
        myreturn = ControllaRipetizioniAllarme(MyIngAll, 4)
        For index As Integer = 0 To 3
            If MyIngAll.Allarme(index) <> cIngresso.TIPO_ALLARME.NONE Then
                myreturn = myreturn And ControllaRipetizioniAllarme(MyIngAll, index)
            End If
        Next
        Return myreturn
    End Function
    ''' <summary>
    ''' Repeats notifications for a slot that is active or not yet silenced, when its criticality
    ''' asks for it with a positive MinRipeti interval in minutes. SEMPRE always repeats;
    ''' ALLARMESENZATACITA repeats only while active and not silenced; TACITATIINALLARME while not
    ''' silenced; ALLARMATIINALLARME while active. A repeat is due once UltimoInvio plus MinRipeti
    ''' has passed: with 10:00 and 15, a pass at 10:15:00.1 sends Rip, sets UltimoInvio to that
    ''' moment and stores it, so the next repeat falls near 10:30.
    ''' </summary>
    Public Function ControllaRipetizioniAllarme(ByRef MyIngAll As cIngAll, ByVal index As Integer) As Boolean
        Dim myNotifica As Boolean = False
        Dim myreturn As Boolean = True
        Dim Criticita As Criticita = mListaCriticita.GetByID(MyIngAll.Criticita(index))
        If Not Criticita Is Nothing AndAlso (MyIngAll(index) Or Not MyIngAll.Tacitato(index)) AndAlso Criticita.TipoRipeti <> ConfigurazioneCanali.Criticita.RIPETIINVIO.NONRIPETERE AndAlso Criticita.MinRipeti > 0 Then
            'casi possibili di ripetizione:
            'Niente ripetizione
            'Sempre
            '=allarme senza tacita:                        SSTT
            '=allarme in STATO DI ALLARME E NON TACITATO: SAST
            '=tacitati in stato di allarme:               SALT
            '=allarmi in stato di allarme:                SSSA

            Select Case Criticita.TipoRipeti
                Case ConfigurazioneCanali.Criticita.RIPETIINVIO.SEMPRE
                    myNotifica = True
                Case ConfigurazioneCanali.Criticita.RIPETIINVIO.ALLARMESENZATACITA
                    If MyIngAll(index) And Not MyIngAll.Tacitato(index) Then myNotifica = True
                Case ConfigurazioneCanali.Criticita.RIPETIINVIO.TACITATIINALLARME
                    If Not MyIngAll.Tacitato(index) Then myNotifica = True
                Case ConfigurazioneCanali.Criticita.RIPETIINVIO.ALLARMATIINALLARME
                    If MyIngAll(index) Then myNotifica = True
            End Select
            If myNotifica Then
                Dim mydate As Date = MyIngAll.UltimoInvio(index)
                If mydate.AddMinutes(Criticita.MinRipeti) <= Now Then
                    ' The time passed in is the scheduled repeat, but MiaAzione stamps Rip actions
                    ' with UltimoInizio, so this time does not reach the queued action. The Tacita
                    ' skip in NotificaAzioni applies only to Inizio, so repeats go out for
                    ' silenced slots whenever the mode allows.
                    myreturn = NotificaAzioni(MyIngAll, MyIngAll.UltimoInvio(index).AddMinutes(Criticita.MinRipeti), index, "Rip")
                    MyIngAll.UltimoInvio(index) = Now
                    myreturn = myreturn And InserisciRipetizione(MyIngAll.ID, index, MyIngAll.UltimoInvio(index), MyIngAll.UltimoInizio(index), MyIngAll.UltimoValore(index))
                End If
            End If
        End If
        Return myreturn
    End Function
    ''' <summary>
    ''' The old RipetizioneAllarmi row for the input and slot is deleted and the new one inserted in
    ''' one transaction. If either step fails, both are rolled back and the previous row stays.
    ''' CaricaRipetizioni reads these rows back at start-up.
    ''' </summary>
    Public Function InserisciRipetizione(ByVal Ing As String, ByVal index As Integer, ByVal MyDate As Date, ByVal MyTempo As Date, ByVal MyValore As Single) As Boolean
        Dim myReturn As Boolean = True
        Using iConn As New SqlConnection(MyBase.ConnectionString)
            Try
                iConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myReturn = False
                Exit Function
            End Try
            ' The transaction begins only after Open succeeds. Each command on this connection
            ' must have myTran assigned, or ADO.NET refuses to run it while the transaction is
            ' pending.
            Dim myTran As SqlTransaction = iConn.BeginTransaction
            Try
                Dim myc As SqlCommand = New SqlCommand("delete from RipetizioneAllarmi where (RA_Ingresso=@Ing and RA_Allarme=@All)", iConn)
                myc.Parameters.Add("@Ing", SqlDbType.VarChar).Value = Ing
                myc.Parameters.Add("@All", SqlDbType.Int).Value = index
                myc.Transaction = myTran
                myc.ExecuteNonQuery()
                Dim iCommand As New SqlCommand("INSERT_RIPETIZIONEALLARMI", iConn)
                Dim iParam As SqlParameter
                iCommand.CommandType = CommandType.StoredProcedure
                iCommand.Transaction = myTran
                Dim Data As String = MyDate.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                iParam = iCommand.Parameters.Add("@UltimoInvio", SqlDbType.VarChar, 20)
                iParam.Value = Data
                Data = MyTempo.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                iParam = iCommand.Parameters.Add("@Tempo", SqlDbType.VarChar, 20)
                iParam.Value = Data
                iParam = iCommand.Parameters.Add("@Allarme", SqlDbType.Int)
                iParam.Value = index
                iParam = iCommand.Parameters.Add("@Ingresso", SqlDbType.VarChar, 20)
                iParam.Value = Ing
                iParam = iCommand.Parameters.Add("@Valore", SqlDbType.Real)
                iParam.Value = MyValore

                iCommand.ExecuteNonQuery()
                myTran.Commit()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myTran.Rollback()
                myReturn = False

            End Try
        End Using
        Return myReturn
    End Function
    ''' <summary>
    ''' Deletes the repetition row for one input and slot. CaricaRipetizioni uses it for rows whose
    ''' input is unknown or disabled.
    ''' </summary>
    Public Function CancellaRipetizione(ByVal Ing As String, ByVal Index As Integer) As Boolean
        Dim myreturn As Boolean = True
        Using MyConn As New SqlConnection(MyBase.ConnectionString)
            Try
                MyConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myreturn = False
                Exit Function
            End Try
            Try
                Dim CommandString As String
                CommandString = "delete from RipetizioneAllarmi where RA_Ingresso=@Ing and RA_Allarme=@All"
                Dim MyCommand As New SqlCommand(CommandString, MyConn)
                MyCommand.Parameters.Add("@Ing", SqlDbType.VarChar).Value = Ing
                MyCommand.Parameters.Add("@All", SqlDbType.Int).Value = Index

                MyCommand.ExecuteNonQuery()
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myreturn = False
            End Try
        End Using
        Return myreturn
    End Function
#End Region
    ''' <summary>
    ''' Replaces the refusal message with the entry NoLivello from the cGestioneAllarmi section,
    ''' passing the current text as the second argument.
    ''' </summary>
    Public Sub UpdateLanguage(Lang As cLanguage) Implements ILanguage.UpdateLanguage
        If Lang.SetSection("cGestioneAllarmi") Then
            mNoLivello = Lang.CercaVoce("NoLivello", mNoLivello)
        End If
    End Sub
End Class
