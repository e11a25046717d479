' Holds the data that goes with one command: a cEventoAzione, a TaskAsyncResult, a request kind
' from TIPO_RICHIESTA, a command number and a sender string. It has no logic of its own, so it
' does no checks. Fields left unset keep their .NET defaults: Richiesta is TR_SINCRO (value 0),
' NumComando is 0, and the object fields are Nothing.
Imports ModuloAllarmi
Imports Peldedor.Calcara.Threading.Tasks

Public Class cCommandResult
    Public Enum TIPO_RICHIESTA
        TR_SINCRO
        TR_WIN
        TR_WEB
    End Enum

    Private mAzione As cEventoAzione
    Private mTar As TaskAsyncResult
    Private mRichiesta As TIPO_RICHIESTA
    Private mNumComando As Long
    Private mSender As String

    Public Property Azione() As cEventoAzione
        Get
            Return mAzione
        End Get
        Set(ByVal value As cEventoAzione)
            mAzione = value
        End Set
    End Property

    Public Property Tar() As TaskAsyncResult
        Get
            Return mTar
        End Get
        Set(ByVal value As TaskAsyncResult)
            mTar = value
        End Set
    End Property

    Public Property Richiesta() As TIPO_RICHIESTA
        Get
            Return mRichiesta
        End Get
        Set(ByVal value As TIPO_RICHIESTA)
            mRichiesta = value
        End Set
    End Property
    Public Property NumComando() As Long
        Get
            Return mNumComando
        End Get
        Set(ByVal value As Long)
            mNumComando = value
        End Set
    End Property

    Public Property Sender() As String
        Get
            Return mSender
        End Get
        Set(ByVal value As String)
            mSender = value
        End Set
    End Property

End Class
