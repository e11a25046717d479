Imports System.String

Imports Peldedor.Galvalia
Imports Peldedor.Calcara.Threading
Imports CALRAVEL.Nodes.Tasks

Namespace Nodes.Vars
    ''' <summary>
    ''' This is a value type: Var.Address returns a copy, so changing its properties leaves the
    ''' var's address as it was.
    ''' </summary>
    <Serializable()> Public Structure VarAddress
        Private _netConfig As Drivers.NetConfig
        Private _varConfig As VarConfig
        Private _nodeAddress As String
        Private _deviceModel As String
        Private _deviceAddress As String
        Private _id As String   'ID ottenuto dallo strumento oppure valori con semantica analoga (es. indirizzo ip, numero canale, ecc.). se nel device è un numerico viene convertito in stringa.
        Private _enumID As Short   'in sw in un device varia nel dominio 1..n. eventualmente usata solo in diagnostica.
        Private _fullAddress As String
        Private _fullFriendlyAddress As String

        Public Property NetConfig() As Drivers.NetConfig
            Get
                Return _netConfig
            End Get
            Set(ByVal value As Drivers.NetConfig)
                ' Stores what ObjectCopy returns, not the caller's instance. Every address-part
                ' setter recomputes the full addresses; the VarConfig and EnumID setters do not.
                _netConfig = CType(Peldedor.Adranon.Serialize.BinSerializerEx.ObjectCopy(value), Drivers.NetConfig)
                SetFullAddress()
            End Set
        End Property
        Public Property VarConfig() As VarConfig
            Get
                Return _varConfig
            End Get
            Set(ByVal value As VarConfig)
                _varConfig = CType(Peldedor.Adranon.Serialize.BinSerializerEx.ObjectCopy(value), VarConfig)
            End Set
        End Property
        Public ReadOnly Property NodeAddress() As String
            Get
                Return _nodeAddress
            End Get
        End Property
        Public Property DeviceModel() As String
            Get
                Return _deviceModel
            End Get
            Set(ByVal value As String)
                _deviceModel = value
                SetFullAddress()
            End Set
        End Property
        Public Property DeviceAddress() As String
            Get
                Return _deviceAddress
            End Get
            Set(ByVal value As String)
                _deviceAddress = value
                SetFullAddress()
            End Set
        End Property
        Public Property ID() As String
            Get
                Return _id
            End Get
            Set(ByVal value As String)
                _id = value
                SetFullAddress()
            End Set
        End Property
        Public Property EnumID() As Short
            Get
                Return _enumID
            End Get
            Set(ByVal value As Short)
                _enumID = value
            End Set
        End Property
        Public ReadOnly Property FullAddress() As String
            Get
                Return _fullAddress
            End Get
        End Property
        Public ReadOnly Property FullFriendlyAddress() As String
            Get
                Return _fullFriendlyAddress
            End Get
        End Property

        Private Sub SetFullAddress()
            ' Any failure, such as NetConfig still unset, falls back to addresses built from "0"
            ' parts. _nodeAddress is not reset here.
            Try
                _nodeAddress = Globals.Lang.NodeGetAddress(_netConfig)
                _fullAddress = Globals.Lang.VarGetFullAddress(_netConfig.Assembly.FileName, _netConfig.Port.Type, _netConfig.Port.Address, _deviceModel, _deviceAddress, _id)
                _fullFriendlyAddress = Globals.Lang.VarGetFullFriendlyAddress(_netConfig.Assembly.FileName, _netConfig.Port.Type, _netConfig.Port.Address, _deviceModel, _deviceAddress, _id)
            Catch ex As Exception
                _fullAddress = Globals.Lang.VarGetFullAddress("0", Drivers.PORT_TYPE.PT_NONE, "0", "0", "0", "0")
                _fullFriendlyAddress = Globals.Lang.VarGetFullFriendlyAddress("0", Drivers.PORT_TYPE.PT_NONE, "0", "0", "0", "0")
            End Try
        End Sub
    End Structure

    ''' <summary>
    ''' One instrument variable. It holds the last polled value and its timestamp, schedules the
    ''' next poll from the interval and the tolerance window, and reports stale values and polling
    ''' timeouts.
    ''' </summary>
    Public Class Var
        Implements Internal.iVarToDriver

#Region "private declarations"
        Private _name As String = Empty
        Private _parent As Devices.Device
        Private _address As VarAddress
        Private _protConfig As Drivers.ProtocolConfig
        Private _datalogger As Datalogger.Datalogger
        Private _value As Object
        Private _timeStamp As DateTime
        Private _nextTimeStamp As DateTime
        Private _polledValueIsOld As Boolean
        Private _forcePolledValueIsOld As Boolean
        ''' <summary>
        ''' With the default 10 s interval, this gives a 6 s window on either side of the expected
        ''' next value.
        ''' </summary>
        Private Const _defTolleranceIntervalPercent As Short = 60
        Private _tolleranceIntervalPercent As Short
        Private _tolleranceInterval As Double
        Private Const _def_Interval As Double = 10 'secs 'la costante serve anche alla prima lettura dopo l'inizializzazione
        Private _interval As Double
        Private _tmrPolling As New Peldedor.Calcara.Threading.Timers.TimerTimeout
        Private _tmrPollValueAcquired As New Peldedor.Calcara.Threading.Timers.TimerTimeout
        Private _pollTimeoutWasNotified As Boolean = False
        Private _readRequested As Boolean
        Private _valueIsValid As Boolean
        Private _ex As Exceptions.CALRAVELException = Nothing
        Private _valueOpeSupported As VAR_VALUE_SUPPORTED_OPE = VAR_VALUE_SUPPORTED_OPE.VVSO_READ
        Private _locked As Boolean
        Private _varMon As VAR_MON
        Private _oLock As New Peldedor.Calcara.Threading.ResourceLocks.OneManyResourceLock()

        ''' <summary>
        ''' These two work only when VarConfig.DataloggerSupported is set; otherwise _datalogger is
        ''' Nothing.
        ''' </summary>
        Private Property Internal_DLlastStartDateTimeReaded() As DateTime Implements Internal.iVarToDriver.DLlastStartDateTimeReaded
            Get
                Return _datalogger.lastStartDateTimeReaded
            End Get
            Set(ByVal value As DateTime)
                _datalogger.lastStartDateTimeReaded = value
            End Set
        End Property
        Private Property Internal_DLlastEEPROMReadedEx() As Integer Implements Internal.iVarToDriver.DLlastEEPROMReadedEx
            Get
                Return _datalogger.lastEEPROMREADED
            End Get
            Set(ByVal value As Integer)
                _datalogger.lastEEPROMREADED = value
            End Set
        End Property

        Protected Sub SetVarValueOpeSupported(ByVal ope As VAR_VALUE_SUPPORTED_OPE)
            _valueOpeSupported = ope
        End Sub
        Private Sub Internal_SetVarValueOpeSupported(ByVal ope As VAR_VALUE_SUPPORTED_OPE) Implements Internal.iVarToDriver.SetVarValueOpeSupported
            SetVarValueOpeSupported(ope)
        End Sub

        'in più o meno (con intervallo di tolleranza), in definitiva avviene che lo scostamento aumenta di poco, poichè l'intervallo attuale + la tolleranza, serve a "colmare" la differenza.
        'MI SA CHE è ANCHE PER QUSTO CHE CON UNA TOLLERANZA BASSA SI VEDE UN LIEVE SLITAMENTO IN AVANTI, in quanto sto aspettando positivamente il prossimo valore quindi... (ogni volta) .025 sec prima. questo comprorta che l'intevallo soggettivo tra valori è maggiore di ogni tando del valore del tempo intercorso tra ricezione e lo schedulatore dei comandi, e poi tra l'arrivo del valore e l'invio dello stesso allo strumento...
        '** in ogni caso, ho rifatto il calcolo dell'entrata in polling di un variabile in modo da compromettere il meno possibile la sua visione cioè cercando di non modificare l'interval (ne il next timestamp quindi), e se non è proprio possibile, ho cercato di fare in modo da aggiungere,spostare,togliere un intervallo al massimo possibile (che comporta cmq uno scossone, se modificato manualmente)
        'La lettura del valore impiega del tempo indefinito: dal tempo che la cwsdachost lo inserisce nella coda delle operazioni, fino al ritorno del valore:
        '   per cui se uno legge il tempo stampato sullo schermo, e non il tempo in cui è stata richiesta l'operazione, esso dovrebbe essere:
        '   min 1 o 2 mssecs (tempo richiesto per inserire, leggere, scrivere un valore in una stringa di comando (set)), side-effects compresi x ogni valore pollato nel device 
        Protected Sub SetVarValue(ByVal value As Object)
            ' Stores the value and clears any error and the forced-old flag. Only VM_CHANGED vars
            ' reschedule polling here. value must not be Nothing, because the trace calls
            ' value.ToString.
            Using _oLock.WaitToWrite
                _value = value
                _timeStamp = Now
                NetTrace.Tracer.Trace(t.CoreVar, TraceLevel.Info, _name + " Polled!")
                SetExceptionUnlocked(Nothing)
                _forcePolledValueIsOld = False
                Dim aInterval As Double
                If _varMon = VAR_MON.VM_CHANGED Then
                    ' This is the tolerance window around the expected time. Example: next at 10 s
                    ' with a 10 s interval and 60% gives 6 s, so arrivals from 4 s to 16 s count
                    ' as on time.
                    Dim nexTimeStampMinus As DateTime = _nextTimeStamp.AddSeconds(-_tolleranceInterval)
                    Dim nexTimeStampPlus As DateTime = _nextTimeStamp.AddSeconds(_tolleranceInterval)

                    'se il timeout è scattato allora:
                    ' 1. il vecchio nextTimeStamp viene impostato a thisTimeStamp (old.AdjustInterval) e viene azzerato l'intervallo(ed il timeout scatta)
                    ' 2. ne consegue che nextTimeStamp = old.thisTimestamp + next.interval
                    '    il prossimo intervallo, tenendo conto che thisTimestamp > old.nextTimestamp, viene diminuito della differenza tra thisTimestamp e old.nextTimestamp 
                    '    perchè updatingNextTimestamp coincide con next.thisTimestamp + next.interval (old.interval)
                    '    e thisTimestamp coincide con nextvalue.timestamp
                    ' 3. l'intervallo cambia a seconda del ciclo impiegato dal dirver per ritornare il valore! 
                    If _tmrPolling.Timeout Then
                        ' The next read is counted from the missed schedule rather than from now,
                        ' so later reads keep their phase unless AdjustedInterval moves it to now.
                        aInterval = AdjustedInterval(PollingSecsInterval, _nextTimeStamp, _timeStamp, _nextTimeStamp) 'dato che l'intervallo è a timeout giro la prossima lettura appena posso
                        _tmrPolling.Start(aInterval)
                        _tmrPollValueAcquired.Start(Var._def_Interval)
                    ElseIf (_timeStamp >= nexTimeStampMinus And _timeStamp <= nexTimeStampPlus) Then 'arrivato nel pre-intervallo di tolleranza
                        Dim lastTimeout As Double = _tmrPolling.MSecsRemaining
                        ' MSecsRemaining goes negative once overdue; clamping keeps the acquired
                        ' timer from being started with a negative value.
                        If (lastTimeout < 0) Then lastTimeout = 0
                        aInterval = AdjustedInterval(PollingSecsInterval, _nextTimeStamp, _timeStamp, _nextTimeStamp)
                        _tmrPolling.Start(aInterval)
                        _tmrPollValueAcquired.Start(lastTimeout)
                    Else ' All'arrivo del valore non è corretto intervenire!
                    End If
                End If

                ' aInterval stays 0 when no rescheduling happened.
                NetTrace.Tracer.Trace(t.CoreVar, TraceLevel.Info, _name + _
                    "Set Value ID:{0}, value:{1}, Time:{2}, interval:{3}", _
                    _address.ID, value.ToString, _timeStamp, aInterval)
            End Using
        End Sub
        Private Sub Internal_SetVarValue(ByVal value As Object) Implements Internal.iVarToDriver.SetVarValue
            SetVarValue(value)
        End Sub

        ''' <summary>
        ''' Returns the milliseconds from thisDate to lastDate + anInterval and moves nextDate
        ''' there. Example: with a 10 s interval and last at 0 s, an arrival at 3 s gives 7000 ms
        ''' and next at 10 s, while an arrival at 25 s gives -15000 ms. Only when the arrival is
        ''' more than three intervals past lastDate, e.g. 35 s, is nextDate set to thisDate. Callers
        ''' pass _nextTimeStamp as both lastDate and nextDate; lastDate is ByVal, so its old value
        ''' is used throughout.
        ''' </summary>
        Private Function AdjustedInterval(ByVal anInterval As Double, ByVal lastDate As DateTime, ByVal thisDate As DateTime, ByRef nextDate As DateTime) As Double
            Dim adjInterval As Double

            Dim aInterval As TimeSpan = lastDate.AddSeconds(anInterval).Subtract(thisDate)
            If aInterval.TotalSeconds < -(anInterval * 2) Then
                adjInterval = (anInterval / 1000)
                nextDate = thisDate
            Else
                adjInterval = aInterval.TotalMilliseconds
                nextDate = lastDate.AddSeconds(anInterval)
            End If

            Return adjInterval
        End Function
        Protected Sub EnqueueDataLoggerBlock(ByVal block As StruttureDati.Datalogger.DLBlock)
            ' Nothing is ignored. A var without datalogger support has no _datalogger to enqueue
            ' into.
            If (block Is Nothing) Then Exit Sub
            _datalogger.Blocks.Enqueue(block)
        End Sub
        Private Sub Internal_EnqueueDataLoggerBlock(ByVal block As StruttureDati.Datalogger.DLBlock) Implements Internal.iVarToDriver.EnqueueDataLoggerBlock
            EnqueueDataLoggerBlock(block)
        End Sub

#End Region

#Region "friend declarations"
        ''' <summary>
        ''' Called by Datalogger.DownloadInterval after it stores the new value, so
        ''' PollingSecsInterval already sees it while the datalogger is enabled. The timer interval
        ''' is set to that value times 1000.
        ''' </summary>
        Friend WriteOnly Property DataloggerDownloadInterval() As Double
            Set(ByVal value As Double)
                Dim mvalue As Double
                mvalue = (value * 1000)
                _tmrPolling.Interval = (PollingSecsInterval * 1000)
                _parent.VarChanged.Invoke(Me, VAR_CHANGED_REASON.VC_INTERVAL)
            End Set
        End Property
        Friend Property Locked() As Boolean
            Get
                Return _locked
            End Get
            Set(ByVal value As Boolean)
                _locked = value
            End Set
        End Property
