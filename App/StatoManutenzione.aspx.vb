' Shows the log of maintenance and calibration state changes for inputs and outputs, filtered by a
' date range, a probe type and an ID. It also lets the user change those two states for one input
' or output, and export the filtered log as a report. On the first request SqlDataSource1_Load
' fills the lists and default dates, and on every request it calls CaricaDati to rebuild the
' grid's SELECT before binding. In the edit panel SelTipo fills the IDs and calls SelID, which
' loads the stored states into the check boxes and into iManut/iCalibr; bOkPar_Click compares
' against these, queues a command and waits for it. Esporta builds a collection through
' PopolaReport and ScriviElementoColl and streams it through cEsporta, using texts that
' UpdateLanguage replaces at Init.
Imports ClassiBase
Imports ConfigurazioneCanali
Imports System.Web.UI.WebControls

Partial Public Class StatoManutenzione
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState, _
                ClassiBase.ILanguage
    ''' <summary>
    ''' Set in Page_Init; every handler below reaches the shared settings, the user and the message
    ''' display through it, so none may run before Init.
    ''' </summary>
    Dim MyMaster As MasterPopup
    Private mCerca As Boolean
    ''' <summary>
    ''' Both lists are reloaded from the configuration database before each use, so they always
    ''' reflect the current stored state and not a copy kept between requests.
    ''' </summary>
    Dim mListaIngressi As New cListaIngressi
    Dim mListaUscite As New cConfUscite
#Region "DICHIARAZIONI"
    ''' <summary>
    ''' Created by Esporta before it calls PopolaReport, which writes formulas and summary info into
    ''' it, so PopolaReport must not be called alone.
    ''' </summary>
    Dim MyRep As CrystalDecisions.CrystalReports.Engine.ReportDocument
    ''' <summary>
    ''' Running key counter for the export collection; PopolaReport resets it to 1 and
    ''' ScriviElementoColl increments it after each row.
    ''' </summary>
    Dim mNumElemento As Integer = 0
    ''' <summary>
    ''' Used both as the first item text of the filter lists and as the value compared against them,
    ''' so both uses must see the same translated text. Init translates it before Load adds the
    ''' items.
    ''' </summary>
    Dim mTutti As String = "TUTTI"
#Region "MESSAGGI"
    ''' <summary>
    ''' Default texts; UpdateLanguage replaces each one that the current language section defines.
    ''' </summary>
    Dim mInInv As String = "Data di Inizio non valida!"
    Dim mFineInv As String = "Data di Fine non valida!"
    Dim mErrComm As String = "Errore nell'esecuzione del comando"
    Dim mCommNonEs As String = "Comando non eseguito"
    Dim mDal As String = "Dal "
    Dim mAl As String = " al "
    Dim mFileStr As String = "StatoInOut"
    Dim mErrExp As String = "Errore nell'esportazione. "
    Dim mTipoStr As String = ", tipo sonda: "
    Dim mIDStr As String = ", ID: "
    Dim mRepTitle As String = "Ralravik Telecontrollo - Stato Ingressi/Uscite"
    Dim mUtenteStr As String = "UTENTE: "
