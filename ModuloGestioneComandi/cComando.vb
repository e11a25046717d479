' Keeps a queue of commands in the SQL Server table Comandi. cComando is one queued command, and
' cComandi reads and writes those rows. Set ConnectionString before calling anything, because
' every call opens its own connection with it. InserisciComando serializes the arguments and adds
' a row through a stored procedure. ComandoDaEseguire loads the first pending recent row into
' ComandoAct. AggiornaComando and ControllaComando write and read a row's result code. Errors are
' not thrown; they go into ExMessage and StackTrace and are reported as negative codes or False.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Public Class cComandi

    ''' <summary>
    ''' Starts as an empty cComando and is replaced only when ComandoDaEseguire finds a row, so
    ''' after a 0 result it still holds the previous command.
    ''' </summary>
    Dim mComando As New cComando
    ''' <summary>
    ''' This and mStackTrace keep the last error and are never cleared on success, so read them only
    ''' after a failure return.
    ''' </summary>
    Dim mExMessage As String
    Dim mStackTrace As String
    Dim mConnectionString As String

    Public Property ComandoAct() As cComando
        Get
            Return mComando
        End Get
        Set(ByVal Value As cComando)
            mComando = Value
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

    Public Property ConnectionString() As String
        Get
            Return mConnectionString
        End Get
        Set(ByVal Value As String)
            mConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns 1 when a command was loaded into ComandoAct and 0 when none qualifies. It returns -1
    ''' if the connection fails, leaving mStackTrace untouched, and -2 on a query or conversion
    ''' error.
    ''' </summary>
    Function ComandoDaEseguire() As Integer
        Dim i As Integer = 0
        Dim sql As String

        Using SqlCnn As New Data.SqlClient.SqlConnection(mConnectionString)

            Try
                SqlCnn.Open()
            Catch Ex As Exception
                mExMessage = Ex.Message
                Return -1
            End Try

            Try

                Dim DataSet As New Data.DataSet
                ' Picks rows still pending (CM_Risultato=1) with a time in the last five minutes,
                ' ordered by CM_ID. At 14:30:00 the cutoff is 14:25:00, written year-day-month to
                ' match what InserisciComando stores. The Replace forces colons where the
                ' culture's time separator is a dot.
                sql = "SELECT * FROM Comandi where CM_Risultato=1 and CM_Tempo>'" & Now.AddMinutes(-5).ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":") & "' order by CM_ID"
                Dim DataAdapt As New Data.SqlClient.SqlDataAdapter(sql, SqlCnn)
                Dim Comnd As cComando

                DataAdapt.Fill(DataSet, "Comandi")

                For Each Row As Data.DataRow In DataSet.Tables("Comandi").Rows
                    Comnd = New cComando
                    With Comnd
                        .ID = CLng(Row.Item("CM_ID"))
                        .Tempo = CDate(Row.Item("CM_Tempo"))
                        .Comando = CType(Row.Item("CM_Comando"), cComando.TIPO_COMANDO)
                        ' CM_Args holds the bytes produced by Serialize in InserisciComando; a
                        ' NULL or non-array value makes this cast throw and the call return -2.
                        .Args = CType(ClassiBase.GlobalFunctions.Deserialize(CType(Row.Item("CM_Args"), Byte())), Object())
                        .Risultato = CInt(Row.Item("CM_Risultato"))
                    End With
                    ' Only the first row, the lowest qualifying CM_ID, is taken; later rows wait
                    ' for a later call.
                    mComando = Comnd
                    i = 1
                    Exit For
                Next

            Catch Ex As Exception
                mExMessage = Ex.Message
                mStackTrace = Ex.StackTrace
                Return -2

            End Try

        End Using

        Return i

    End Function

    Function InserisciComando(ByVal Com As cComando.TIPO_COMANDO, ByVal args() As Object) As Long

        InserisciComando = -1
        Dim Tempo As String

        Using SqlCnn As New Data.SqlClient.SqlConnection(mConnectionString)

            Try
                SqlCnn.Open()
            Catch Ex As Exception
                mExMessage = Ex.Message
                mStackTrace = Ex.StackTrace
                Return -2
            End Try

            Try
                Dim Cmd As New Data.SqlClient.SqlCommand("INSERT_COMANDI", SqlCnn)
                Cmd.CommandType = CommandType.StoredProcedure
                ' Uses the same year-day-month text format as the ComandoDaEseguire filter; the 19
                ' characters fit the 20-character parameter.
                Tempo = Now.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")

                Dim sqlParam As SqlParameter
                sqlParam = Cmd.Parameters.Add("@Tempo", SqlDbType.VarChar, 20)
                sqlParam.Value = Tempo

                sqlParam = Cmd.Parameters.Add("@Comando", SqlDbType.TinyInt)
                ' CByte limits command codes to 0–255, matching the TinyInt parameter.
                sqlParam.Value = CByte(Com)

                sqlParam = Cmd.Parameters.Add("@Args", SqlDbType.Binary)
                sqlParam.Value = ClassiBase.GlobalFunctions.Serialize(args)

                sqlParam = Cmd.Parameters.Add("@NumCom", SqlDbType.BigInt)
                sqlParam.Direction = ParameterDirection.Output

                Dim Rd As SqlDataReader
                ' Output parameters are filled only once the reader is closed, so it must be
                ' closed before @NumCom is read.
                Rd = Cmd.ExecuteReader
                Rd.Close()

                InserisciComando = CLng(Cmd.Parameters("@NumCom").Value)

            Catch Ex As Exception
                mExMessage = Ex.Message
                mStackTrace = Ex.StackTrace
                Return -3
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Returns True unless opening the connection or running UPDATE_COMANDO throws. The number of
    ''' rows affected is not checked, so an unknown ID still gives True.
    ''' </summary>
    Function AggiornaComando(ByVal ID As Long, ByVal Res As Integer) As Boolean

        AggiornaComando = True

        Using SqlCnn As New Data.SqlClient.SqlConnection(mConnectionString)

            Try
                SqlCnn.Open()
            Catch Ex As Exception
                mExMessage = Ex.Message
                mStackTrace = Ex.StackTrace
                Return False
            End Try

            Try
                Dim Cmd As New Data.SqlClient.SqlCommand("UPDATE_COMANDO", SqlCnn)
                Cmd.CommandType = CommandType.StoredProcedure

                Dim sqlparam As SqlParameter

                sqlparam = Cmd.Parameters.Add("@ID", SqlDbType.BigInt)
                sqlparam.Value = ID

                sqlparam = Cmd.Parameters.Add("@Risultato", SqlDbType.Int)
                sqlparam.Value = Res

                Cmd.ExecuteNonQuery()

            Catch Ex As Exception
                mExMessage = Ex.Message
                mStackTrace = Ex.StackTrace
                Return False
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Returns CM_Risultato for the given ID, or -5 when no row matches. It returns -3 if the
    ''' connection fails and -4 on a query error. Because Id is a Long, the concatenation always
    ''' yields a plain number in the SQL.
    ''' </summary>
    Function ControllaComando(ByVal Id As Long) As Integer

        ControllaComando = -5

        Using SqlCnn As New Data.SqlClient.SqlConnection(mConnectionString)

            Try
                SqlCnn.Open()
            Catch Ex As Exception
                mExMessage = Ex.Message
                Return -3
            End Try

            Try

                Dim DataSet As New Data.DataSet
                Dim sql As String = "SELECT * FROM Comandi where CM_ID=" & Id
                Dim DataAdapt As New Data.SqlClient.SqlDataAdapter(sql, SqlCnn)
                Dim Comnd As cComando

                DataAdapt.Fill(DataSet, "Comandi")

                For Each Row As Data.DataRow In DataSet.Tables("Comandi").Rows
                    Comnd = New cComando
                    With Comnd
                        ControllaComando = CInt(Row.Item("CM_Risultato"))
                    End With
                    Exit For
                Next

            Catch Ex As Exception
                mExMessage = Ex.Message
                mStackTrace = Ex.StackTrace
                Return -4
            End Try

        End Using

    End Function