#End Region

#Region "public declarations"
        Public Function Read(ByVal args As ArrayList) As Peldedor.Calcara.Threading.Tasks.TaskAsyncResult
            ' Each check tests a single flag bit, so a var can be readable, writable or both.
            If ((_valueOpeSupported And VAR_VALUE_SUPPORTED_OPE.VVSO_READ) <> VAR_VALUE_SUPPORTED_OPE.VVSO_READ) Then
                Throw New Exception("Var is not readable")
            End If
            Return _parent.ReadVar(Me, args)
        End Function
        Public Function Write(ByVal args As ArrayList) As Peldedor.Calcara.Threading.Tasks.TaskAsyncResult
            If ((_valueOpeSupported And VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE) <> VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE) Then
                Throw New Exception("Var is not writeable")
            End If
            Return _parent.WriteVar(Me, args)
        End Function
        Public ReadOnly Property Parent() As Devices.Device
            Get
                Return _parent
            End Get
        End Property
        Public ReadOnly Property Address() As VarAddress
            Get
                Return _address
            End Get
        End Property
        Public ReadOnly Property ProtocolConfig() As Drivers.ProtocolConfig
            Get
                Return _protConfig
            End Get
        End Property
        Public ReadOnly Property Datalogger() As Datalogger.Datalogger
            Get
                ' Throws when VarConfig disallows a datalogger; otherwise it is never Nothing,
                ' since the constructor creates it in that case.
                If _address.VarConfig.DataloggerSupported = False Then Throw New Exceptions.CALRAVELException(Exceptions.CALRAVEL_ERR.CALRAVEL_VAR_DATALOGGERNOTSUPPORTED, "Datalogger is not supported by the var object")
                Return _datalogger
            End Get
        End Property
        Public ReadOnly Property ValueSupportedOperation() As VAR_VALUE_SUPPORTED_OPE
            Get
                Return _valueOpeSupported
            End Get
        End Property
        Public ReadOnly Property Value() As Object
            Get
                Dim aValue As Object
                aValue = _value
                Return aValue
            End Get
        End Property
        Public ReadOnly Property ValueTimeStamp() As DateTime
            Get
                Dim timeStamp As DateTime
                timeStamp = _timeStamp
                Return timeStamp
            End Get
        End Property
        Public ReadOnly Property ValueIsValid() As Boolean
            Get
                Return _valueIsValid
            End Get
        End Property
        Private Function GetPolledValueIsOld() As Boolean

            ' VM_INT vars report only the stored flag. Other vars are old when forced or when the
            ' polling timer has expired.
            If _varMon = VAR_MON.VM_INT Then
                Return _polledValueIsOld
            End If

            'in after_abort diventa true e resta tale (valore inviato una sola volta all'app.) 
            If (_forcePolledValueIsOld = True) Then
                Return True
            Else
                Return _tmrPolling.Timeout
            End If

        End Function
        Public Property PolledValueIsOld() As Boolean
            Get
                Return GetPolledValueIsOld()
            End Get
            Set(ByVal value As Boolean)
                ' Sets both flags. The forced flag is cleared only by the next SetVarValue.
                Using _oLock.WaitToWrite
                    _polledValueIsOld = value
                    _forcePolledValueIsOld = value
                End Using
            End Set
        End Property
        Public ReadOnly Property PolledValueAcquired() As Boolean
            Get
                Dim ret As Boolean
                Dim val As Boolean
                Dim tempNextTimeStamp As DateTime
                ' Returns True once when the acquired timer expires, then disarms it and rearms
                ' the timeout notice. Otherwise it returns True once per stale spell, when the
                ' value is old and the tolerance past _nextTimeStamp has elapsed. The warning is
                ' traced only if no error is set.
                Using _oLock.WaitToWrite
                    val = _tmrPollValueAcquired.Timeout
                    If val Then
                        _tmrPollValueAcquired.Enabled = False
                        _pollTimeoutWasNotified = False
                    ElseIf Me.PolledValueIsOld Then
                        tempNextTimeStamp = _nextTimeStamp.AddSeconds(_tolleranceInterval)
                        If ((tempNextTimeStamp < Now()) AndAlso (_pollTimeoutWasNotified = False)) Then
                            If Me._ex Is Nothing Then
                                NetTrace.Tracer.Trace(t.CoreVar, TraceLevel.Warning, _name + " Polling Timeout!")
                            End If
                            _pollTimeoutWasNotified = True
                            val = True
                        End If
                    End If
                    ret = val
                End Using
        
            Return ret
            End Get
        End Property

        ''' <summary>
        ''' Set by TaskExecution while a poll task exists; setting VarMon to VM_NONE also clears it.
        ''' </summary>
        Public Property ReadRequested() As Boolean
            Get
                Return _readRequested
            End Get
            Friend Set(ByVal value As Boolean)
                _readRequested = value
            End Set
        End Property
        Public ReadOnly Property ValueInfo() As String
            Get
                Return Name + " = " & _value.ToString
            End Get
        End Property
        Public Property VarMon() As VAR_MON
            Get
                ' A locked var reports VM_NONE but keeps its mode, and the setter compares against
                ' the stored mode.
                If _locked = True Then Return VAR_MON.VM_NONE
                Return _varMon
            End Get
            Set(ByVal value As VAR_MON)
                ' VarChanged fires only on a real change.
                If _varMon <> value Then
                    _varMon = value
                    If (_varMon = VAR_MON.VM_NONE) Then
                        _readRequested = False
                    End If
                    _parent.VarChanged.Invoke(Me, VAR_CHANGED_REASON.VC_MONITOR)
                End If
            End Set
        End Property
        Public Property Interval() As Double
            Get
                Dim anInterval As Double
                Using _oLock.WaitToRead
                    anInterval = _interval
                End Using
                Return anInterval
            End Get
            Set(ByVal value As Double)
                Using _oLock.WaitToWrite
                    _interval = value
                    ' The tolerance follows the new interval at the current percent.
                    _tolleranceInterval = _interval * _tolleranceIntervalPercent / 100
                    ' Start(1) lets the polling timer expire almost at once, so the next value
                    ' takes the timeout branch of SetVarValue and reschedules from the new
                    ' interval.
                    _tmrPolling.Start(1) 'in questo modo viene impostata all'arrivo del prossimo valore,
                End Using
                ' Raised after the lock is released, so handlers can read locked properties
                ' without waiting on this writer.
                _parent.VarChanged.Invoke(Me, VAR_CHANGED_REASON.VC_INTERVAL)
            End Set
        End Property

        Private Function PollingSecsInterval() As Double
            ' While the datalogger is enabled, its download interval replaces Interval for
            ' scheduling; the tolerance window is still derived from Interval.
            If _address.VarConfig.DataloggerSupported AndAlso _datalogger.Enabled Then
                Return _datalogger.DownloadInterval
            End If

            Return _interval
        End Function
        Public Property TolleranceIntervalPercent() As Short
            Get
                Return _tolleranceIntervalPercent
            End Get
            Set(ByVal value As Short)
                Using _oLock.WaitToWrite
                    _tolleranceIntervalPercent = value
                    ' Example: a 10 s interval at 25% gives a 2.5 s window.
                    _tolleranceInterval = (_interval * value / 100)
                End Using
            End Set
        End Property
        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property
        Public Property Exception() As Exceptions.CALRAVELException
            Get
                Return _ex
            End Get
            Set(ByVal value As Exceptions.CALRAVELException)
                Using _oLock.WaitToWrite
                    ' A non-Nothing error restarts the acquired timer so watchers of
                    ' PolledValueAcquired hear of it; clearing the error leaves the timer alone.
                    ' ValueIsValid follows the error.
                    SetExceptionUnlocked(value)
                    If value IsNot Nothing Then
                        _tmrPollValueAcquired.Start(Var._def_Interval)
                    End If
                End Using
            End Set
        End Property
        ''' <summary>
        ''' The caller must hold the write lock.
        ''' </summary>
        Private Sub SetExceptionUnlocked(ByVal value As Exceptions.CALRAVELException)
            _ex = value
            _valueIsValid = (_ex Is Nothing)
        End Sub