#End Region
#End Region
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
#Region "PROPRIETA'"
    ''' <summary>
    ''' Kept in ViewState so the maintenance state read by SelID survives until the OK postback; it
    ''' reads False when never set.
    ''' </summary>
    Public Property iManut() As Boolean
        Get
            If ViewState("Manut") Is Nothing Then
                Return False
            Else
                Return CBool(ViewState("Manut"))
            End If
        End Get
        Set(ByVal Value As Boolean)
            ViewState("Manut") = Value
        End Set
    End Property
    ''' <summary>
    ''' Calibration counterpart of iManut, with the same ViewState lifetime and the same False
    ''' default.
    ''' </summary>
    Public Property iCalibr() As Boolean
        Get
            If ViewState("Calibr") Is Nothing Then
                Return False
            Else
                Return CBool(ViewState("Calibr"))
            End If
        End Get
        Set(ByVal Value As Boolean)
            ViewState("Calibr") = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Runs before Load, so translated texts such as mTutti and the grid headers are in place
    ''' before the lists are filled and the report copies the headers.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        MyMaster = CType(Master, MasterPopup)
        If Not MyMaster.MyGlobal.mLang Is Nothing Then
            UpdateLanguage(MyMaster.MyGlobal.mLang)
        End If
        ' The first grid column is the timestamp; for example a date format "dd/MM/yyyy" gives the
        ' format string "{0:dd/MM/yyyy HH:mm:ss}".
        CType(GridView1.Columns(0), BoundField).DataFormatString = "{0:" & MyMaster.MyGlobal.mDateFormat & " HH:mm:ss}"
    End Sub
    ''' <summary>
    ''' Sends the user to the login page when the maintenance setting is off; passing True ends the
    ''' response there, so nothing below runs.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If MyMaster.MyGlobal.gManutenzione Then
            If Not IsPostBack Then
                If MyMaster.MyGlobal.gAbUtenti Then
                    ' Only levels above LU_OPERATORE may open the state change; without user
                    ' management the button is always enabled.
                    If MyMaster.MyGlobal.gUtente.Livello > GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_OPERATORE Then
                        bModStato.Enabled = True
                    Else
                        bModStato.Enabled = False
                    End If
                Else
                    bModStato.Enabled = True
                End If
            End If
        Else
            Response.Redirect("Login.aspx", True)
        End If
    End Sub

    ''' <summary>
    ''' Only builds the SQL text for SqlDataSource1; the grid binds it later. If either date box
    ''' doesn't parse, it shows a message and returns without touching SelectCommand.
    ''' </summary>
    Private Sub CaricaDati()
        Dim mWhere As String = ""
        Dim mTipoFind As String = ""
        Dim mIdFind As String = ""
        Dim mPrimo As Boolean = True
        Dim mInizio As String
        Dim mFine As String
        Dim mDataIn As Date
        Dim mDataFin As Date

        If IsDate(Trim(tbDa.Text)) Then
            mDataIn = CDate(Trim(tbDa.Text))
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mInInv)
            Exit Sub
        End If
        If IsDate(Trim(tbA.Text)) Then
            mDataFin = CDate(Trim(tbA.Text))
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mFineInv)
            Exit Sub
        End If

        ' The custom format writes the year first, then the day, then the month. In a custom
        ' format ':' becomes the culture's time separator, so on cultures that use '.' the Replace
        ' restores the colons.
        mInizio = Format(mDataIn, "yyyy-dd-MM HH:mm:ss")
        mInizio = mInizio.Replace(".", ":")
        mFine = Format(mDataFin, "yyyy-dd-MM HH:mm:ss")
        mFine = mFine.Replace(".", ":")

        ' Both ends of the range are inclusive.
        mWhere = " where SN_Tempo>='" + mInizio + "' and SN_Tempo<='" + mFine + "' "
        Dim mIng As cMainIngresso
        Dim mUsc As cUscita
        ' Item 0 of the type list is the "all" entry, so item i+1 stands for StringaTipoSonda(i);
        ' for example list index 2 gives SN_TipoSonda=1.
        If Not ddlTipoSonda.Text.Trim = mTutti Then
            mTipoFind = " and SN_TipoSonda=" & (ddlTipoSonda.SelectedIndex - 1) & " "
        End If
        ' With "all" selected, IDs are restricted only when groups are enabled and the user is not
        ' an unforced member of group "1". It lists every input, then every output, whose groups
        ' the user belongs to, for example " and (SN_ID='A' or SN_ID='B')". mPrimo opens the
        ' parenthesis on the first match.
        If ddlID.Text.Trim = mTutti Then
            If MyMaster.MyGlobal.gAbGruppi Then
                If Not (MyMaster.MyGlobal.gUtente.Gruppi.Contains("1") And Not MyMaster.MyGlobal.gUtente.ForzaGruppo) Then
                    mListaIngressi.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                    mListaIngressi.CaricaDati()
                    For Each mIng In mListaIngressi.Tipi.Values
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(mIng.Gruppi) Then
                            If mPrimo Then
                                mPrimo = False
                                mIdFind = " and (SN_ID='" & Replace(mIng.ID, "'", "''") & "'"
                            Else
                                mIdFind = mIdFind & " or SN_ID='" & Replace(mIng.ID, "'", "''") & "'"
                            End If
                        End If
                    Next
                    mListaUscite.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                    mListaUscite.CaricaDati()
                    For Each mUsc In mListaUscite.Tipi.Values
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(mUsc.Gruppi) Then
                            If mPrimo Then
                                mPrimo = False
                                mIdFind = " and (SN_ID='" & Replace(mUsc.ID, "'", "''") & "'"
                            Else
                                mIdFind = mIdFind & " or SN_ID='" & Replace(mUsc.ID, "'", "''") & "'"
                            End If
                        End If
                    Next
                    ' When no sensor matches, a condition on an empty ID replaces the list, so the
                    ' ID condition is never just dropped; otherwise the open parenthesis is
                    ' closed.
                    If mIdFind = "" Then
                        mIdFind = " and SN_ID=''"
                    Else
                        mIdFind = mIdFind & ")"
                    End If
                End If
            End If
        Else
            ' A single chosen ID is compared directly; single quotes are doubled so the ID stays
            ' inside the SQL literal.
            mIdFind = " and SN_ID='" & Replace(ddlID.Text.Trim, "'", "''") & "' "
        End If

        ' The join with Utenti supplies the user name shown in the last column; rows come newest
        ' first unless the grid re-sorts them.
        SqlDataSource1.SelectCommand = "SELECT [SN_Tempo],[SN_TipoSonda],[SN_ID],[SN_Campo],[SN_Valore],[US_Nome] FROM [StatoManutenzione] inner join [Utenti] on [SN_Utente]=[US_ID] " & mWhere & mTipoFind & mIdFind & "order by [SN_Tempo] desc"
    End Sub

    ''' <summary>
    ''' On the first request it fills the filter, export and edit lists and sets the default range
    ''' of one year back to now. On every request it sets the connection string and rebuilds the
    ''' query, so the grid always binds to the current filters.
    ''' </summary>
    Protected Sub SqlDataSource1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SqlDataSource1.Load
        Dim mI As Integer
        If Not IsPostBack Then
            ddlTipoSonda.Items.Clear()
            ddlTipoSonda.Items.Add(mTutti)
            ' The list order must match the type codes, because CaricaDati and PopolaReport map
            ' positions back to codes by subtracting 1.
            For mI = 0 To ManutenzioneSonde.VariabiliGlobali.StringaTipoSonda.Length - 1
                ddlTipoSonda.Items.Add(ManutenzioneSonde.VariabiliGlobali.StringaTipoSonda(mI))
            Next
            ddlID.Items.Clear()
            ddlID.Items.Add(mTutti)

            ddlEsporta.Items.Clear()
            ddlEsporta.Items.Add("Excel")
            ddlEsporta.Items.Add("Word")
            ddlEsporta.Items.Add("PDF")
            ddlEsporta.Items.Add("RTF")
            'gestione date
            tbDa.Text = Format(Now.AddYears(-1), MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
            tbA.Text = Format(Now, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
            Dim mTS As String = Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.TimeSeparator
            CalendarExtender1.Format = MyMaster.MyGlobal.mDateFormat & " HH:mm:ss".Replace(":", mTS)
            CalendarExtender2.Format = MyMaster.MyGlobal.mDateFormat & " HH:mm:ss".Replace(":", mTS)
            ddlModTipo.Items.Clear()
            For mI = 0 To ManutenzioneSonde.VariabiliGlobali.StringaTipoSonda.Length - 1
                ddlModTipo.Items.Add(ManutenzioneSonde.VariabiliGlobali.StringaTipoSonda(mI))
            Next
            ddlModID.Items.Clear()
            ' Fills the edit ID list for the initial type (index 0, inputs) and, through SelID,
            ' sets the check boxes for its first ID.
            SelTipo()
        End If
        SqlDataSource1.ConnectionString = MyMaster.MyGlobal.gConnStrConf
        CaricaDati()
    End Sub

    ''' <summary>
    ''' Rows exist only after data binding, so the code-to-text conversion is done here, just before
    ''' rendering.
    ''' </summary>
    Protected Sub GridView1_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.PreRender
        ColoraRighe()
    End Sub
    Private Sub ColoraRighe()
        Dim Riga As GridViewRow
        For Each Riga In GridView1.Rows
            ' Cells 1 and 3 hold the numeric probe type and field codes from the query; each is
            ' replaced by its text from the global string arrays, indexed by the code.
            Riga.Cells(1).Text = ManutenzioneSonde.VariabiliGlobali.StringaTipoSonda(CInt(Riga.Cells(1).Text))
            Riga.Cells(3).Text = ManutenzioneSonde.VariabiliGlobali.StringaTipoCampo(CInt(Riga.Cells(3).Text))
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the ID filter list for the chosen type: index 0 (all) adds no IDs, 1 adds the
    ''' inputs and 2 the outputs. With groups enabled, only sensors whose groups the user belongs to
    ''' are added.
    ''' </summary>
    Protected Sub ddlTipoSonda_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlTipoSonda.SelectedIndexChanged
        Dim mIng As cMainIngresso
        Dim mUsc As cUscita

        ddlID.Items.Clear()
        ddlID.Items.Add(mTutti)
        Select Case ddlTipoSonda.SelectedIndex
            Case 0

            Case 1
                mListaIngressi.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                mListaIngressi.CaricaDati()
                For Each mIng In mListaIngressi.Tipi.Values
                    If MyMaster.MyGlobal.gAbGruppi Then
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(mIng.Gruppi) Then
                            ddlID.Items.Add(mIng.ID)
                        End If
                    Else
                        ddlID.Items.Add(mIng.ID)
                    End If
                Next
            Case 2
                mListaUscite.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                mListaUscite.CaricaDati()
                For Each mUsc In mListaUscite.Tipi.Values
                    If MyMaster.MyGlobal.gAbGruppi Then
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(mUsc.Gruppi) Then
                            ddlID.Items.Add(mUsc.ID)
                        End If
                    Else
                        ddlID.Items.Add(mUsc.ID)
                    End If
                Next
        End Select
        ' The list always starts with the "all" entry, which is selected so the ID filter resets
        ' whenever the type changes.
        If ddlID.Items.Count > 0 Then
            ddlID.SelectedIndex = 0
        Else
            ddlID.Text = ""
            ddlID.SelectedIndex = -1
        End If
    End Sub
    ''' <summary>
    ''' Moves the grid back to its first page, since the rebuilt query may have fewer pages. mCerca
    ''' keeps a second call in the same request from doing it again.
    ''' </summary>
    Private Sub Cerca()
        If mCerca Then

        Else
            mCerca = True
            If GridView1.PageCount > 0 Then
                GridView1.PageIndex = 0
            End If
        End If
    End Sub

    Protected Sub bCerca_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bCerca.Click
        Cerca()
    End Sub

    Protected Sub ddlModTipo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SelTipo()
    End Sub

    Protected Sub ddlModID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SelID()
    End Sub
    ''' <summary>
    ''' The edit type list has no "all" entry, so index 0 is inputs and 1 is outputs, and this index
    ''' is sent unchanged as the type in bOkPar_Click. It ends with SelID so the check boxes always
    ''' match the newly selected ID.
    ''' </summary>
    Private Sub SelTipo()
        Dim mIng As cMainIngresso
        Dim mUsc As cUscita
        ddlModID.Items.Clear()
        Select Case ddlModTipo.SelectedIndex
            Case 0
                If Not mListaIngressi Is Nothing Then
                    mListaIngressi.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                    mListaIngressi.CaricaDati()
                End If
                For Each mIng In mListaIngressi.Tipi.Values
                    If MyMaster.MyGlobal.gAbGruppi Then
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(mIng.Gruppi) Then
                            ddlModID.Items.Add(mIng.ID)
                        End If
                    Else
                        ddlModID.Items.Add(mIng.ID)
                    End If
                Next
            Case 1
                If Not mListaUscite Is Nothing Then
                    mListaUscite.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                    mListaUscite.CaricaDati()
                End If
                For Each mUsc In mListaUscite.Tipi.Values
                    If MyMaster.MyGlobal.gAbGruppi Then
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(mUsc.Gruppi) Then
                            ddlModID.Items.Add(mUsc.ID)
                        End If
                    Else
                        ddlModID.Items.Add(mUsc.ID)
                    End If
                Next
        End Select
        ' An empty ID list leaves SelectedIndex at -1, which makes SelID disable the check boxes.
        If ddlModID.Items.Count > 0 Then
            ddlModID.SelectedIndex = 0
        Else
            ddlModID.Text = ""
            ddlModID.SelectedIndex = -1
        End If
        SelID()
    End Sub
    ''' <summary>
    ''' Reloads the list so the check boxes show the state now stored, and copies that state into
    ''' iManut/iCalibr as the baseline for bOkPar_Click. An ID that is no longer configured disables
    ''' the boxes.
    ''' </summary>
    Private Sub SelID()
        If ddlModID.SelectedIndex >= 0 Then

            Select Case ddlModTipo.SelectedIndex
                Case 0
                    If Not mListaIngressi Is Nothing Then
                        mListaIngressi.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                        mListaIngressi.CaricaDati()
                    End If
                    If mListaIngressi.Tipi.Contains(ddlModID.SelectedItem.ToString) Then
                        Dim mIng As cMainIngresso
                        mIng = mListaIngressi.Tipi(ddlModID.SelectedItem.ToString)
                        AbilitaCheckBox(True)
                        ' cbAbilitato only mirrors the stored value: AbilitaCheckBox never changes
                        ' its Enabled state and bOkPar_Click never sends it.
                        cbAbilitato.Checked = mIng.Abilitato
                        iManut = mIng.InManutenzione
                        iCalibr = mIng.InCalibrazione
                        cbManut.Checked = mIng.InManutenzione
                        cbCal.Checked = mIng.InCalibrazione
                    Else
                        AbilitaCheckBox(False)
                    End If
                Case 1
                    If Not mListaUscite Is Nothing Then
                        mListaUscite.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                        mListaUscite.CaricaDati()
                    End If
                    If mListaUscite.Tipi.Contains(ddlModID.SelectedItem.ToString) Then
                        Dim mUsc As cUscita
                        mUsc = mListaUscite.Tipi(ddlModID.SelectedItem.ToString)
                        AbilitaCheckBox(True)
                        cbAbilitato.Checked = mUsc.Abilitato
                        iManut = mUsc.InManutenzione
                        iCalibr = mUsc.InCalibrazione
                        cbManut.Checked = mUsc.InManutenzione
                        cbCal.Checked = mUsc.InCalibrazione
                    Else
                        AbilitaCheckBox(False)
                    End If
            End Select
        Else
            AbilitaCheckBox(False)
        End If
    End Sub
    ''' <summary>
    ''' With user management on, supervisors, maintainer-calibrators and administrators may change
    ''' both states, maintainers only maintenance and calibrators only calibration. Any other level
    ''' leaves Enabled as it was. Without user management both boxes are enabled.
    ''' </summary>
    Private Sub AbilitaCheckBox(ByVal Ab As Boolean)
        If Ab Then
            If MyMaster.MyGlobal.gAbUtenti Then
                Select Case MyMaster.MyGlobal.gUtente.Livello
                    Case GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_SUPERVISORE, _
                        GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_MANUTENTORE_CALIBRATORE, _
                        GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_AMMINISTRATORE
                        cbManut.Enabled = True
                        cbCal.Enabled = True
                    Case GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_MANUTENTORE
                        cbManut.Enabled = True
                        cbCal.Enabled = False
                    Case GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_CALIBRATORE
                        cbManut.Enabled = False
                        cbCal.Enabled = True
                End Select
            Else
                cbManut.Enabled = True
                cbCal.Enabled = True
            End If
        Else
            cbManut.Enabled = False
            cbCal.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Sends at most one state-change command for the selected input or output, then waits for its
    ''' outcome.
    ''' </summary>
    Protected Sub bOkPar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOkPar.Click
        If ddlModID.SelectedIndex >= 0 And ddlModTipo.SelectedIndex >= 0 Then

            Dim Manut As Boolean = False
            Dim Cal As Boolean = False
            Dim mC As ModuloGestioneComandi.cComandi
            Dim mPar() As Object
            Dim mIDCom As Long
            Dim mEsito As Integer
            Dim i As Integer
            Dim mUtente As New GestioneUtenti.cUtente

            ' Only a check box that differs from the stored state (loaded in SelID or last sent) is
            ' sent; an unchanged one leaves its two slots empty.
            If cbManut.Checked <> iManut Then
                Manut = True
            End If
            If cbCal.Checked <> iCalibr Then
                Cal = True
            End If
            If Manut Or Cal Then
                mC = New ModuloGestioneComandi.cComandi
                mC.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                If Not MyMaster.MyGlobal.gUtente Is Nothing Then
                    mUtente = MyMaster.MyGlobal.gUtente
                End If
                ' Slot layout: 0 type index, 1 ID, 2/3 maintenance field and value, 4/5
                ' calibration field and value, 6 the user. When nobody is logged in, slot 6 holds
                ' a new empty cUtente.
                ReDim mPar(6)
                mPar(0) = ddlModTipo.SelectedIndex
                mPar(1) = ddlModID.SelectedItem.ToString
                If Manut Then
                    mPar(2) = ManutenzioneSonde.cStato.TIPO_CAMPO.TC_MANUTENZIONE
                    mPar(3) = cbManut.Checked
                End If
                If Cal Then
                    mPar(4) = ManutenzioneSonde.cStato.TIPO_CAMPO.TC_CALIBRAZIONE
                    mPar(5) = cbCal.Checked
                End If
                mPar(6) = mUtente
                mIDCom = -1
                mIDCom = mC.InserisciComando(ModuloGestioneComandi.cComando.TIPO_COMANDO.TC_CAMBIA_STATO, mPar)
                ' A negative command ID means the command could not be queued.
                If mIDCom < 0 Then
                    MyMaster.MyGlobal.VisMessMan(Me, mErrComm)
                    Exit Sub
                End If
                ' Polls once a second while the result is positive, sleeping at most
                ' gShortCommandTimeout+1 times; for example, with 5 it sleeps up to 6 times and
                ' checks 7 times.
                i = 0
                mEsito = mC.ControllaComando(mIDCom)
                While mEsito > 0
                    If i > MyMaster.MyGlobal.gShortCommandTimeout Then
                        Exit While
                    End If
                    Threading.Thread.Sleep(1000)
                    i = i + 1
                    mEsito = mC.ControllaComando(mIDCom)
                End While
                ' Only a negative result or 1 aborts with a message; any other value goes on to
                ' store the sent states.
                Select Case mEsito
                    Case Is < 0
                        MyMaster.MyGlobal.VisMessMan(Me, mErrComm)
                        Exit Sub
                    Case 1
                        MyMaster.MyGlobal.VisMessMan(Me, mCommNonEs)
                        Exit Sub
                End Select
                ' The sent states become the stored ones, so OK again without a change sends nothing.
                iManut = cbManut.Checked
                iCalibr = cbCal.Checked
                ' Moves the end of the range to now so the log row just written falls inside the
                ' filter, then rebuilds the query.
                tbA.Text = Format(Now, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
                CaricaDati()
            End If
        End If
    End Sub

    Protected Sub bEsporta_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bEsporta.Click
        Esporta()
    End Sub
#Region "ESPORTA"
    ''' <summary>
    ''' Errors while building the report are caught and shown, and the method returns. The export
    ''' itself writes the file into the response and reports failure through its return value and
    ''' ExMessage.
    ''' </summary>
    Public Overloads Sub Esporta()
        Dim MyColl As New Collection
        Dim mExp As New cEsporta
        Try
            MyRep = New ManutenzioneSonde.crStato
            PopolaReport(MyColl)
            MyRep.SetDataSource(MyColl)
            ' Matched against the four fixed, untranslated item texts added in
            ' SqlDataSource1_Load.
            Select Case ddlEsporta.Text
                Case "Excel"
                    mExp.TipoEsporta = cEsporta.TIPO_ESPORTA.Excel
                Case "Word"
                    mExp.TipoEsporta = cEsporta.TIPO_ESPORTA.Word
                Case "PDF"
                    mExp.TipoEsporta = cEsporta.TIPO_ESPORTA.PDF
                Case "RTF"
                    mExp.TipoEsporta = cEsporta.TIPO_ESPORTA.RTF
            End Select
            mExp.MyReportDocument = MyRep
            mExp.FileName = mFileStr
        Catch ex As Exception
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mErrExp & ex.Message)
            Exit Sub
        End Try
        If Not mExp.EsportaWeb(Response) Then
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mErrExp & mExp.ExMessage)
        End If
        MyColl.Clear()
    End Sub
    ''' <summary>
    ''' Reads the data again through cListaStato instead of the grid, so it validates the dates
    ''' itself. It applies the same group filter as CaricaDati and fills MyRep's formulas and
    ''' summary.
    ''' </summary>
    Private Sub PopolaReport(ByVal MyColl As Collection)
        Dim mStato As ManutenzioneSonde.cStato
        Dim mStatoColl As ManutenzioneSonde.cListaStato
        Dim mIng As ConfigurazioneCanali.cMainIngresso
        Dim mUsc As ConfigurazioneCanali.cUscita
        Dim mStr As String
        Dim mOrder As String = ""
        Dim mDataIn As Date
        Dim mDataFin As Date
        Dim Ut As String = ""
        If IsDate(Trim(tbDa.Text)) Then
            mDataIn = CDate(Trim(tbDa.Text))
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mInInv)
            Exit Sub
        End If
        If IsDate(Trim(tbA.Text)) Then
            mDataFin = CDate(Trim(tbA.Text))
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mFineInv)
            Exit Sub
        End If
        mStatoColl = New ManutenzioneSonde.cListaStato
        ' Reapplies the language so the type, field and yes/no texts written into the rows and the
        ' summary match the page.
        If Not MyMaster.MyGlobal.mLang Is Nothing Then
            UpdateLanguage(MyMaster.MyGlobal.mLang)
            mStatoColl.UpdateLanguage(MyMaster.MyGlobal.mLang)
            ManutenzioneSonde.VariabiliGlobali.UpdateLanguage(MyMaster.MyGlobal.mLang)
        End If
        mStatoColl.ConnectionString = MyMaster.MyGlobal.gConnStrConf
        mStatoColl.Inizio = mDataIn
        mStatoColl.Fine = mDataFin
        ' Gives -1 for "all", following the same offset used for the grid filter.
        mStatoColl.TipoSonda = ddlTipoSonda.SelectedIndex - 1
        mStatoColl.Ingresso = ddlID.Text.Trim
        ' Uses the grid's current sort, or newest first like the grid's default query, so the
        ' report keeps the on-screen order.
        If GridView1.SortExpression <> "" Then
            mOrder = " Order By " & GridView1.SortExpression
            If GridView1.SortDirection = SortDirection.Ascending Then
                mOrder = mOrder & " asc"
            Else
                mOrder = mOrder & " desc"
            End If
        Else
            mOrder = " order by SN_Tempo desc"
        End If
        mStatoColl.Sort = mOrder
        mStatoColl.CaricaDati()
        ' The sensor lists are needed only to check groups, so they are loaded only when groups
        ' are enabled.
        If MyMaster.MyGlobal.gAbGruppi Then
            mListaIngressi.ConnectionString = MyMaster.MyGlobal.gConnStrConf
            mListaIngressi.CaricaDati()
            mListaUscite.ConnectionString = MyMaster.MyGlobal.gConnStrConf
            mListaUscite.CaricaDati()
        End If
        ' Keys start again at K1 for each export, so keys are unique within the collection.
        mNumElemento = 1
        For Each mStato In mStatoColl.Tipi.Values
            ' With groups enabled, a row is exported only if the user belongs to the groups of its
            ' input or output. A sensor no longer configured is listed by the grid only for a group
            ' "1" user not forced to a group, who gets no ID filter (see CaricaDati); so here too.
            If MyMaster.MyGlobal.gAbGruppi Then
                If mStato.TipoSonda = ManutenzioneSonde.VariabiliGlobali.TIPO_SONDA.TS_INPUT Then
                    If mListaIngressi.Tipi.ContainsKey(mStato.ID) Then
                        mIng = mListaIngressi.Tipi(mStato.ID)
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(mIng.Gruppi) Then
                            ScriviElementoColl(mStato, MyColl)
                        End If
                    ElseIf MyMaster.MyGlobal.gUtente.Gruppi.Contains("1") And Not MyMaster.MyGlobal.gUtente.ForzaGruppo Then
                        ScriviElementoColl(mStato, MyColl)
                    End If
                Else
                    If mListaUscite.Tipi.ContainsKey(mStato.ID) Then
                        mUsc = mListaUscite.Tipi(mStato.ID)
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(mUsc.Gruppi) Then
                            ScriviElementoColl(mStato, MyColl)
                        End If
                    ElseIf MyMaster.MyGlobal.gUtente.Gruppi.Contains("1") And Not MyMaster.MyGlobal.gUtente.ForzaGruppo Then
                        ScriviElementoColl(mStato, MyColl)
                    End If
                End If
            Else
                ScriviElementoColl(mStato, MyColl)
            End If
        Next
        'Imposto le formule
        For mI As Integer = 0 To 5
            MyRep.DataDefinition.FormulaFields("Campo" & mI + 1).Text = "'" & GridView1.Columns(mI).HeaderText.Replace("'", "''") & "'"
        Next
        mStr = mTutti
        ' The summary shows the type text, or the "all" text when the type is -1.
        If mStatoColl.TipoSonda > -1 Then
            mStr = ManutenzioneSonde.VariabiliGlobali.StringaTipoSonda(mStatoColl.TipoSonda)
        End If
        MyRep.SummaryInfo.ReportComments = mDal & Format(mStatoColl.Inizio, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss") & _
                                            mAl & Format(mStatoColl.Fine, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss") & _
                                            mTipoStr & mStr & mIDStr & mStatoColl.Ingresso
        ' The author is filled in only with user management on and a user logged in; otherwise
        ' only the prefix is written.
        If MyMaster.MyGlobal.gAbUtenti Then
            If Not MyMaster.MyGlobal.gUtente Is Nothing Then
                Ut = MyMaster.MyGlobal.gUtente.Nome
            End If
        End If
        MyRep.SummaryInfo.ReportAuthor = mUtenteStr & Ut
        MyRep.SummaryInfo.ReportTitle = mRepTitle
    End Sub
    ''' <summary>
    ''' Turns the stored codes into the texts the report prints and adds the row under key "K" plus
    ''' the counter. A repeated key would make Collection.Add throw, so the counter is incremented
    ''' after each row.
    ''' </summary>
    Private Sub ScriviElementoColl(ByVal iStato As ManutenzioneSonde.cStato, ByVal MyColl As Collection)
        Dim mStato As New ManutenzioneSonde.cStatoStampa
        With mStato
            .Tempo = iStato.Tempo.ToString(MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
            .TipoSonda = ManutenzioneSonde.VariabiliGlobali.StringaTipoSonda(iStato.TipoSonda)
            .ID = iStato.ID
            .Campo = ManutenzioneSonde.VariabiliGlobali.StringaTipoCampo(iStato.Campo)
            .Valore = ManutenzioneSonde.VariabiliGlobali.SiNo(iStato.Valore)
            .Utente = iStato.Utente
        End With
        MyColl.Add(mStato, "K" & mNumElemento, Nothing, Nothing)
        mNumElemento = mNumElemento + 1
    End Sub
#End Region
    ''' <summary>
    ''' Global probe texts are updated first, even when this page has no section. Each lookup passes
    ''' the current text as its default, so entries missing from the section keep their previous
    ''' value. Grid headers use keys dgwStatoManCol1, dgwStatoManCol2 and so on, one per column.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        Dim i As Integer

        ManutenzioneSonde.VariabiliGlobali.UpdateLanguage(Lang)
        If Not Lang.SetSection("StatoManutenzione") Then
            Exit Sub
        End If
        'Messaggi
        mTutti = Lang.CercaVoce("Tutti", mTutti)
        mInInv = Lang.CercaVoce("InInv", mInInv)
        mFineInv = Lang.CercaVoce("FineInv", mFineInv)
        mCommNonEs = Lang.CercaVoce("CommNonEs", mCommNonEs)
        mErrComm = Lang.CercaVoce("ErrComm", mErrComm)
        mFileStr = Lang.CercaVoce("FileStr", mFileStr)
        mErrExp = Lang.CercaVoce("ErrExp", mErrExp)
        mDal = Lang.CercaVoce("Dal", mDal)
        mAl = Lang.CercaVoce("Al", mAl)
        mTipoStr = Lang.CercaVoce("TipoStr", mTipoStr)
        mIDStr = Lang.CercaVoce("IDStr", mIDStr)
        mRepTitle = Lang.CercaVoce("RepTitle", mRepTitle)
        mUtenteStr = Lang.CercaVoce("UtenteStr", mUtenteStr)
        Label1.Text = Lang.CercaVoce("label1", Label1.Text)
        Label2.Text = Lang.CercaVoce("label2", Label2.Text)
        Label3.Text = Lang.CercaVoce("label3", Label3.Text)
        Label4.Text = Lang.CercaVoce("label4", Label4.Text)
        label5.Text = Lang.CercaVoce("label5", label5.Text)
        Label6.Text = Lang.CercaVoce("label6", Label6.Text)
        Label7.Text = Lang.CercaVoce("label7", Label7.Text)
        Label8.Text = Lang.CercaVoce("label8", Label8.Text)

        Title = Lang.CercaVoce("Title", Title)
        bModStato.ToolTip = Lang.CercaVoce("bModStato", bModStato.ToolTip)

        pStato.GroupingText = Lang.CercaVoce("pStato", pStato.GroupingText)
        bCerca.ToolTip = Lang.CercaVoce("bCerca", bCerca.ToolTip)
        bEsporta.ToolTip = Lang.CercaVoce("bEsporta", bEsporta.ToolTip)
        For i = 0 To GridView1.Columns.Count - 1
            GridView1.Columns(i).HeaderText = Lang.CercaVoce("dgwStatoManCol" & i + 1, GridView1.Columns(i).HeaderText)
        Next
        cbAbilitato.Text = Lang.CercaVoce("cbAbilitato", cbAbilitato.Text)
        cbManut.Text = Lang.CercaVoce("cbManut", cbManut.Text)
        cbCal.Text = Lang.CercaVoce("cbCal", cbCal.Text)
    End Sub


End Class
