Imports CALRAVEL.Globals

Imports Peldedor.Calcara.Threading
Imports Peldedor.Calcara.Threading.Tasks
Imports Peldedor.Calcara.Threading.ResourceLocks

Imports CALRAVEL.Exceptions
Imports Peldedor.Adranon.Serialize


Namespace Nodes.Drivers

''' <summary>
''' Driver di comunicazione Base implementata su Tasks.
''' <para>Tutte le Classi Driver devono derivare da Driver</para>
''' <para>Le operazioni di I/O vengono effettuate con i Tasks </para>
''' <para>Ottimizzato per lavorare in Multithreading con operazioni ASINCRONE.</para>
''' </summary>
Public MustInherit Class Driver
    Implements IDisposable


#Region " Members "
    ''' <summary>
    ''' Set only by Dispose, at the end of every call, so repeated calls skip the Terminate step.
    ''' </summary>
    Private _disposed As Boolean = False
    ''' <summary>
    ''' Set to True at the start of managed disposal, before Terminate runs.
    ''' </summary>
    Private _disposeRequested As Boolean = False

    Protected _parent As Node
    Protected _config As NetConfig
    ''' <summary>
    ''' Each driver gets its own instance. The property below returns it without taking _oLock.
    ''' </summary>
    Protected _defaultShortOperation As New ProtocolConfig
    Protected _defaultLongOperation As New ProtocolConfig

    Protected _errNumber As CALRAVEL_ERR
    Protected _errDescr As String

    Protected _netWorking As Boolean

    ''' <summary>
    ''' Stays Nothing until InitBase binds it. Any caller that reads d_NetRequest before Init has
    ''' run gets Nothing.
    ''' </summary>
    Private _d_NetRequest As d_NetRequest

    ''' <summary>
    ''' Guards _config, _netWorking, _errNumber and _errDescr. Getters take the shared read side and
    ''' setters take the write side. The two ProtocolConfig fields and the delegate are not read
    ''' under it.
    ''' </summary>
    Private _oLock As New OneManyResourceLock
#End Region

