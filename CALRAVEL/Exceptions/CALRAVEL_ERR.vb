Imports Peldedor.Galvalia.NetTrace

Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Devices


Namespace Exceptions

#Region "Errori - Enumeratore"
    ''' <summary>
    ''' Error codes are consecutive, so ERR_LAST_ITEM becomes &amp;H800405FE. A code is a real error
    ''' when it lies strictly between ERR_FIRST_ITEM and ERR_LAST_ITEM. The names after
    ''' ERR_LAST_ITEM are other names of codes above.
    ''' </summary>
    Public Enum CALRAVEL_ERR As Long
        'Success
        ERR_SUCCESS = &H0&    'Errore non verificatosi
        'Errors
#If DEBUG Then
        ''' <summary>
        ''' Both builds use the same value. Hex literals without a suffix are Integer, so these
        ''' codes are negative once widened to Long.
        ''' </summary>
        ERR_FIRST_ITEM = &H800405E8    'Usato solo come marcatore
#Else
        ERR_FIRST_ITEM = &H800405E8    'Usato solo come marcatore
#End If
        ERR_DOTNET = &H800405E9    'Errore generato da .Net
        ERR_INTERNAL = &H800405EA    'Error interno poco specificato
        ERR_INVALID_FIELD_VAL = &H800405EB    'Valore non valido
        ERR_DEVICE_DISCONNECTED = &H800405EC    'Device non connesso
        ERR_DEVICE_NOT_READY = &H800405ED    'Device non pronta
        ERR_UNSUPPORTED_DEVICE = &H800405EE    'Device non supportata
        ERR_UNSUPPORTED_NODE = &H800405EF    'Node non supportata
        ERR_UNSUPPORTED_DRIVER = &H800405F0    'Driver non supportato
        ERR_UNSUPPORTED_VAR = &H800405F1    'Variabile non esistente o non raggiungibile
        ERR_DRIVER_CONNECTION = &H800405F2    'Errore di connessione del driver
        ERR_DRIVER_TIMEOUT = &H800405F3    'Timeout del driver
        ERR_DRIVER_RECEIVE = &H800405F4    'Errore durante la lettura di dati
        ERR_NETWORK = &H800405F5    'Errore durante la connessione alla rete
        ERR_SOCK_SEND_DATA          'Errore durante l'invio dei dati
        ERR_SOCK_SEND_DATA_ECHO     'Eco dei dati inviati errata
        ERR_SOCK_CONNECTION_BROKEN  'Connessione interrotta
        ERR_SOCK_READ_DATA          'Errore durante la lettura dei dati
        CALRAVEL_VAR_DATALOGGERNOTSUPPORTED 'Datalogger non supportato dalla variabile
        ERR_TASK_CANCELED           'Task annullato
        ERR_NOT_IMPLEMENTED         'Funzione non implementata
        ERR_NOT_FOUND               'Elemento non trovato
        ''' <summary>
        ''' Keep this last. New codes must go above it, or the range check breaks.
        ''' </summary>
        ERR_LAST_ITEM

        ERR_CODE = ERR_DOTNET
        ERR_COMM_CONNECTION_TIMEOUT = ERR_DRIVER_TIMEOUT
        ERR_COMM_DEATH_DEVICE = ERR_UNSUPPORTED_DEVICE
        ERR_COMM_DEATH_NODE = ERR_UNSUPPORTED_NODE
        ERR_COMM_DEATH_DRIVER = ERR_UNSUPPORTED_DRIVER
        ERR_COMM_DEATH_VAR = ERR_UNSUPPORTED_VAR
        ERR_COMM_INVALID_ARGUMENT = ERR_INVALID_FIELD_VAL
        ERR_COMM_DISCONNECTED = ERR_DEVICE_DISCONNECTED

    End Enum
#End Region

End Namespace