End Class

''' <summary>
''' One command row: ID, insertion time, type, arguments and result code, where 1 means still
''' pending for ComandoDaEseguire.
''' </summary>
<Serializable()> _
Public Class cComando
    Implements ICloneable

    Dim mID As Long
    Dim mTempo As Date
    Dim mComando As TIPO_COMANDO
    Dim mArgs() As Object
    Dim mRisultato As Integer

    <Serializable()> _
    Public Enum TIPO_COMANDO
        TC_ACCETTAZIONE_ALLARME = 1
        TC_CAMBIA_STATO = 2
        TC_REGISTRA_INTERVENTO = 3
        TC_ESEGUI_AZIONE = 4
    End Enum

    Public Property ID() As Long
        Get
            Return mID
        End Get
        Set(ByVal Value As Long)
            mID = Value
        End Set
    End Property

    Public Property Tempo() As Date
        Get
            Return mTempo
        End Get
        Set(ByVal Value As Date)
            mTempo = Value
        End Set
    End Property

    Public Property Comando() As TIPO_COMANDO
        Get
            Return mComando
        End Get
        Set(ByVal Value As TIPO_COMANDO)
            mComando = Value
        End Set
    End Property

    Public Property Args() As Object()
        Get
            Return mArgs
        End Get
        Set(ByVal Value() As Object)
            mArgs = Value
        End Set
    End Property

    Public Property Risultato() As Integer
        Get
            Return mRisultato
        End Get
        Set(ByVal Value As Integer)
            mRisultato = Value
        End Set
    End Property

#Region "Operatori"

    ''' <summary>
    ''' Delegates the copy to ClassiBase.GlobalFunctions.CloneObject; the ICloneable member below
    ''' returns the same copy.
    ''' </summary>
    Public Function Clone() As cComando
        Return ClassiBase.GlobalFunctions.CloneObject(Me)
    End Function

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function

#End Region

End Class