#Region " Props "

    ''' <summary>
    ''' Configurazione
    ''' </summary>
    Public ReadOnly Property Config() As NetConfig
        Get
            ' The lock covers only fetching the reference. It is released at End Using, so the
            ' caller then uses the NetConfig object with no lock held.
            Using _oLock.WaitToRead()
                Config = Me._config
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Parametri Operazioni a Breve periodo
    ''' </summary>
    Public ReadOnly Property DefaultShortOperation() As ProtocolConfig
        Get
            ' Read without _oLock, unlike Config and the error properties.
            Return _defaultShortOperation
        End Get
    End Property
    ''' <summary>
    ''' Parametri Operazioni a Lungo periodo
    ''' </summary>
    Public ReadOnly Property DefaultLongOperation() As ProtocolConfig
        Get
            Return _defaultLongOperation
        End Get
    End Property

    ''' <summary>
    ''' Rete Funzionante tutti i nodi OnLine
    ''' </summary>
    Public ReadOnly Property NetWorking() As Boolean
        Get
            Using _oLock.WaitToRead()
                ' Subclasses write the protected _netWorking field directly. This locked read
                ' orders against those writes only if the writer also takes _oLock.
                NetWorking = Me._netWorking
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Error Number
    ''' </summary>
    Public Property ErrorNumber() As CALRAVEL_ERR
        Get
            Using _oLock.WaitToRead()
                ErrorNumber = Me._errNumber
            End Using
        End Get
        Set(ByVal value As CALRAVEL_ERR)
            Using _oLock.WaitToWrite()
                Me._errNumber = value
            End Using
        End Set
    End Property
    ''' <summary>
    ''' Error Description
    ''' </summary>
    Public Property ErrorDescr() As String
        Get
            Using _oLock.WaitToRead()
                ErrorDescr = Me._errDescr
            End Using
        End Get
        Set(ByVal value As String)
            Using _oLock.WaitToWrite()
                Me._errDescr = value
            End Using
        End Set
    End Property
    ''' <summary>
    ''' Delegate per la Richiesta di I/O Asincrona
    ''' </summary>
    Friend ReadOnly Property d_NetRequest() As d_NetRequest
        Get
            ' Nothing until InitBase has run.
            Return _d_NetRequest
        End Get
    End Property
#End Region

#Region " Mets "

#Region " Mustinheriths "
    ''' <summary>
    ''' Apre la comunicazione con la periferica alla quale il Driver è assegnato (è il buco nero)
    ''' <para>Nel caso sia une Periferica Ipotetica questa non fà assolutamente nulla</para>
    ''' </summary>
    Public MustOverride Function Connect() As Boolean

    ''' <summary>
    ''' Chiude la comunicazione (anche se avviene da un task differente rispetto a quello in cui operano le NetRequest)
    ''' Il risultato di questa operazione sarà che il Driver risulterà fuori servizio.
    ''' <para>(disconnessione queued)</para>
    ''' </summary>
    ''' <remarks>Nelle implementazioni deve controllare che venga chiuso quando in stato Offline</remarks>
    Public MustOverride Sub Disconnect()

    ''' <summary>
    ''' Funzione di I/O asincrona (eseguita in un thread differente da quello chiamante).
    ''' </summary>
    ''' <param name="args">Puntatori accessibili oltre che alla trama da trasmettere e ricevere anche al Device per il quale è stata inoltrata la richiesta.
    ''' E' compito della funzione di NetRequest di aggiornare il Valore del Device e/o di dichiarare un errore al chiamante tramite args.OK
    ''' <para>Si consiglia inoltre di Gestire gli InfoMsgEventArgs per notificare al chiamante avanzamenti o errori nelle comunicazioni</para></param>
    ''' <remarks>
    ''' <para>Il chiamante può essere bloccato (speriamo per un brevissimo tempo???) in un WaitToReadWrite SharedResourceLock()</para>
    ''' </remarks>
    Protected MustOverride Sub NetRequest(ByVal args As TaskCommandEventArgs)


    ''' <summary>
    ''' Inizializza La Device Class all'interno del Nodo
    ''' <para>Da implementare (solitamente Usare InitBase + Specifiche)</para>
    ''' </summary>
    ''' <param name="TheParent">Nodo d'appartenenza</param>
    ''' <param name="TheNetConfig">Configurazione</param>
    ''' <remarks>
    ''' <para>Viene chiamato automaticamente dalla Class devant del Nodo, PER QUESTO MOTIVO Non deve andare da se stesso in connessione
    ''' se la periferica è in uno stato Offline, questo verrà fatto da un "altro" task, tramite la chiamata alla funzione Reconnect()</para>
    ''' </remarks>
    Public MustOverride Sub Init(ByVal TheParent As Node, ByVal TheNetConfig As NetConfig)

    ''' <summary>
    ''' Distrugge il Device all'interno del Nodo
    ''' <para>va da se... si occupa di try catch free e gestire la sola l'eventuale disconnessione e definizione dello stato offline (non usa prima il NetRequest)</para>
    ''' <para>Viene gestita con la Class base Protetta (non può essere chiamata dall'esterno)</para>
    ''' </summary>
    Protected MustOverride Sub Terminate()

#End Region

#End Region


#Region " Constructor "
    ''' <summary>
    ''' Does nothing. The driver has no parent, config or request delegate until Init calls
    ''' InitBase.
    ''' </summary>
    Public Sub New()

    End Sub
#End Region

#Region " Protected "

    ''' <summary>
    ''' Inizializzazioni Base
    ''' </summary>
    ''' <param name="TheParent">Nodo di appartenenza</param>
    ''' <param name="TheNetConfig">Configurazione del Nodo</param>
    Protected Sub InitBase(ByVal TheParent As Node, ByVal TheNetConfig As NetConfig)
        _parent = TheParent
        ' Config keeps what ObjectCopy returns, not the caller's TheNetConfig reference.
        Me._config = CType(BinSerializerEx.ObjectCopy(TheNetConfig), NetConfig)
        ' NetRequest is MustOverride, so this delegate always dispatches to the concrete driver's
        ' override.
        _d_NetRequest = AddressOf NetRequest
    End Sub

#End Region



#Region " Dispose "

    ''' <summary>
    ''' Cleans up the object.
    ''' </summary>
    ''' <remarks>
    ''' This function runs without parameters to provide a simple, clean interface. It calls Dispose 
    ''' with disposing=True and then tells the framework not to call the finalizer.
    ''' </remarks>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Call Dispose with TRUE to dispose managed and unmanaged resources.
        Me.Dispose(True)
        ' Use SuppressFinalize in case a subclass of this type implements a finalizer.
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Dispose of this object's resources.
    ''' </summary>
    ''' <param name="disposing">set to TRUE to release both managed and unmanaged resources.</param>
    ''' <remarks>
    ''' Terminates the driver and lets go of the parent node.
    ''' </remarks>
    Private Overloads Sub Dispose(ByVal disposing As Boolean)
        ' After the first call, only the flag assignment below runs.
        If Not Me._disposed Then
            If disposing Then ' it's in scope if called with TRUE
                Me._disposeRequested = True

                ' Any exception from Terminate is swallowed, so the parent is still released and
                ' the object is still marked disposed.
                Try
                    Me.Terminate()
                Catch ex As Exception

                End Try

                ' Drops the reference to the owning node so a disposed driver no longer keeps it
                ' reachable.
                Me._parent = Nothing
            End If
        End If
        ' Sits outside the disposing check, so any call marks the object disposed.
        Me._disposed = True ' do this so repeated calls to Dispose won't do anything
    End Sub

#End Region

End Class
End Namespace
