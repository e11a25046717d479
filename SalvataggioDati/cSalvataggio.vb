Imports System.Data.SqlClient
Imports ClassiBase
Imports ConfigurazioneCanali
Imports StruttureDati

''' <summary>
''' Stores the inputs' readings, called by the main program every cycle: AggiornaAnalogico and
''' AggiornaBatch take the new readings, SalvaDati writes them. The latest value of each input
''' goes to ValoriAttuali (ConnectionStringConf, CEAMTF_CONFIG); the samples go to Blocchi and
''' Misure (ConnectionString, CEAMTF), where sample i of a block was taken at TempoInizio +
''' TempoCampionamento * (i - 1) seconds. A live input adds one sample per sampling time, and a
''' missed sample or a communication error starts a new block; a datalogger input stores each
''' downloaded block as a block of its own.
''' </summary>
Public Class cSalvataggio
    Inherits cMyTableColl(Of cSalvaIng, String)

    Private mExMessage As String
    Private mStackTrace As String
    Private mConnStrConf As String
    Private mTimeoutSalva As Integer = 0

    Public Property ConnectionStringConf() As String
        Get
            Return mConnStrConf
        End Get
        Set(ByVal value As String)
            mConnStrConf = value
        End Set
    End Property
    ''' <summary>
    ''' Milliseconds SalvaDati may spend on the datalogger queues in one call. Zero or less
    ''' drains them all; what is left waits for the next call.
    ''' </summary>
    Public Property TimeoutSalva() As Integer
        Get
            Return mTimeoutSalva
        End Get
        Set(ByVal value As Integer)
            mTimeoutSalva = value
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

    ''' <summary>
    ''' Loads the inputs from ConfCanali (ConnectionStringConf). Blocks in progress are closed:
    ''' the next sample of each input starts a new block.
    ''' </summary>
    Public Function CaricaDati() As Boolean
        Dim myreturn As Boolean = True
        Try
            Using myConn As New SqlConnection(mConnStrConf)
                myConn.Open()
                Dim myDs As New DataSet
                Dim myadapter As New SqlDataAdapter("SELECT * FROM ConfCanali", myConn)
                myadapter.Fill(myDs, "ConfCanali")
                MyBase.Tipi.Clear()
                For Each myRow As DataRow In myDs.Tables("ConfCanali").Rows
                    Dim MyIng As New cSalvaIng
                    With MyIng
                        .ID = myRow("CC_ID").ToString.Trim
                        .Abilitato = CBool(myRow("CC_Abilitato"))
                        .TipoIngresso = CInt(myRow("CC_TipoIngresso"))
                        .DataLogger = CBool(myRow("CC_DataLogger"))
                        .TempoCampionamento = CInt(myRow("CC_TempoCampionamento"))
                        .UnitaMisura = myRow("CC_UM").ToString.Trim
                        .Decimali = CByte(myRow("CC_Decimali"))
                    End With
                    MyBase.Inserisci(MyIng)
                Next
            End Using
        Catch ex As Exception
            mExMessage = ex.Message
            mStackTrace = ex.StackTrace
            myreturn = False
        End Try
        Return myreturn
    End Function

    ''' <summary>
    ''' Takes the reading of a live input. ComRes below 0 is a communication error, 0 a good
    ''' reading; SalvaDati sets it to 1 once the reading is stored. Unknown IDs are ignored.
    ''' </summary>
    Public Function AggiornaAnalogico(ByVal ID As String, ByVal Valore As Single, ByVal ComRes As Integer, ByVal Tempo As Date) As Boolean
        Dim myreturn As Boolean = True
        If MyBase.Tipi.Contains(ID) Then
            Dim MyIng As cSalvaIng = MyBase.Tipi(ID)
            MyIng.MyMutex.WaitOne()
            Try
                If MyIng.TipoIngresso = cIngresso.TIPO_INGRESSO.DIGITALE Then
                    MyIng.DigitalValue = CByte(Valore)
                Else
                    MyIng.AnalogValue = Valore
                End If
                MyIng.Tempo = Tempo
                MyIng.StatoCom = ComRes
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myreturn = False
            Finally
                MyIng.MyMutex.ReleaseMutex()
            End Try
        End If
        Return myreturn
    End Function

    ''' <summary>
    ''' Takes the blocks downloaded from a datalogger input. They are copied, so the caller may
    ''' hand the same blocks to the alarm module. As there, blocks are taken only when ComRes is 0
    ''' or less. The latest entry becomes the input's value.
    ''' </summary>
    Public Function AggiornaBatch(ByVal ID As String, ByVal Blocchi As List(Of Datalogger.DLBlock), ByVal ComRes As Integer) As Boolean
        Dim myreturn As Boolean = True
        If MyBase.Tipi.Contains(ID) Then
            Dim MyIng As cSalvaIng = MyBase.Tipi(ID)
            MyIng.MyMutex.WaitOne()
            Try
                MyIng.StatoCom = ComRes
                If ComRes <= 0 Then
                    For Each myBlock As Datalogger.DLBlock In Blocchi
                        If myBlock.Count > 0 Then
                            MyIng.Coda.Add(New Datalogger.DLBlock(myBlock))
                            Dim myLast As Datalogger.DLEntry = myBlock.ToArray()(myBlock.Count - 1)
                            If MyIng.TipoIngresso = cIngresso.TIPO_INGRESSO.DIGITALE Then
                                MyIng.DigitalValue = CByte(myLast.Value)
                            Else
                                MyIng.AnalogValue = CSng(myLast.Value)
                            End If
                            MyIng.Tempo = myLast.Time
                        End If
                    Next
                End If
            Catch ex As Exception
                mExMessage = ex.Message
                mStackTrace = ex.StackTrace
                myreturn = False
            Finally
                MyIng.MyMutex.ReleaseMutex()
            End Try
        End If
        Return myreturn
    End Function

    ''' <summary>
    ''' Writes what AggiornaAnalogico and AggiornaBatch took since the last call. A failure on
    ''' one input does not stop the others; the last message is kept in ExMessage.
    ''' </summary>
    Public Function SalvaDati() As Boolean
        Dim myreturn As Boolean = True
        Dim myLimite As Date = Now.AddMilliseconds(mTimeoutSalva)
        Try
            Using myConn As New SqlConnection(MyBase.ConnectionString), myConnConf As New SqlConnection(mConnStrConf)
                myConn.Open()
                myConnConf.Open()
                For Each MyIng As cSalvaIng In MyBase.Tipi.Values
                    If Not MyIng.Abilitato Then Continue For
                    MyIng.MyMutex.WaitOne()
                    Try
                        If MyIng.StatoCom < 1 Then
                            AggiornaValoreAttuale(myConnConf, MyIng)
                            If Not MyIng.DataLogger Then
                                If MyIng.StatoCom = 0 Then
                                    SalvaCampione(myConn, MyIng)
                                Else
                                    MyIng.Nuovo = True
                                End If
                            End If
                            MyIng.StatoCom = 1
                        End If
                        If MyIng.DataLogger Then SalvaCoda(myConn, MyIng, myLimite)
                    Catch ex As Exception
                        mExMessage = ex.Message
                        mStackTrace = ex.StackTrace
                        myreturn = False
                    Finally
                        MyIng.MyMutex.ReleaseMutex()
                    End Try
                Next
            End Using
        Catch ex As Exception
            mExMessage = ex.Message
            mStackTrace = ex.StackTrace
            myreturn = False
        End Try
        Return myreturn
    End Function

    Private Function Valore(ByVal MyIng As cSalvaIng) As Double
        If MyIng.TipoIngresso = cIngresso.TIPO_INGRESSO.DIGITALE Then Return MyIng.DigitalValue
        Return MyIng.AnalogValue
    End Function

    Private Sub AggiornaValoreAttuale(ByVal iConn As SqlConnection, ByVal MyIng As cSalvaIng)
        Dim iCommand As New SqlCommand("UPDATE_VALORIATTUALI", iConn)
        iCommand.CommandType = CommandType.StoredProcedure
        iCommand.Parameters.Add("@ID", SqlDbType.NVarChar, 20).Value = MyIng.ID
        iCommand.Parameters.Add("@Valore", SqlDbType.Float).Value = Valore(MyIng)
        iCommand.Parameters.Add("@ComResult", SqlDbType.Int).Value = MyIng.StatoCom
        iCommand.Parameters.Add("@Tempo", SqlDbType.NVarChar, 20).Value = MyIng.Tempo.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
        iCommand.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Adds the reading as the next sample when it falls in the next sampling slot of the open
    ''' block; a reading still in the last slot is skipped, and one past the next slot starts a
    ''' new block so that every sample keeps its time.
    ''' </summary>
    Private Sub SalvaCampione(ByVal iConn As SqlConnection, ByVal MyIng As cSalvaIng)
        Dim myTempo As Date = MyIng.Tempo.AddTicks(-(MyIng.Tempo.Ticks Mod TimeSpan.TicksPerSecond))
        If Not MyIng.Nuovo Then
            Dim myIndice As Long = CLng(Math.Floor((myTempo - MyIng.TempoInizio).TotalSeconds / MyIng.TempoCampionamento)) + 1
            If myIndice <= MyIng.NumMisura Then Return
            If myIndice > MyIng.NumMisura + 1 Then MyIng.Nuovo = True
        End If
        If MyIng.Nuovo Then NuovoBlocco(iConn, MyIng, myTempo, MyIng.TempoCampionamento)
        InsertMisura(iConn, MyIng, Valore(MyIng))
    End Sub

    Private Sub SalvaCoda(ByVal iConn As SqlConnection, ByVal MyIng As cSalvaIng, ByVal Limite As Date)
        While MyIng.Coda.Count > 0 AndAlso (mTimeoutSalva <= 0 OrElse Now < Limite)
            Dim myBlock As Datalogger.DLBlock = MyIng.Coda(0)
            If Not myBlock.Read Then
                MyIng.Coda.RemoveAt(0)
                MyIng.Nuovo = True
            Else
                If MyIng.Nuovo Then NuovoBlocco(iConn, MyIng, myBlock.StartTime, CInt(myBlock.Interval))
                InsertMisura(iConn, MyIng, CDbl(myBlock.Dequeue.Value))
            End If
        End While
        MyIng.Coda.TrimExcess()
    End Sub

    Private Sub NuovoBlocco(ByVal iConn As SqlConnection, ByVal MyIng As cSalvaIng, ByVal Inizio As Date, ByVal TempoCampionamento As Integer)
        Dim iCommand As New SqlCommand("INSERT_BLOCCHI", iConn)
        iCommand.CommandType = CommandType.StoredProcedure
        iCommand.Parameters.Add("@IDCanale", SqlDbType.NVarChar, 20).Value = MyIng.ID
        iCommand.Parameters.Add("@TempoInizio", SqlDbType.NVarChar, 20).Value = Inizio.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
        iCommand.Parameters.Add("@TempoCampionamento", SqlDbType.Int).Value = TempoCampionamento
        iCommand.Parameters.Add("@UM", SqlDbType.NVarChar, 20).Value = MyIng.UnitaMisura
        iCommand.Parameters.Add("@NumBlocco", SqlDbType.Int).Direction = ParameterDirection.Output
        iCommand.ExecuteNonQuery()
        MyIng.NumBlocco = CInt(iCommand.Parameters("@NumBlocco").Value)
        MyIng.NumMisura = 0
        MyIng.TempoInizio = Inizio
        MyIng.Nuovo = False
    End Sub

    Private Sub InsertMisura(ByVal iConn As SqlConnection, ByVal MyIng As cSalvaIng, ByVal iValore As Double)
        Dim iCommand As New SqlCommand("INSERT_MISURE", iConn)
        iCommand.CommandType = CommandType.StoredProcedure
        iCommand.Parameters.Add("@NumBlocco", SqlDbType.Int).Value = MyIng.NumBlocco
        iCommand.Parameters.Add("@IndiceBlocco", SqlDbType.Int).Value = MyIng.NumMisura + 1
        iCommand.Parameters.Add("@Valore", SqlDbType.Float).Value = iValore
        iCommand.ExecuteNonQuery()
        MyIng.NumMisura += 1
    End Sub
End Class
