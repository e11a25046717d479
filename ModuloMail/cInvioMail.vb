' Keeps a list of mail recipients together with the SMTP and message-template settings, loads and
' saves both through the database, and sends alarm and status mails. CaricaDati reads each setting
' through cGen in a fixed chain that stops at the first failed read, then loads the ListaMail rows
' through the base class, which uses RiempiCampi for each row and the group overrides for the
' MailGruppi links. SalvaDati writes the settings in the same order, then has the base class
' replace the recipient rows using CompilaParametri and the group queries. Each send method builds
' its own SmtpClient from the current server and credential fields, so settings must be loaded or
' set before sending. Send methods catch their errors, put the message in mExMessage and return
' False.
Imports ClassiGen
Imports ClassiBase
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports GestioneOrario

''' <summary>
''' Items are cSingleMail objects keyed by String; cSingleMail uses its address as Key, and the send
''' loops walk them through mTipi.Values.
''' </summary>
Public Class cInvioMail
    Inherits cMyTableCollGroup(Of cSingleMail, String)
    Implements ILanguage


    Private mSenderAccount As String = ""
    Private mServerSMTP As String = ""
    ''' <summary>
    ''' Stays at 25 when the stored port text is not numeric.
    ''' </summary>
    Private mServerPort As Integer = 25
    ''' <summary>
    ''' CaricaDati puts this text back when the stored subject is empty.
    ''' </summary>
    Private mSoggetto As String = "Ralravik Telecontrollo"
    ''' <summary>
    ''' CaricaDati restores this text when the stored body is empty; UpdateLanguage can replace it.
    ''' </summary>
    Private mBody As String = "%o: Ingresso %i, Allarme %a"
    Private mAbilitaOrario As Boolean = False
    Private mStSogg As String = "Ralravik Telecontrollo - Stato %o"
    Private mStForRT As String = "Ingresso %i, Valore %v %u"
    Private mStForDL As String = "Ingresso %i, Valore %v %u, Ultimo Scarico %o"
    ''' <summary>
    ''' When True, both send methods attach a NetworkCredential built from mUserName, mPassword and,
    ''' if not empty, mDomain.
    ''' </summary>
    Private mAbilitaCredenziali As Boolean
    Private mUserName As String
    ''' <summary>
    ''' Held in clear in memory: CaricaDati decrypts it after reading and SalvaDati encrypts it
    ''' before writing.
    ''' </summary>
    Private mPassword As String
    Private mDomain As String
    Private mGio() As String = {"Do", "Lu", "Ma", "Me", "Gi", "Ve", "Sa"}

    Public Property Soggetto() As String
        Get
            Return mSoggetto
        End Get
        Set(ByVal Value As String)
            mSoggetto = Value
        End Set
    End Property

    Public Property Body() As String
        Get
            Return mBody
        End Get
        Set(ByVal Value As String)
            mBody = Value
        End Set
    End Property

    Public Property StSogg() As String
        Get
            Return mStSogg
        End Get
        Set(ByVal Value As String)
            mStSogg = Value
        End Set
    End Property

    Public Property StForRT() As String
        Get
            Return mStForRT
        End Get
        Set(ByVal Value As String)
            mStForRT = Value
        End Set
    End Property

    Public Property StForDL() As String
        Get
            Return mStForDL
        End Get
        Set(ByVal Value As String)
            mStForDL = Value
        End Set
    End Property

    Public Property ServerSMTP() As String
        Get
            Return mServerSMTP
        End Get
        Set(ByVal Value As String)
            mServerSMTP = Value
        End Set
    End Property

    Public Property ServerPort() As Integer
        Get
            Return mServerPort
        End Get
        Set(ByVal Value As Integer)
            mServerPort = Value
        End Set
    End Property

    Public Property SenderAccount() As String
        Get
            Return mSenderAccount
        End Get
        Set(ByVal Value As String)
            mSenderAccount = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, MyInvio skips recipients whose schedule says they are not reachable now;
    ''' InviaMailStato does not check it.
    ''' </summary>
    Public Property AbilitaOrario() As Boolean
        Get
            Return mAbilitaOrario
        End Get
        Set(ByVal Value As Boolean)
            mAbilitaOrario = Value
        End Set
    End Property

    Public Property AbilitaCredenziali() As Boolean
        Get
            Return mAbilitaCredenziali
        End Get
        Set(ByVal Value As Boolean)
            mAbilitaCredenziali = Value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return mUserName
        End Get
        Set(ByVal Value As String)
            mUserName = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return mPassword
        End Get
        Set(ByVal Value As String)
            mPassword = Value
        End Set
    End Property

    Public Property Domain() As String
        Get
            Return mDomain
        End Get
        Set(ByVal Value As String)
            mDomain = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns False if any single send failed. mExMessage keeps the text of the last error.
    ''' Recipients inactive in Attivo are always skipped.
    ''' </summary>
    Public Function InviaMailAllarme(ByVal iAbilitaGruppi As Boolean, ByVal iGruppi As SortedList, ByVal text As String) As Boolean
        Dim myItem As cSingleMail
        Dim emailClient As SmtpClient
        Dim res As Boolean = True
        ' True means every active recipient gets the alarm, without checking group membership.
        Dim InviaPerLegacy As Boolean = False

        ' Groups off: send to everyone active. Groups on and iGruppi has the key "2": also send to
        ' everyone active. Otherwise only recipients for which Appartiene(iGruppi) is True get it.
        If iAbilitaGruppi Then
            If iGruppi.Contains("2") = True Then
                InviaPerLegacy = True
            End If
        Else
            InviaPerLegacy = True
        End If

        ' A failure while building the client or setting its credentials ends the whole call with
        ' False.
        Try
            ' Create the client object, setting up the SMTP server
            emailClient = New SmtpClient(mServerSMTP, mServerPort)

            If mAbilitaCredenziali Then
                ' An empty domain picks the two-argument NetworkCredential, so no domain is sent.
                If mDomain = "" Then
                    emailClient.Credentials = New System.Net.NetworkCredential(mUserName, mPassword)
                Else
                    emailClient.Credentials = New System.Net.NetworkCredential(mUserName, mPassword, mDomain)
                End If
            End If

            ' Send an e-mail message with the client
            If InviaPerLegacy Then
                ' MyInvio catches its own errors, so one failed recipient does not stop the loop;
                ' res only records that at least one failed.
                For Each myItem In Me.mTipi.Values
                    If myItem.Attivo Then
                        If Not MyInvio(emailClient, myItem, text) Then res = False
                    End If
                Next
            Else

                For Each myItem In Me.mTipi.Values
                    ' AndAlso means Appartiene is only called for active recipients.
                    If (myItem.Attivo AndAlso (myItem.Appartiene(iGruppi))) Then
                        If Not MyInvio(emailClient, myItem, text) Then res = False
                    End If
                Next
            End If


        Catch ex As Exception
            mExMessage = ex.Message
            res = False
        End Try

        Return res

    End Function


    ''' <summary>
    ''' text and iGruppi are parallel arrays: text(i) is the status line for the group set
    ''' iGruppi(i). The subject is Intestazione rather than mSoggetto, and the reachability schedule
    ''' is not checked.
    ''' </summary>
    Public Function InviaMailStato(ByVal iAbilitaGruppi As Boolean, ByVal iGruppi() As SortedList, ByVal text() As String, ByVal Intestazione As String) As Boolean
        Dim emailClient As SmtpClient
        Dim res As Boolean = True
        Dim i As Integer
        Dim item As cSingleMail
        Dim TestoSommario As String = ""

        Try
            ' Create the client object, setting up the SMTP server
            emailClient = New SmtpClient(mServerSMTP, mServerPort)

            If mAbilitaCredenziali Then
                If mDomain = "" Then
                    emailClient.Credentials = New System.Net.NetworkCredential(mUserName, mPassword)
                Else
                    emailClient.Credentials = New System.Net.NetworkCredential(mUserName, mPassword, mDomain)
                End If
            End If

            ' With groups each recipient gets a personal summary made only of the lines for groups
            ' they belong to; e.g. text = {"A","B"} and membership only in iGruppi(1) gives "B"
            ' plus CrLf.
            If iAbilitaGruppi Then
                For Each item In Me.mTipi.Values
                    If item.Attivo Then
                        ' Reset for each recipient so one recipient's lines do not carry over to
                        ' the next.
                        TestoSommario = ""
                        For i = 0 To text.Length - 1
                            ' Any exception from the membership check, including an index past the
                            ' end of iGruppi, is ignored and that line is left out.
                            Try
                                If (item.Appartiene(iGruppi(i))) Then
                                    TestoSommario &= text(i) & ControlChars.CrLf
                                End If
                            Catch ex As Exception

                            End Try
                        Next
                        Try
                            ' A recipient who matches no line still gets a message, with an empty
                            ' body.
                            emailClient.Send(New MailMessage(mSenderAccount, item.Indirizzo, Intestazione, TestoSommario))
                        Catch Enew As Exception
                            mExMessage = Enew.Message
                            res = False
                        End Try

                    End If
                Next
            Else
                ' Without groups the summary is built once and every active recipient gets the
                ' same text.
                For i = 0 To text.Length - 1
                    TestoSommario &= text(i) & ControlChars.CrLf
                Next
                For Each item In Me.mTipi.Values
                    If item.Attivo Then
                        Try
                            emailClient.Send(New MailMessage(mSenderAccount, item.Indirizzo, Intestazione, TestoSommario))
                        Catch Enew As Exception
                            mExMessage = Enew.Message
                            res = False
                        End Try
                    End If
                Next
            End If

        Catch ex As Exception
            mExMessage = ex.Message
            res = False
        End Try

        Return res

    End Function

    ''' <summary>
    ''' Sends one alarm mail with subject mSoggetto and the caller's text as body. It returns True
    ''' even when the schedule blocks the send, so only a thrown error gives False.
    ''' </summary>
    Private Function MyInvio(ByVal emailClient As SmtpClient, ByVal MyMail As cSingleMail, ByVal text As String) As Boolean
        Dim res As Boolean = True

        Try
            Dim InviaMail As Boolean = False

            ' ReperibileAdesso is only checked when the schedule option is on; otherwise the mail
            ' always goes out.
            If mAbilitaOrario Then
                If MyMail.Orario.ReperibileAdesso Then
                    InviaMail = True
                Else
                    InviaMail = False
                End If
            Else
                InviaMail = True
            End If
            If InviaMail Then
                emailClient.Send(New MailMessage(mSenderAccount, MyMail.Indirizzo, mSoggetto, text))
            End If
        Catch e As Exception
            mExMessage = e.Message
            res = False
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Reads the settings in a fixed order, each failure stops the chain with its cGen message in
    ''' mExMessage. Fields read before the failure keep their new values and later ones keep their
    ''' old values, and recipients are only loaded if every setting read succeeded.
    ''' </summary>
    Public Overrides Function CaricaDati() As Boolean
        Dim MyGen As cGen
        Dim res As Boolean
        Dim temp As String = ""
        ' Must use the same key as SalvaDati, or the stored password will not decrypt.
        Dim MyCrypt As New cCrypto("CRYPTO_KEY_PLACEHOLDER")

        res = True
        MyGen = New cGen
        MyGen.ConnectionString = mConnStr

        ' A negative return from LeggiProprieta means the read failed; the value read is taken
        ' into the field passed.
        If MyGen.LeggiProprieta("SenderAccount", mSenderAccount) < 0 Then
            mExMessage = MyGen.ExMessage
            res = False
        ElseIf MyGen.LeggiProprieta("ServerSMTP", mServerSMTP) < 0 Then
            mExMessage = MyGen.ExMessage
            res = False
        Else
            temp = ""
            If MyGen.LeggiProprieta("ServerSMTPPort", temp) < 0 Then
                mExMessage = MyGen.ExMessage
                res = False
            Else
                ' e.g. "587" sets the port to 587, while "" or "abc" leave the previous value.
                If IsNumeric(temp) Then
                    mServerPort = CInt(temp)
                End If
                temp = ""
                If MyGen.LeggiProprieta("AbilitaCredenzialiSMTP", temp) < 0 Then
                    mExMessage = MyGen.ExMessage
                    res = False
                Else
                    ' Only the exact text "True", as written by SalvaDati, turns the option on;
                    ' any other text, including "true", turns it off.
                    If temp = "True" Then
                        mAbilitaCredenziali = True
                    Else
                        mAbilitaCredenziali = False
                    End If
                    If MyGen.LeggiProprieta("SMTPUserName", mUserName) < 0 Then
                        mExMessage = MyGen.ExMessage
                        res = False
                    Else
                        If MyGen.LeggiProprieta("SMTPPassword", mPassword) < 0 Then
                            mExMessage = MyGen.ExMessage
                            res = False
                        Else
                            ' An empty stored password is left empty instead of being decrypted.
                            If mPassword <> "" Then
                                mPassword = MyCrypt.DecryptData(mPassword)
                            End If
                            If MyGen.LeggiProprieta("SMTPDomain", mDomain) < 0 Then
                                mExMessage = MyGen.ExMessage
                                res = False
                            Else
                                If MyGen.LeggiProprieta("IntestazioneMail", mSoggetto) < 0 Then
                                    mExMessage = MyGen.ExMessage
                                    res = False
                                Else
                                    If mSoggetto = "" Then
                                        mSoggetto = "Ralravik Telecontrollo"
                                    End If
                                    If MyGen.LeggiProprieta("CorpoMail", mBody) < 0 Then
                                        mExMessage = MyGen.ExMessage
                                        res = False
                                    Else
                                        If mBody = "" Then
                                            mBody = "%o: Ingresso %i, Allarme %a"
                                        End If
                                        temp = ""
                                        If MyGen.LeggiProprieta("AbilitaOrarioMail", temp) < 0 Then
                                            mExMessage = MyGen.ExMessage
                                            res = False
                                        Else
                                            If temp = "True" Then
                                                mAbilitaOrario = True
                                            Else
                                                mAbilitaOrario = False
                                            End If

                                            If MyGen.LeggiProprieta("MailStSogg", mStSogg) < 0 Then
                                                mExMessage = MyGen.ExMessage
                                                res = False
                                            Else
                                                If mStSogg = "" Then
                                                    mStSogg = "Ralravik Telecontrollo - Stato %o"
                                                End If
                                                If MyGen.LeggiProprieta("MailStForRT", mStForRT) < 0 Then
                                                    mExMessage = MyGen.ExMessage
                                                    res = False
                                                Else
                                                    If mStForRT = "" Then
                                                        mStForRT = "Ingresso %i, Valore %v %u"
                                                    End If
                                                    If MyGen.LeggiProprieta("MailStForDL", mStForDL) < 0 Then
                                                        mExMessage = MyGen.ExMessage
                                                        res = False
                                                    Else
                                                        If mStForDL = "" Then
                                                            mStForDL = "Ingresso %i, Valore %v %u, Ultimo Scarico %o"
                                                        End If

                                                        ' Recipients are read in LM_ID order, and the base
                                                        ' CaricaDati result becomes the result of the whole
                                                        ' load.
                                                        MyBase.SelectQuery = "SELECT * FROM ListaMail order by LM_ID"
                                                        res = MyBase.CaricaDati

                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return res
    End Function

    ''' <summary>
    ''' Writes the settings in the same order CaricaDati reads them and stops at the first failed
    ''' write, leaving earlier writes in place. Recipient rows are only rewritten after every
    ''' setting has been stored.
    ''' </summary>
    Public Overrides Function SalvaDati() As Boolean
        Dim MyGen As cGen
        Dim res As Boolean
        Dim temp As String = ""
        Dim MyCrypt As New cCrypto("CRYPTO_KEY_PLACEHOLDER")

        res = True

        MyGen = New cGen
        MyGen.ConnectionString = Me.ConnectionString
        If MyGen.ScriviProprieta("SenderAccount", mSenderAccount) = False Then
            mExMessage = MyGen.ExMessage
            res = False
        ElseIf MyGen.ScriviProprieta("ServerSMTP", mServerSMTP) = False Then
            mExMessage = MyGen.ExMessage
            res = False
        ElseIf MyGen.ScriviProprieta("ServerSMTPPort", mServerPort.ToString) = False Then
            mExMessage = MyGen.ExMessage
            res = False
        Else
            If mAbilitaCredenziali Then
                temp = "True"
            Else
                temp = "False"
            End If
            If MyGen.ScriviProprieta("AbilitaCredenzialiSMTP", temp) = False Then
                mExMessage = MyGen.ExMessage
                res = False
            ElseIf MyGen.ScriviProprieta("SMTPUserName", mUserName) = False Then
                mExMessage = MyGen.ExMessage
                res = False
            ElseIf MyGen.ScriviProprieta("SMTPPassword", MyCrypt.EncryptData(mPassword)) = False Then
                mExMessage = MyGen.ExMessage
                res = False
            ElseIf MyGen.ScriviProprieta("SMTPDomain", mDomain) = False Then
                mExMessage = MyGen.ExMessage
                res = False
            ElseIf MyGen.ScriviProprieta("IntestazioneMail", mSoggetto) = False Then
                mExMessage = MyGen.ExMessage
                res = False
            ElseIf MyGen.ScriviProprieta("CorpoMail", mBody) = False Then
                mExMessage = MyGen.ExMessage
                res = False
            Else
                If mAbilitaOrario Then
                    temp = "True"
                Else
                    temp = "False"
                End If
                If MyGen.ScriviProprieta("AbilitaOrarioMail", temp) = False Then
                    mExMessage = MyGen.ExMessage
                    res = False
                ElseIf MyGen.ScriviProprieta("MailStSogg", mStSogg) = False Then
                    mExMessage = MyGen.ExMessage
                    res = False
                ElseIf MyGen.ScriviProprieta("MailStForRT", mStForRT) = False Then
                    mExMessage = MyGen.ExMessage
                    res = False
                ElseIf MyGen.ScriviProprieta("MailStForDL", mStForDL) = False Then
                    mExMessage = MyGen.ExMessage
                    res = False
                Else


                    ' These tell the base SalvaDati which delete statement, insert procedures and
                    ' group parameter to use; the integer parameter type matches
                    ' ValoreParametroInt.
                    MyBase.Deletequery = "delete from ListaMail"
                    MyBase.StoredProcedure = "insert_ListaMail"
                    MyBase.Parametro = "@Mail"
                    MyBase.StoredProcedureGruppi = "INSERT_MAILGRUPPI"
                    MyBase.TipoParametro = TIPO_PARAMETRO.TP_INTEGER
                    res = MyBase.SalvaDati
                End If
            End If
        End If
        Return res
    End Function


    Protected Overrides Sub CompilaParametri(ByVal p As cSingleMail, ByVal Comm As System.Data.SqlClient.SqlCommand)
        'Eseguo i parametri della stored procedure
        Dim Prm As SqlParameter
        Dim i As Integer
        Prm = Comm.Parameters.Add("@ID", SqlDbType.SmallInt)
        Prm.Value = p.ID
        Prm = Comm.Parameters.Add("@Ind", SqlDbType.VarChar, 100)
        Prm.Value = p.Indirizzo
        Prm = Comm.Parameters.Add("@Nome", SqlDbType.VarChar, 100)
        Prm.Value = p.Nome
        Prm = Comm.Parameters.Add("@Attivo", SqlDbType.Bit)
        Prm.Value = p.Attivo
        ' Adds one reachability value per weekday, e.g. i = 0 adds @RepDo with Orario.Giorno(0).
        For i = 0 To 6

            Prm = Comm.Parameters.Add("@Rep" & mGio(i), SqlDbType.Int)
            Prm.Value = p.Orario.Giorno(i)
        Next

    End Sub

    Protected Overrides Sub SalvaGruppi(ByVal p As cSingleMail, ByVal sqlTran As SqlTransaction, ByVal cnn As SqlConnection)
        MyBase.SalvaGruppi(p, sqlTran, cnn)
    End Sub

    ''' <summary>
    ''' Reverse of CompilaParametri: fills a recipient from one ListaMail row, trimming address and
    ''' name; a DBNull in ID, Attivo or a day column would make the conversion throw.
    ''' </summary>
    Protected Overrides Sub RiempiCampi(ByVal p As cSingleMail, ByVal myRow As System.Data.DataRow)
        Dim i As Integer

        With p


            .ID = CShort(myRow("LM_ID"))
            .Indirizzo = myRow("LM_Indirizzo").ToString.Trim
            .Nome = myRow("LM_Nome").ToString.Trim
            .Attivo = CBool(myRow("LM_Attivo"))
            ' Reads columns LM_RepDo to LM_RepSa into the same Giorno indexes CompilaParametri
            ' writes from.
            For i = 0 To 6
                .Orario.Giorno(i) = CInt(myRow.Item("LM_Rep" & mGio(i)))
            Next
        End With

    End Sub

    ''' <summary>
    ''' CampoGruppo must be set before the base call so it knows which column holds the group id.
    ''' </summary>
    Protected Overrides Sub CaricaGruppi(ByVal cnn As System.Data.SqlClient.SqlConnection)
        MyBase.CampoGruppo = "MG_Gruppo"
        MyBase.CaricaGruppi(cnn)
    End Sub

    ''' <summary>
    ''' Removes all group links of one recipient by its numeric ID before they are written again.
    ''' </summary>
    Protected Overrides Function DeleteQueryGruppi(ByVal p As cSingleMail) As String
        Return "delete from MailGruppi where MG_Mail = " & p.ID
    End Function

    Protected Overrides Function QueryGruppi(ByVal p As cSingleMail) As String
        ' Only links to groups with GR_Attivo true are loaded, so links to inactive groups are not
        ' in memory.
        Return "SELECT * FROM MailGruppi inner join Gruppi on MG_Gruppo=GR_ID where MG_Mail='" & p.ID & "' and GR_Attivo='true'"
    End Function

    Protected Overrides Function ValoreParametroInt(ByVal p As cSingleMail) As Short
        Return p.ID
    End Function

    Protected Overrides Function ValoreParametroStr(ByVal p As cSingleMail) As String
        Return p.ID.ToString
    End Function

    ''' <summary>
    ''' Replaces the body and the three status templates with the texts for the current language.
    ''' Nothing changes if the section is missing. Whichever of this and CaricaDati runs last
    ''' decides the final texts, and the alarm subject is never replaced here.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        If Lang.SetSection("cInvioMail") Then
            mBody = Lang.CercaVoce("Body", mBody)
            mStSogg = Lang.CercaVoce("StSogg", mStSogg)
            mStForRT = Lang.CercaVoce("StForRT", mStForRT)
            mStForDL = Lang.CercaVoce("StForDL", mStForDL)
        End If
    End Sub
End Class
