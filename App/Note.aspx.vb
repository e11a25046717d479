' Popup page where an operator adds a note to an alarm and accepts it by queuing a command. The
' alarm number arrives in the query string on load and is kept in session. The OK click reads it
' back, checks it against the active-alarm configuration, inserts an acceptance command carrying
' input, alarm type, alarm, user and note, then polls that command until it finishes or times out.
' Depending on the result it shows a message and closes the popup, or closes it and resubmits the
' opener page. Translation runs in Init, so Load appends the alarm number to already translated
' texts.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Web.UI

Partial Public Class Note
    Inherits System.Web.UI.Page
    Implements ClassiBase.ILanguage

    ''' <summary>
    ''' Set in Page_Init from the page's master; the click handler does nothing if it is Nothing.
    ''' </summary>
    Dim MyMaster As MasterPopup
    Dim MyAl As Integer
    ''' <summary>
    ''' Default messages, replaced by UpdateLanguage when the language file has a matching entry.
    ''' </summary>
    Dim mErrAll As String = "Errore nel caricamento allarme"
    Dim mCommNonEs As String = "Comando non eseguito"
    Dim mErrComm As String = "Errore nell'esecuzione del comando"

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        ' Must come before UpdateLanguage, which needs the master's language object; doing this in
        ' Init translates Title and Label1 before Page_Load appends the alarm number to them.
        MyMaster = CType(Me.Master, MasterPopup)
        ' traduzione della pagina
        If Not (MyMaster.MyGlobal.mLang Is Nothing) Then
            UpdateLanguage(MyMaster.MyGlobal.mLang)
        End If
    End Sub

    ' *************************************************************
    ' *************************************************************
    ' *************************************************************
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim mRic


        ' *******************
        ' *** allarme
        ' *******************

        mRic = Context.Request("Alarm")
        ' A missing or non-numeric Alarm leaves title, label and session untouched, so the OK
        ' click reports the load error unless an earlier request stored a value under the same
        ' key.
        If IsNumeric(mRic) = True Then
            MyAl = CInt(mRic)

            Title = Title & " " & MyAl
            ' Label1 text survives postbacks in view state, so appending only on the first request
            ' avoids repeating the number; Title is appended on every request.
            If Not IsPostBack Then
                Label1.Text = Label1.Text & " " & MyAl
            End If

            tbNote.Focus()

            ' salva dati in sessione
            Session("MyAll" & Page.ClientID) = MyAl

        End If

    End Sub

    ' ************************************************
    ' evento click sul pulsante ok
    ' ************************************************
    Protected Sub bOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bOk.Click
        Dim MyAlarmList As ModuloAllarmi.cListaAllarmiAttivi
        Dim Allarme As ModuloAllarmi.cAllarme

        Dim mComando As Long
        Dim mParam() As Object
        Dim mCom As ModuloGestioneComandi.cComandi
        Dim mRes As Integer
        Dim mCont As Integer

        Dim myUtente As GestioneUtenti.cUtente

        If MyMaster Is Nothing Then Exit Sub

        ' *******************************
        ' Controllo Parametri richiamo
        ' *******************************
        If Session("MyAll" & Page.ClientID) Is Nothing Then
            MyMaster.MyGlobal.VisMess(mErrAll, Me.GetType(), Me.Page)
            CloseWindow()
            Exit Sub
        Else
            ' The alarm is taken from session, not from the query string, so it matches what
            ' Page_Load stored.
            MyAl = CInt(Session("MyAll" & Page.ClientID))
        End If

        ' *******************
        ' leggo config X allarme
        ' *******************
        MyAlarmList = New ModuloAllarmi.cListaAllarmiAttivi()
        MyAlarmList.ConnectionString = MyMaster.MyGlobal.gConnStrConf

        MyAlarmList.CaricaDati()

        ' The alarm must be among the types loaded from the configuration database, otherwise the
        ' popup closes without sending anything.
        If MyAlarmList.Tipi.Contains(MyAl) = False Then
            MyMaster.MyGlobal.VisMess("Error loading alarm", Me.GetType(), Me.Page)
            CloseWindow()
            Exit Sub
        End If
        Allarme = CType(MyAlarmList.Tipi(MyAl), ModuloAllarmi.cAllarme)

        ' **************************
        ' invio comando
        ' **************************
        mCom = New ModuloGestioneComandi.cComandi()
        mCom.ConnectionString = MyMaster.MyGlobal.gConnStrConf

        ' inserisco comando e parametri. 
        ' leggo l'utente
        myUtente = New GestioneUtenti.cUtente()
        ' Falls back to an empty user object when no one is logged in, so parameter 3 is never
        ' Nothing.
        If Not MyMaster.MyGlobal.gUtente Is Nothing Then
            myUtente = MyMaster.MyGlobal.gUtente
        End If

        mComando = 0
        mComando = -1
        ' Five slots, indices 0 to 4.
        ReDim mParam(4)
        mParam(0) = Allarme.Ingresso
        mParam(1) = ConfigurazioneCanali.VariabiliGlobali.StringaTipoAllarme(Allarme.TipoAllarme)
        mParam(2) = MyAl
        mParam(3) = myUtente
        ' The note is trimmed and capped at 200 characters: a 250-character note is sent as its
        ' first 200.
        If tbNote.Text.Trim.Length > 200 Then
            mParam(4) = tbNote.Text.Trim.Substring(0, 200)
        Else
            mParam(4) = tbNote.Text.Trim
        End If
        mComando = mCom.InserisciComando(ModuloGestioneComandi.cComando.TIPO_COMANDO.TC_ACCETTAZIONE_ALLARME, mParam)
        ' A negative id means the command was not inserted; the popup stays open showing the
        ' error.
        If mComando < 0 Then
            MyMaster.MyGlobal.VisMess(mErrComm, Me.GetType(), Me.Page)
            Exit Sub
        End If

        ' risultato comando
        mCont = 0
        ' Polls once a second while the result is positive; with gShortCommandTimeout = 5 the loop
        ' sleeps 6 times, so about 6 seconds and 7 checks, before giving up without an error.
        mRes = mCom.ControllaComando(mComando)
        While mRes > 0
            If mCont > MyMaster.MyGlobal.gShortCommandTimeout Then
                ' se timeout non do messaaggio d'errore
                Exit While
            End If
            Threading.Thread.Sleep(1000)
            mCont = mCont + 1

            mRes = mCom.ControllaComando(mComando)
        End While
        Select Case mRes
            Case Is < 0
                ' errore 
                MyMaster.MyGlobal.VisMess(mErrComm, Me.GetType(), Me.Page)
                CloseWindow()
            ' Reached only on timeout, because the loop ends early only for results of zero or
            ' less; other positive values left at timeout fall to Case Else.
            Case 1
                ' comando NON eseguito
                ' probabilmento rete locale "fuori servizio"
                MyMaster.MyGlobal.VisMess(mCommNonEs, Me.GetType(), Me.Page)
                CloseWindow()
            ' Zero, or a positive value other than 1 left at timeout, counts as success.
            Case Else
                ' comando OK
                ' refresho Master
                ' non ricarico la pagina sotto CHE SI VEDE IL REFRESH se ci sono errori
                CloseAndRefresh()
        End Select

    End Sub

    Private Sub CloseWindow()
        Dim cs As ClientScriptManager = Page.ClientScript

        ' se è già registrato lo script lo dò per scontato!
        If cs.IsClientScriptBlockRegistered("Close") = True Then
            Exit Sub
        End If

        Dim csvbname As String
        Dim cstext As String
        Dim csvbtext As StringBuilder

        csvbname = "Close"
        csvbtext = New StringBuilder()
        ' Registered with script tags (last argument True), so the popup closes itself as soon as
        ' the response is rendered.
        csvbtext.AppendLine("window.close();")

        cstext = csvbtext.ToString()
        ' scrivo procedure
        cs.RegisterClientScriptBlock(Me.GetType(), csvbname, cstext, True)

    End Sub
    Private Sub CloseAndRefresh()
        Dim cs As ClientScriptManager = Page.ClientScript

        ' se è già registrato lo script lo dò per scontato!
        If cs.IsClientScriptBlockRegistered("CloseRefresh") = True Then
            Exit Sub
        End If

        Dim csvbname As String
        Dim cstext As String
        Dim csvbtext As StringBuilder

        csvbname = "CloseRefresh"
        csvbtext = New StringBuilder()
        ' Resubmits the opener's first form so the calling page reloads through a postback; the
        ' check skips this when the opener has no form, and the popup closes either way.
        csvbtext.AppendLine("if (window.opener.document.forms[0]) {")
        csvbtext.AppendLine("window.opener.document.forms[0].submit();")
        csvbtext.AppendLine("}")
        csvbtext.AppendLine("window.close();")

        cstext = csvbtext.ToString()
        ' scrivo procedure
        cs.RegisterClientScriptBlock(Me.GetType(), csvbname, cstext, True)

    End Sub

    Public Sub UpdateLanguage(Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        ' Each lookup passes the current text as default, so missing entries keep the markup or
        ' Italian text.
        If Lang.SetSection("Note") = True Then
            mErrAll = Lang.CercaVoce("ErrAll", mErrAll)
            mCommNonEs = Lang.CercaVoce("CommNonEs", mCommNonEs)
            mErrComm = Lang.CercaVoce("ErrComm", mErrComm)

            Title = Lang.CercaVoce("Title", Title)
            Label1.Text = Lang.CercaVoce("Label1", Label1.Text)
        End If

        If Lang.SetSection("Note") = True Then
            bCancel.Text = Lang.CercaVoce("bCancel", bCancel.Text)
        End If


    End Sub

End Class
