' Manages a list of phone numbers stored in the ListaNumeriSms table and sends SMS text messages
' to them through a GSM modem on a serial port using AT commands. CaricaDati reads the port
' settings and message templates from stored properties and then loads the numbers; SalvaDati
' writes them back the same way. InviaSmsAllarme and InviaSmsStato choose which active numbers get
' a message, by group membership and, for alarms, by each number's schedule. Both then call
' InviaSms, which opens the port, runs the command sequence and records the last error in
' mExMessage. cSingleSms holds one number, its name, its active flag and its per-day schedule.
Imports ClassiBase
Imports ClassiGen
Imports GestioneOrario
Imports System.IO.Ports
Imports GestioneUtenti

Public Class cSms
    Inherits cMyTableCollGroup(Of cSingleSms, String)
    Implements ILanguage

    Private mPorta As String = "COM1"
    ''' <summary>
    ''' Zero unless CaricaDati or the property sets it. Opening a SerialPort at zero baud throws,
    ''' and InviaSms catches that and returns False.
    ''' </summary>
    Dim mBaudRate As Integer
    ''' <summary>
    ''' Serial read timeout in milliseconds, applied to every command in InviaComando.
    ''' </summary>
    Dim mTimeout As Integer = 10000
    Dim mAbilitaOrario As Boolean = False
    Private mSoggetto As String
    Private mGio() As String = {"Do", "Lu", "Ma", "Me", "Gi", "Ve", "Sa"}

    Private mNoPorta As String = "Porta seriale non presente."
    ''' <summary>
    ''' Template whose % placeholders are not filled in this class; CaricaDati appends it to the
    ''' default header when IntestazioneSms is empty.
    ''' </summary>
    Private mSoggStr As String = "%o: Ingresso %i, Allarme %a"
    Private mStSogg As String = "Ralravik Telecontrollo - Stato %o"
    Private mStForRT As String = "%i: %v %u"
    Private mStForDL As String = "%i: %v %u, Ult. Sc. %o"

    Public Property Soggetto() As String
        Get
            Return mSoggetto
        End Get
        Set(ByVal value As String)
            mSoggetto = value
        End Set
    End Property

    Public Property StSogg() As String
        Get
            Return mStSogg
        End Get
        Set(ByVal value As String)
            mStSogg = value
        End Set
    End Property

    Public Property StForRT() As String
        Get
            Return mStForRT
        End Get
        Set(ByVal value As String)
            mStForRT = value
        End Set
    End Property

    Public Property StForDL() As String
        Get
            Return mStForDL
        End Get
        Set(ByVal value As String)
            mStForDL = value
        End Set
    End Property

    Public Property Porta() As String
        Get
            Return mPorta
        End Get
        Set(ByVal value As String)
            mPorta = value
        End Set
    End Property
    Public Property BaudRate() As Integer
        Get
            Return mBaudRate
        End Get
        Set(ByVal value As Integer)
            mBaudRate = value
        End Set
    End Property

    Public Property Timeout() As Integer
        Get
            Return mTimeout
        End Get
        Set(ByVal value As Integer)
            mTimeout = value
        End Set
    End Property

    Public Property AbilitaOrario() As Boolean
        Get
            Return mAbilitaOrario
        End Get
        Set(ByVal value As Boolean)
            mAbilitaOrario = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False without touching the port when the configured name is not among the machine's
    ''' serial ports. Otherwise the steps run in a fixed order: echo off, text mode, recipient, then
    ''' the body. Each step needs the previous reply, and the first failure jumps out of the Try,
    ''' which closes the port through Using.
    ''' </summary>
    Public Overloads Function InviaSms(ByVal Numero As String, ByVal Msg As String) As Boolean

        Dim myRet As Boolean = True
        Dim cmd As String = ""

        If Not My.Computer.Ports.SerialPortNames.Contains(mPorta) Then
            myRet = False
            mExMessage = mNoPorta
        Else
            Try
                ' Always 8 data bits, no parity and one stop bit; only the port name and baud rate
                ' are configurable.
                Using myComPort As SerialPort = My.Computer.Ports.OpenSerialPort(mPorta, mBaudRate, Parity.None, 8, StopBits.One)

                    ' Turning echo off keeps the modem from sending the command back, so the reply
                    ' check looks only at the modem's answer.
                    If InviaComando("ATE0" & vbCrLf, 4, "OK", mTimeout, myComPort) < 0 Then
                        myRet = False
                        Exit Try
                    End If

                    If InviaComando("AT+CMGF=1" + vbCrLf, 4, "OK", mTimeout, myComPort) < 0 Then
                        myRet = False
                        Exit Try
                    End If

                    ' The number is sent in double quotes and ended with a carriage return. The
                    ' expected reply is empty, so any received text longer than zero characters
                    ' lets the body be sent next.
                    cmd = "AT+CMGS=" + Chr(34) + Numero + Chr(34) + Chr(13)

                    If InviaComando(cmd, 1, "", mTimeout, myComPort) < 0 Then
                        myRet = False
                        Exit Try
                    End If

                    ' Chr(26) (Ctrl-Z) ends the message body in text mode. Success needs the
                    ' "CMGS:" confirmation within at least 10 accumulated characters.
                    cmd = Msg + Chr(26)

                    If InviaComando(cmd, 10, "CMGS:", mTimeout, myComPort) < 0 Then
                        myRet = False
                        Exit Try
                    End If

                End Using

            Catch ex As Exception
                myRet = False
                mExMessage = ex.Message
            End Try

        End If

        Return myRet
    End Function

    ''' <summary>
    ''' Returns 0 when the expected text shows up, -1 on a read timeout and -2 on any other read
    ''' error, with the message stored in mExMessage. Write sits outside the Try, so a write failure
    ''' goes up to InviaSms's catch.
    ''' </summary>
    Private Function InviaComando(ByVal cmd As String, ByVal numres As Integer, ByVal res As String, ByVal timeout As Integer, ByVal comPort As SerialPort) As Integer

        Dim Response As String = ""
        Dim myRet As Integer = 0

        comPort.ReadTimeout = timeout

        comPort.Write(cmd)

        Try

            ' ReadLine removes the newline, so lines are joined with no separator. The loop stops
            ' only when the joined text is at least numres characters long and contains res. For
            ' example, "OK" (2 characters) against numres 4 keeps reading until more text arrives
            ' or the timeout fires. Carriage returns left in by ReadLine count toward the length.
            Do
                Dim str As String = comPort.ReadLine
                If str Is Nothing Then
                    Exit Do
                End If

                Response = Response + str

                If Response.Length >= numres Then
                    If Response.IndexOf(res) >= 0 Then
                        Exit Do
                    End If
                End If

            Loop


        Catch mye As TimeoutException
            myRet = -1
            mExMessage = mye.Message
        Catch ex As Exception
            myRet = -2
            mExMessage = ex.Message
        End Try

        Return myRet

    End Function


    ''' <summary>
    ''' Each property read depends on the one before it. The first read that fails sets mExMessage,
    ''' returns False and leaves the remaining settings and the number list unloaded. LeggiProprieta
    ''' is given the field to fill, and a negative result means failure.
    ''' </summary>
    Public Overrides Function CaricaDati() As Boolean

        Dim myStr As String = ""

        Dim myRet As Boolean = True

        Dim myGen As New cGen

        myGen.ConnectionString = ConnectionString

        If myGen.LeggiProprieta("ComSms", mPorta) < 0 Then
            mExMessage = myGen.ExMessage
            myRet = False
        Else

            ' An empty stored port falls back to COM1.
            If mPorta = "" Then
                mPorta = "COM1"
            End If

            If myGen.LeggiProprieta("BaudRateSms", myStr) < 0 Then
                mExMessage = myGen.ExMessage
                myRet = False
                mBaudRate = 0
            Else
                ' A missing or non-numeric baud rate becomes 0, and a non-numeric timeout becomes
                ' 10000 ms.
                If IsNumeric(myStr) Then
                    mBaudRate = CInt(myStr)
                Else
                    mBaudRate = 0
                End If

                myStr = ""

                If myGen.LeggiProprieta("TimeoutSms", myStr) < 0 Then
                    mExMessage = myGen.ExMessage
                    myRet = False
                    mTimeout = 10000
                Else
                    If IsNumeric(myStr) Then
                        mTimeout = CInt(myStr)
                    Else
                        mTimeout = 10000
                    End If

                    If myGen.LeggiProprieta("IntestazioneSms", mSoggetto) < 0 Then
                        mExMessage = myGen.ExMessage
                        myRet = False
                    Else

                        If mSoggetto = "" Then
                            mSoggetto = "Ralravik Telecontrollo " & mSoggStr
                        End If

                        ' myStr is reset so a failed or empty read is not mistaken for the
                        ' previous value.
                        myStr = ""

                        If myGen.LeggiProprieta("AbilitaOrarioSms", myStr) < 0 Then
                            mExMessage = myGen.ExMessage
                            myRet = False
                        Else
                            ' Only the exact text "True" turns the schedule check on; any other
                            ' stored value leaves it off.
                            If myStr = "True" Then
                                mAbilitaOrario = True
                            Else
                                mAbilitaOrario = False
                            End If


                            If myGen.LeggiProprieta("SmsStSogg", mStSogg) < 0 Then
                                mExMessage = myGen.ExMessage
                                myRet = False
                            Else
                                If mStSogg = "" Then
                                    mStSogg = "Ralravik Telecontrollo - Stato %o"
                                End If

                                If myGen.LeggiProprieta("SmsStForRT", mStForRT) < 0 Then
                                    mExMessage = myGen.ExMessage
                                    myRet = False
                                Else
                                    If mStForRT = "" Then
                                        mStForRT = "%i: %v %u"
                                    End If

                                    If myGen.LeggiProprieta("SmsStForDL", mStForDL) < 0 Then
                                        mExMessage = myGen.ExMessage
                                        myRet = False
                                    Else
                                        If mStForDL = "" Then
                                            mStForDL = "%i: %v %u, Ult. Sc. %o"
                                        End If


                                        ' Numbers load only after every setting has been read
                                        ' successfully, ordered by LS_ID.
                                        SelectQuery = "SELECT * FROM ListaNumeriSms order by LS_ID"
                                        myRet = MyBase.CaricaDati()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return myRet

    End Function

    ''' <summary>
    ''' Writes the settings in the same order CaricaDati reads them and stops at the first failed
    ''' write, leaving mExMessage set. Only when every write succeeds does it set up the delete,
    ''' insert and group stored procedures and let the base class rewrite the number list.
    ''' </summary>
    Public Overrides Function SalvaDati() As Boolean
        Dim myRet As Boolean = True
        Dim myGen As New cGen

        myGen.ConnectionString = ConnectionString

        If Not myGen.ScriviProprieta("ComSms", mPorta) Then
            mExMessage = myGen.ExMessage
            myRet = False
        ElseIf Not myGen.ScriviProprieta("BaudRateSms", mBaudRate.ToString) Then
            mExMessage = myGen.ExMessage
            myRet = False
        ElseIf Not myGen.ScriviProprieta("TimeoutSms", mTimeout.ToString) Then
            mExMessage = myGen.ExMessage
            myRet = False
        ElseIf Not myGen.ScriviProprieta("IntestazioneSms", mSoggetto) Then
            mExMessage = myGen.ExMessage
            myRet = False
        Else

            Dim myStr As String

            ' The stored text is read back by CaricaDati, where only "True" counts as enabled.
            If mAbilitaOrario Then
                myStr = "True"
            Else
                myStr = "False "
            End If

            If Not myGen.ScriviProprieta("AbilitaOrarioSms", myStr) Then
                mExMessage = myGen.ExMessage
                myRet = False

            ElseIf Not myGen.ScriviProprieta("SmsStSogg", mStSogg) Then
                mExMessage = myGen.ExMessage
                myRet = False
            ElseIf Not myGen.ScriviProprieta("SmsStForRT", mStForRT) Then
                mExMessage = myGen.ExMessage
                myRet = False
            ElseIf Not myGen.ScriviProprieta("SmsStForDL", mStForDL) Then
                mExMessage = myGen.ExMessage
                myRet = False
            Else

                DeleteQuery = "delete from ListaNumeriSms"
                StoredProcedure = "insert_ListaNumeriSms"
                Parametro = "@Numero"
                StoredProcedureGruppi = "INSERT_SMSGRUPPI"
                TipoParametro = TIPO_PARAMETRO.TP_INTEGER
                myRet = MyBase.SalvaDati()
            End If
        End If

        Return myRet
    End Function

    ''' <summary>
    ''' Sends to every active number when groups are disabled or when iGruppi contains the key "2".
    ''' Otherwise it sends only to active numbers whose Appartiene(iGruppi) is true. For example,
    ''' with groups on, keys {"2","5"} reach all active numbers, while {"5"} reaches only the
    ''' members. Each send goes through MyInvio, so the schedule applies. One failure does not stop
    ''' the others, but it makes the result False, and mExMessage keeps the last error.
    ''' </summary>
    Public Function InviaSmsAllarme(ByVal iAbilitaGruppi As Boolean, ByVal iGruppi As SortedList, ByVal text As String) As Boolean

        Dim myRet As Boolean = True


        Dim Attivo As Boolean = False

        If iAbilitaGruppi Then
            If iGruppi.Contains("2") Then
                Attivo = True
            End If
        Else
            Attivo = True
        End If

        Try

            If Attivo Then

                For Each mysms As cSingleSms In Tipi.Values
                    If mysms.Attivo Then
                        If Not MyInvio(mysms, text) Then
                            myRet = False
                        End If
                    End If
                Next
            Else

                For Each mysms As cSingleSms In Tipi.Values
                    If mysms.Attivo Then
                        If mysms.Appartiene(iGruppi) Then
                            If Not MyInvio(mysms, text) Then
                                myRet = False
                            End If
                        End If
                    End If
                Next

            End If


        Catch ex As Exception
            mExMessage = ex.Message
            myRet = False
        End Try


        Return myRet

    End Function

    ''' <summary>
    ''' iGruppi and text are parallel arrays: text(i) is included for a number only if it belongs to
    ''' iGruppi(i). For example, with text {"A","B"} and membership only in iGruppi(1), that number
    ''' gets Intestazione &amp; " B ". A number that matches nothing still gets the header alone.
    ''' Sends here call InviaSms directly, so the schedule is not checked.
    ''' </summary>
    Public Function InviaSmsStato(ByVal iAbilitaGruppi As Boolean, ByVal iGruppi() As SortedList, ByVal text() As String, ByVal Intestazione As String) As Boolean

        Dim myRet As Boolean = True

        Dim msg As String = ""

        Try

            If iAbilitaGruppi Then

                For Each mysms As cSingleSms In Tipi.Values
                    If mysms.Attivo Then
                        msg = Intestazione & " "
                        For i As Integer = 0 To text.Length - 1
                            ' An error here skips just this text, for example when iGruppi is
                            ' shorter than text or an entry is Nothing.
                            Try
                                If mysms.Appartiene(iGruppi(i)) Then
                                    msg += text(i) & " "
                                End If
                            Catch ex As Exception

                            End Try

                        Next
                        Try
                            If Not InviaSms(mysms.Numero, msg) Then
                                myRet = False
                            End If

                        Catch ex As Exception
                            mExMessage = ex.Message
                            myRet = False

                        End Try
                    End If
                Next

            Else
                ' With groups off, a single message built from the header and all texts goes to
                ' every active number.
                msg = Intestazione & " "

                For i As Integer = 0 To text.Length - 1
                    msg += text(i) & " "
                Next

                For Each mysms As cSingleSms In Tipi.Values
                    If mysms.Attivo Then
                        Try
                            If Not InviaSms(mysms.Numero, msg) Then
                                myRet = False
                            End If

                        Catch ex As Exception
                            mExMessage = ex.Message
                            myRet = False

                        End Try
                    End If
                Next

            End If

        Catch ex As Exception
            mExMessage = ex.Message
            myRet = False
        End Try

        Return myRet
    End Function


    ''' <summary>
    ''' When the schedule check is on and the number is not reachable now per
    ''' Orario.ReperibileAdesso, nothing is sent and the result is still True. Skipping a number
    ''' does not count as a failure.
    ''' </summary>
    Private Function MyInvio(ByVal MySms As cSingleSms, ByVal text As String) As Boolean

        Dim Attivo As Boolean = False

        Dim myRet As Boolean

        Try

            myRet = True

            If mAbilitaOrario Then
                If MySms.Orario.ReperibileAdesso = True Then
                    Attivo = True
                Else
                    Attivo = False
                End If
            Else
                Attivo = True
            End If

            If Attivo Then
                If Not InviaSms(MySms.Numero, text) Then
                    myRet = False
                End If
            End If

        Catch ex As Exception
            mExMessage = ex.Message
            myRet = False
        End Try

        Return myRet

    End Function

    Protected Overrides Sub CompilaParametri(ByVal p As cSingleSms, ByVal Comm As System.Data.SqlClient.SqlCommand)

        Dim myParam As SqlClient.SqlParameter

        myParam = Comm.Parameters.Add("@ID", SqlDbType.SmallInt)
        myParam.Value = p.ID

        '@Numero
        myParam = Comm.Parameters.Add("@Numero", SqlDbType.VarChar, 50)
        myParam.Value = p.Numero

        '@Nome
        myParam = Comm.Parameters.Add("@Nome", SqlDbType.VarChar, 100)
        myParam.Value = p.Nome

        '@Attivo
        myParam = Comm.Parameters.Add("@Attivo", SqlDbType.Bit)
        myParam.Value = p.Attivo

        For ig As Integer = 0 To 6
            '@RepLu
            myParam = Comm.Parameters.Add("@Rep" & mGio(ig), SqlDbType.Int)
            myParam.Value = p.Orario.Giorno(ig)
        Next

    End Sub

    Protected Overrides Sub SalvaGruppi(ByVal p As cSingleSms, ByVal sqlTran As System.Data.SqlClient.SqlTransaction, ByVal cnn As System.Data.SqlClient.SqlConnection)

        MyBase.SalvaGruppi(p, sqlTran, cnn)

    End Sub

    ''' <summary>
    ''' Removes every group link of one number, matched by its ID.
    ''' </summary>
    Protected Overrides Function DeleteQueryGruppi(ByVal p As cSingleSms) As String

        Return "delete from SmsGruppi where SG_Numero = " & p.ID

    End Function

    Protected Overrides Function QueryGruppi(ByVal p As cSingleSms) As String

        ' Loads only links to groups whose GR_Attivo is true, so links to inactive groups are not
        ' loaded.
        Return "SELECT * FROM SmsGruppi inner join Gruppi on SG_Gruppo=GR_ID where SG_Numero='" & p.ID & "' and GR_Attivo='true'"

    End Function

    ''' <summary>
    ''' Column names follow the same mGio order as CompilaParametri, so LS_RepDo fills
    ''' Orario.Giorno(0). Numero and Nome are trimmed.
    ''' </summary>
    Protected Overrides Sub RiempiCampi(ByVal p As cSingleSms, ByVal myRow As System.Data.DataRow)
        With p
            .ID = myRow("LS_ID")
            .Numero = myRow("LS_Numero").ToString.Trim
            .Nome = myRow("LS_Nome").ToString.Trim
            .Attivo = myRow("LS_Attivo")
            For i As Integer = 0 To 6
                .Orario.Giorno(i) = myRow("LS_Rep" & mGio(i))
            Next
        End With
    End Sub

    Protected Overrides Sub CaricaGruppi(ByVal cnn As System.Data.SqlClient.SqlConnection)

        ' The base class reads the group ID from this column of the rows returned by QueryGruppi.
        CampoGruppo = "SG_Gruppo"

        MyBase.CaricaGruppi(cnn)

    End Sub

    ''' <summary>
    ''' Both parameter values are the number's ID. SalvaDati selects the integer form through
    ''' TipoParametro.
    ''' </summary>
    Protected Overrides Function ValoreParametroInt(ByVal p As cSingleSms) As Short
        Return p.ID
    End Function

    Protected Overrides Function ValoreParametroStr(ByVal p As cSingleSms) As String
        Return p.ID.ToString
    End Function

    ''' <summary>
    ''' Looks each text up in the "cSms" section, with the current value as the fallback. If this
    ''' runs after CaricaDati, any entries found replace the templates just loaded, so call order
    ''' decides which one is kept.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage

        If Lang.SetSection("cSms") Then
            mNoPorta = Lang.CercaVoce("NoPorta", mNoPorta)
            mSoggStr = Lang.CercaVoce("SoggStr", mSoggStr)
            mStSogg = Lang.CercaVoce("StSogg", mStSogg)
            mStForRT = Lang.CercaVoce("StForRT", mStForRT)
            mStForDL = Lang.CercaVoce("StForDL", mStForDL)
        End If

    End Sub


End Class

''' <summary>
''' One phone number in the list, keyed by Numero in the collection. The per-day schedule in Orario
''' decides reachability when cSms.AbilitaOrario is on.
''' </summary>
<Serializable()> _
Public Class cSingleSms
    Inherits cMyCollObjGroup(Of String)

    Private mID As Short

    Private mNumero As String
    Private mNome As String
    ''' <summary>
    ''' New numbers start active, so they receive messages until Attivo is cleared.
    ''' </summary>
    Private mAttivo As Boolean = True
    Private mOrario As New cOrario

    Public Property ID() As Short
        Get
            Return mID
        End Get
        Set(ByVal value As Short)
            mID = value
        End Set
    End Property

    Public Property Numero() As String
        Get
            Return mNumero
        End Get
        Set(ByVal value As String)
            mNumero = value
        End Set
    End Property

    Public Property Nome() As String
        Get
            Return mNome
        End Get
        Set(ByVal value As String)
            mNome = value
        End Set
    End Property

    Public Property Attivo() As Boolean
        Get
            Return mAttivo
        End Get
        Set(ByVal value As Boolean)
            mAttivo = value
        End Set
    End Property

    Public Property Orario() As cOrario
        Get
            Return mOrario
        End Get
        Set(ByVal value As cOrario)
            mOrario = value
        End Set
    End Property

    ''' <summary>
    ''' The number itself is the key, not ID, so the collection is indexed by phone number.
    ''' </summary>
    Public Overrides ReadOnly Property Key() As String
        Get
            Key = mNumero
        End Get
    End Property

    ''' <summary>
    ''' Produces the copy through CloneObject, which works on the Serializable instance. CloneMe
    ''' returns this same typed copy for the base class.
    ''' </summary>
    Public Function Clone() As cSingleSms
        Return CloneObject(Of cSingleSms)(Me)
    End Function

    Public Overrides Function CloneMe() As Object
        Return Me.Clone
    End Function

End Class
