Imports ModuloAllarmi
Imports Peldedor.Calcara.Threading

''' <summary>
''' Contiene le impostazioni di riavvio automatico e altre preferenze
''' caricate e salvate nel database
''' </summary>
Public Class cAltreImpostazioni
    Private mConnectionString As String
    ''' <summary>
    ''' These defaults stay in force for any key that the database read does not return.
    ''' </summary>
    Private mAutoRestart As Boolean = False
    Private mAutoRestartType As TIPO_RESTART = TIPO_RESTART.TR_VOLTE
    Private mAutoRestartSeconds As Integer = 3600
    Private mAutoRestartTimes As Integer = 10
    Private mTopMostAlarms As Boolean = False

    Private mExMessage As String = ""

    ''' <summary>
    ''' Auto Restart all'avvio
    ''' </summary>
    Public Property AutoRestart() As Boolean
        Get
            Return mAutoRestart
        End Get
        Set(ByVal value As Boolean)
            mAutoRestart = value
        End Set
    End Property

    ''' <summary>
    ''' Tipo di restart automatico
    ''' </summary>
    Public Property AutoRestartType() As TIPO_RESTART
        Get
            Return mAutoRestartType
        End Get
        Set(ByVal value As TIPO_RESTART)
            mAutoRestartType = value
        End Set
    End Property

    Public Property AutoRestartSeconds() As Integer
        Get
            Return mAutoRestartSeconds
        End Get
        Set(ByVal value As Integer)
            mAutoRestartSeconds = value
        End Set
    End Property

    Public Property AutoRestartTimes() As Integer
        Get
            Return mAutoRestartTimes
        End Get
        Set(ByVal value As Integer)
            mAutoRestartTimes = value
        End Set
    End Property

    ''' <summary>
    ''' Segnala che comparirà in primo piano la finestra di allarme
    ''' e non verrà aperta una finestra separata
    ''' </summary>
    Public Property TopMostAlarms() As Boolean
        Get
            Return mTopMostAlarms
        End Get
        Set(ByVal value As Boolean)
            mTopMostAlarms = value
        End Set
    End Property

    ''' <summary>
    ''' Connection string nel database principale
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return mConnectionString
        End Get
        Set(ByVal value As String)
            mConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' CaricaDati and SalvaDati set this, and only on failure. It is never cleared, so it may still
    ''' describe an earlier load or save.
    ''' </summary>
    Public ReadOnly Property ExMessage() As String
        Get
            Return mExMessage
        End Get
    End Property

    Public Function CaricaDati() As Boolean
        Dim tRis As Boolean = True

        'Carica i dati dal database
        Dim cGen As New ClassiGen.cGen
        cGen.ConnectionString = mConnectionString
        Try
            Dim myValore As String = ""
            ' A field changes only when LeggiProprieta returns 0. A value that CBool or CInt
            ' cannot convert throws, and every key after it keeps its current value.
            If cGen.LeggiProprieta("AutoRestart", myValore) = 0 Then mAutoRestart = CBool(myValore)
            myValore = ""
            ' The type is stored as its integer value, the form SalvaDati writes.
            If cGen.LeggiProprieta("AutoRestartType", myValore) = 0 Then mAutoRestartType = CInt(myValore)
            myValore = ""
            If cGen.LeggiProprieta("AutoRestartSeconds", myValore) = 0 Then mAutoRestartSeconds = CInt(myValore)
            myValore = ""
            If cGen.LeggiProprieta("AutoRestartTimes", myValore) = 0 Then mAutoRestartTimes = CInt(myValore)
            myValore = ""
            If cGen.LeggiProprieta("TopMostAlarms", myValore) = 0 Then mTopMostAlarms = CBool(myValore)
        Catch ex As Exception
            tRis = False : mExMessage = ex.Message
        End Try
        If cGen.ExMessage <> "" Then tRis = False : mExMessage = cGen.ExMessage

        ' This is False when a read fails or a conversion throws, so the result shows whether
        ' loading worked.
        Return tRis
    End Function

    Public Function SalvaDati() As Boolean
        Dim tRis As Boolean = True
        Dim cGen As New ClassiGen.cGen
        cGen.ConnectionString = mConnectionString
        Try
            ' Every key is attempted even after a failure. The result is False if any write
            ' failed, and ExMessage holds the last failure's message. Booleans are written as
            ' "True" or "False", which CBool reads back.
            If Not cGen.ScriviProprieta("AutoRestart", mAutoRestart.ToString) Then
                tRis = False : mExMessage = cGen.ExMessage
            End If
            If Not cGen.ScriviProprieta("AutoRestartType", CInt(mAutoRestartType).ToString) Then
                tRis = False : mExMessage = cGen.ExMessage
            End If
            If Not cGen.ScriviProprieta("AutoRestartSeconds", mAutoRestartSeconds.ToString) Then
                tRis = False : mExMessage = cGen.ExMessage
            End If
            If Not cGen.ScriviProprieta("AutoRestartTimes", mAutoRestartTimes.ToString) Then
                tRis = False : mExMessage = cGen.ExMessage
            End If
            If Not cGen.ScriviProprieta("TopMostAlarms", mTopMostAlarms.ToString) Then
                tRis = False : mExMessage = cGen.ExMessage
            End If
        Catch ex As Exception
            tRis = False : mExMessage = cGen.ExMessage
        End Try

        Return tRis
    End Function
End Class