#End Region

#Region "constructor"
        Friend Sub New(ByVal TheParent As Devices.Device, ByVal TheVarAddress As VarAddress)
            _parent = TheParent
            ' NetConfig goes first so the later setters can build the full address; each of them
            ' recomputes it.
            _address.NetConfig = TheVarAddress.NetConfig
            _address.VarConfig = TheVarAddress.VarConfig
            _address.DeviceModel = TheVarAddress.DeviceModel
            _address.DeviceAddress = TheVarAddress.DeviceAddress
            _address.ID = TheVarAddress.ID
            _address.EnumID = TheVarAddress.EnumID
            _protConfig = New Drivers.ProtocolConfig
            _value = 0

            _interval = _def_Interval
            _tolleranceIntervalPercent = _defTolleranceIntervalPercent
            _tolleranceInterval = _interval * _tolleranceIntervalPercent / 100
            ' The timer expires almost at once, so for VM_CHANGED vars the first value goes
            ' through the timeout branch of SetVarValue.
            _tmrPolling.Start(1)
            _timeStamp = Now()
            _nextTimeStamp = _timeStamp

            ' Built after the address is complete, because the datalogger keys its settings by
            ' FullAddress.
            If _address.VarConfig.DataloggerSupported Then
                _datalogger = New Datalogger.Datalogger(Me)
            End If
            ' Taken last, once the address is final.
            _name = _address.FullFriendlyAddress
        End Sub
#End Region

    End Class
End Namespace
