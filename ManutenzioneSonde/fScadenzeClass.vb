' Drives a grid editor for deadline records (cScadenza), each tied to an input or output channel
' through TipoSonda and ID. CaricaDati loads the input, output and group lists before the
' deadlines, because AddToGrid checks the current user's group membership against those channels.
' After each grid refresh the collection recomputes the next maintenance and calibration
' deadlines, and four host-supplied labels show them, in red when already past. A snapshot taken
' at load time is compared with a fresh reload at save or close, and changed stored dates raise
' fModificheDlg before anything is written.
Imports System.Windows.Forms
Imports ClassiBase
Imports ConfigurazioneCanali
Imports GestioneUtenti

''' <summary>
''' The generic base supplies the grid (Dgw), MyTableColl, the save flow and the dialog hooks; this
''' class overrides only the deadline-specific steps.
''' </summary>
Public Class fScadenzeClass
    Inherits cFormClassPlus(Of cScadenza, cListaScadenze, ScadenzaDlg, Integer)

    ''' <summary>
    ''' Channel and group lists loaded in CaricaDati; AddToGrid looks up each record's ID in the
    ''' input or output list depending on its TipoSonda.
    ''' </summary>
    Private mListaIngressi As cListaIngressi = New cListaIngressi
    Private mListaUscite As cConfUscite = New cConfUscite
    Private mListaGruppi As cListaGruppi = New cListaGruppi

    ''' <summary>
    ''' Group membership of this user decides which records appear in the grid; the same object is
    ''' handed to every dialog opened by CustomNuovo, CustomModifica and CustomCopia.
    ''' </summary>
    Private mUtente As cUtente = New cUtente
    Public Property Utente() As cUtente
        Get
            Return mUtente
        End Get
        Set(ByVal value As cUtente)
            mUtente = value
        End Set
    End Property

    ''' <summary>
    ''' The four labels belong to the host form and must be assigned before the first RefreshGrid,
    ''' since RefreshProssimeScadenze writes to them without checking for Nothing.
    ''' </summary>
    Private mManutData As Label
    Public Property ManutData() As Label
        Get
            Return mManutData
        End Get
        Set(ByVal value As Label)
            mManutData = value
        End Set
    End Property
    Private mCalData As Label
    Public Property CalData() As Label
        Get
            Return mCalData
        End Get
        Set(ByVal value As Label)
            mCalData = value
        End Set
    End Property

    Private mManutID As Label
    Public Property ManutID() As Label
        Get
            Return mManutID
        End Get
        Set(ByVal value As Label)
            mManutID = value
        End Set
    End Property
    Private mCalID As Label
    Public Property CalID() As Label
        Get
            Return mCalID
        End Get
        Set(ByVal value As Label)
            mCalID = value
        End Set
    End Property

    ''' <summary>
    ''' mUltimaListaScadenze holds the stored deadlines as read at CaricaDati; mNowListaScadenze is
    ''' reloaded at each save or close so CercaModifiche can tell whether stored dates changed in
    ''' between.
    ''' </summary>
    Private mUltimaListaScadenze As cListaScadenze = New cListaScadenze
    Private mNowListaScadenze As cListaScadenze = New cListaScadenze

    ''' <summary>
    ''' Short date pattern of the application culture with a four-digit year cut to two, e.g.
    ''' dd/MM/yyyy becomes dd/MM/yy; every timestamp shown appends " HH:mm:ss" to it.
    ''' </summary>
    Private mDateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")
    ''' <summary>
    ''' Default Italian texts; UpdateLanguage may replace them from the fScadenzeClass section of
    ''' the language object.
    ''' </summary>
    Private mErrIngr As String = "Errore nel caricamento della lista degli ingressi. "
    Private mErrGr As String = "Errore nel caricamento della lista dei gruppi. "
    Private mErrCar As String = "Errore nel caricamento delle scadenze. "
    Private mErrSalva As String = "Errore nel salvataggio delle scadenze. "
    Private mElScad As String = "Elimina la scadenza?"
    Private mNessunaScadenza As String = "Nessuna scadenza"
    Private mScaduta As String = "Scaduta il "
    Private mErrSalvaScad As String = "Errore nel salvataggio delle scadenze: "
    Private mScadPres As String = "Scadenza già presente"

    ''' <summary>
    ''' All helper lists and both snapshots get the same connection string, so they read from the
    ''' same database as the main collection.
    ''' </summary>
    Protected Overrides Sub CustomConnectionString(ByVal iStr As String)
        mListaIngressi.ConnectionString = iStr
        mListaUscite.ConnectionString = iStr
        mListaGruppi.ConnectionString = iStr
        mUltimaListaScadenze.ConnectionString = iStr
        mNowListaScadenze.ConnectionString = iStr
    End Sub

    ''' <summary>
    ''' The first list that fails shows its message and returns False before the deadlines are
    ''' loaded. The input and output lists are assigned to the collection before the base load. The
    ''' baseline snapshot is taken afterwards and its own result is not checked.
    ''' </summary>
    Public Overrides Function CaricaDati() As Boolean
        Dim vRis = mListaIngressi.CaricaDati()
        If Not vRis Then
            MsgBox(mErrIngr & mListaIngressi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
            Return vRis
        End If
        vRis = mListaUscite.CaricaDati()
        If Not vRis Then
            MsgBox(mListaUscite.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
            Return vRis
        End If
        vRis = mListaGruppi.CaricaDati()
        If Not vRis Then
            MsgBox(mErrGr & mListaGruppi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
            Return vRis
        End If
        Me.MyTableColl.ListaIngressi = mListaIngressi
        Me.MyTableColl.ListaUscite = mListaUscite

        vRis = MyBase.CaricaDati

        MyTableColl.CalcolaProssimeScadenze()
        ' Baseline for CercaModifiche; since it is retaken on every load, the reload after a No in
        ' fModificheDlg also resets it.
        mUltimaListaScadenze.CaricaDati()
        Return vRis
    End Function

    ''' <summary>
    ''' Hands the deadline-specific messages to the base class; UpdateLanguage pushes them again
    ''' after translation.
    ''' </summary>
    Public Sub New()
        MyBase.ErrCarica = mErrCar
        MyBase.ErrSalva = mErrSalva
        MyBase.StringElimina = mElScad
    End Sub

    ''' <summary>
    ''' Reloads the stored deadlines; if a stored date changed since the last load, fModificheDlg
    ''' decides: OK saves anyway, No discards local edits by reloading, any other result does
    ''' nothing. Without changes it saves directly.
    ''' </summary>
    Public Overrides Sub Salva(ByVal e As System.EventArgs)
        mNowListaScadenze.CaricaDati()
        If CercaModifiche() Then
            Dim vModDlg As New fModificheDlg
            If Not mLang Is Nothing Then vModDlg.UpdateLanguage(mLang)
            Select Case (vModDlg.ShowDialog())
                Case Windows.Forms.DialogResult.OK
                    MyBase.Salva(e)
                Case Windows.Forms.DialogResult.No
                    CaricaDati()
            End Select
        Else
            MyBase.Salva(e)
        End If
    End Sub
    ''' <summary>
    ''' Does nothing unless mExitSalva is set. With pending edits, Yes runs the same change check as
    ''' Salva but calls SalvaDati directly; a failed save, No in the changes dialog (which reloads)
    ''' or Cancel keeps the form open through e.Cancel. No on the first question closes without
    ''' saving.
    ''' </summary>
    Public Overrides Sub BaseFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        If Not mExitSalva Then
            Exit Sub
        End If
        If mMod Then
            Select Case (MsgBox(mSalvare, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.Question, mMsgBoxTitle))
                Case MsgBoxResult.Yes
                    mNowListaScadenze.CaricaDati()
                    If CercaModifiche() Then
                        Dim vModDlg As New fModificheDlg
                        If Not mLang Is Nothing Then vModDlg.UpdateLanguage(mLang)
                        Select Case (vModDlg.ShowDialog())
                            Case Windows.Forms.DialogResult.OK
                                If MyTableColl.SalvaDati Then
                                    CustomElementiSalvati()
                                    ' Marks that a save happened, which enables the apply question
                                    ' at the end.
                                    mModificato = True
                                Else
                                    e.Cancel = True
                                    MsgBox(mErrSalva & " " & Me.MyTableColl.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
                                End If
                            Case Windows.Forms.DialogResult.No
                                e.Cancel = True
                                CaricaDati()
                            Case Windows.Forms.DialogResult.Cancel
                                e.Cancel = True
                            ' These results leave e.Cancel unchanged, so the form closes without
                            ' saving.
                            Case Windows.Forms.DialogResult.Abort, _
                                 Windows.Forms.DialogResult.Retry, _
                                 Windows.Forms.DialogResult.Ignore, _
                                 Windows.Forms.DialogResult.Yes
                        End Select
                    Else
                        If MyTableColl.SalvaDati Then
                            CustomElementiSalvati()
                            mModificato = True
                        Else
                            e.Cancel = True
                            MsgBox(mErrSalva & " " & Me.MyTableColl.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
                        End If
                    End If
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
        ' Offered when the form closes and a save succeeded in this session, not only on this
        ' close.
        If (mModificato) AndAlso Not e.Cancel Then
            Select Case (MsgBox(mApplicare, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1, mMsgBoxTitle))
                Case MsgBoxResult.Yes
                    mApplica = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Base refill first, then no row is left selected, then the next deadlines are recomputed so
    ''' the labels match the current collection.
    ''' </summary>
    Protected Overrides Sub RefreshGrid()
        MyBase.RefreshGrid()

        Dgw.ClearSelection()
        MyTableColl.CalcolaProssimeScadenze()
        RefreshProssimeScadenze()
    End Sub

    ''' <summary>
    ''' For each of the two deadlines: Nothing shows the no-deadline text in black with an empty ID;
    ''' a time before Now gets the expired prefix in red; otherwise the plain timestamp in black.
    ''' The ID label joins the sonda type text and the channel ID.
    ''' </summary>
    Private Sub RefreshProssimeScadenze()
        If MyTableColl.ProssimaManutenzione Is Nothing Then
            mManutData.Text = mNessunaScadenza
            mManutData.ForeColor = Drawing.Color.Black
            mManutID.Text = ""
        Else
            If MyTableColl.ProssimaManutenzione.Tempo < Now Then
                mManutData.Text = mScaduta + MyTableColl.ProssimaManutenzione.Tempo.ToString(mDateFormat & " HH:mm:ss")
                mManutData.ForeColor = Drawing.Color.Red
            Else
                mManutData.Text = MyTableColl.ProssimaManutenzione.Tempo.ToString(mDateFormat & " HH:mm:ss")
                mManutData.ForeColor = Drawing.Color.Black
            End If

            mManutID.Text = StringaTipoSonda(MyTableColl.ProssimaManutenzione.TipoSonda) & " " _
            & MyTableColl.ProssimaManutenzione.ID
        End If
        If MyTableColl.ProssimaCalibrazione Is Nothing Then
            mCalData.Text = mNessunaScadenza
            mCalData.ForeColor = Drawing.Color.Black
            mCalID.Text = ""
        Else
            If MyTableColl.ProssimaCalibrazione.Tempo < Now Then
                mCalData.Text = mScaduta + MyTableColl.ProssimaCalibrazione.Tempo.ToString(mDateFormat & " HH:mm:ss")
                mCalData.ForeColor = Drawing.Color.Red
            Else
                mCalData.Text = MyTableColl.ProssimaCalibrazione.Tempo.ToString(mDateFormat & " HH:mm:ss")
                mCalData.ForeColor = Drawing.Color.Black
            End If


            mCalID.Text = StringaTipoSonda(MyTableColl.ProssimaCalibrazione.TipoSonda) & " " _
            & MyTableColl.ProssimaCalibrazione.ID

        End If
    End Sub

    ''' <summary>
    ''' A row is added when group filtering is off, or when the record's channel exists in the
    ''' matching list and the user belongs to its groups; with filtering on, a record whose channel
    ''' is not in the list stays hidden.
    ''' </summary>
    Protected Overrides Function AddToGrid(ByVal myObj As cScadenza, ByVal str As Integer) As Integer
        Dim MyCollObj As cScadenza = myObj

        Dim AbGr As Boolean = False
        If mListaGruppi.AbilitaGruppi Then
            ' Any TipoSonda other than TS_INPUT is looked up among the outputs.
            If MyCollObj.TipoSonda = TIPO_SONDA.TS_INPUT Then
                If mListaIngressi.Tipi.Contains(MyCollObj.ID) Then
                    Dim myIng As cMainIngresso = mListaIngressi.Tipi(MyCollObj.ID)
                    If mUtente.AppartieneForza(myIng.Gruppi) Then
                        AbGr = True
                    End If
                End If
            Else
                If mListaUscite.Tipi.Contains(MyCollObj.ID) Then
                    Dim myUsc As cUscita = mListaUscite.Tipi(MyCollObj.ID)
                    If mUtente.AppartieneForza(myUsc.Gruppi) Then
                        AbGr = True
                    End If
                End If
            End If
        Else
            AbGr = True
        End If

        If AbGr Then
            Dgw.Rows.Add(MyCollObj.Num, MyCollObj.Tempo.ToString(mDateFormat & " HH:mm:ss"), StringaTipoSonda(MyCollObj.TipoSonda), MyCollObj.ID, StringaTipoScadenza(MyCollObj.TipoScadenza))

            Dim selRow As Integer

            ' Returns 0 when this record's Num equals str and 1 otherwise.
            If myObj.Num = str Then
                selRow = 0
            Else
                selRow = 1
            End If

            ' A past deadline turns every cell of the row just added, the last one, red.
            If MyCollObj.Tempo < Now Then
                For i As Integer = 0 To Dgw.ColumnCount - 1
                    Dgw.Rows(mDgw.RowCount - 1).Cells(i).Style.BackColor = Drawing.Color.Red
                Next
            End If

            Return selRow
        End If
    End Function

    ''' <summary>
    ''' Scans the whole collection and returns -1 as soon as an entry has the same TipoScadenza,
    ''' TipoSonda and ID; otherwise it returns the highest Num, or 0 when empty. Example: Nums 3 and
    ''' 7 with no match give 7, so the caller numbers the new record 8.
    ''' </summary>
    Private Function VerificaDoppioni(ByVal vScad As cScadenza) As Integer
        Dim ret As Integer = 0
        For Each myE As cScadenza In MyTableColl.Tipi.Values
            If vScad.TipoScadenza = myE.TipoScadenza And _
            vScad.TipoSonda = myE.TipoSonda And _
            vScad.ID = myE.ID Then
                Return -1
            Else
                If myE.Num > ret Then ret = myE.Num
            End If
        Next

        Return ret

    End Function

    ''' <summary>
    ''' A duplicate of type, sonda and ID is refused with mScadPres. Otherwise a clone of the dialog
    ''' object gets Num max+1 and is inserted; a negative Inserisci result shows mIdPresente, yet
    ''' the grid still refreshes and mMod is still set.
    ''' </summary>
    Protected Overrides Sub CustomNuovoOk(ByVal fNI As ScadenzaDlg)
        Dim vId As Integer = -1
        vId = VerificaDoppioni(fNI.CustomObj)

        If vId > -1 Then
            Dim myEv As cScadenza = fNI.CustomObj.Clone
            myEv.Num = vId + 1

            If MyTableColl.Inserisci(myEv) < 0 Then MsgBox(mIdPresente, MsgBoxStyle.Exclamation, mMsgBoxCap)

            MyTableColl.CalcolaProssimeScadenze()

            RefreshGrid()
            StatusLabel.Text = mPronto
            mMod = True
        Else
            MsgBox(mScadPres, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If
    End Sub

    ''' <summary>
    ''' Same steps as CustomNuovoOk without the explicit recalculation, which RefreshGrid performs
    ''' anyway.
    ''' </summary>
    Protected Overrides Sub CustomCopiaOk(ByVal fNI As ScadenzaDlg)
        Dim vId As Integer = -1
        vId = VerificaDoppioni(fNI.CustomObj)

        If vId > -1 Then
            Dim myEv As cScadenza = fNI.CustomObj.Clone
            myEv.Num = vId + 1
            If MyTableColl.Inserisci(myEv) < 0 Then MsgBox(mIdPresente, MsgBoxStyle.Exclamation, mMsgBoxCap)

            RefreshGrid()
            StatusLabel.Text = mPronto
            mMod = True
        Else
            MsgBox(mScadPres, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If
    End Sub

    ''' <summary>
    ''' Each dialog receives the same connection string, user and group-enable flag that the grid
    ''' filtering uses.
    ''' </summary>
    Protected Overrides Sub CustomNuovo(ByVal MyCollObj As cScadenza, ByVal fNI As ScadenzaDlg)
        MyBase.CustomNuovo(MyCollObj, fNI)
        fNI.ConnectionString = ConnectionString
        fNI.Utente = mUtente
        fNI.AbilitaGruppi = mListaGruppi.AbilitaGruppi
    End Sub
    Protected Overrides Function CustomModifica(ByVal MyCollObj As cScadenza, ByVal fNI As ScadenzaDlg) As Boolean
        Dim ok As Boolean = MyBase.CustomModifica(MyCollObj, fNI)
        ' When the base refuses, Exit Function returns False and the dialog is left unconfigured.
        If Not ok Then Exit Function
        fNI.ConnectionString = ConnectionString
        fNI.Utente = mUtente
        fNI.AbilitaGruppi = mListaGruppi.AbilitaGruppi
        Return ok
    End Function
    Protected Overrides Sub CustomCopia(ByVal MyCollObj As cScadenza, ByVal fNI As ScadenzaDlg)
        MyBase.CustomCopia(MyCollObj, fNI)
        fNI.ConnectionString = ConnectionString
        fNI.Utente = mUtente
        fNI.AbilitaGruppi = mListaGruppi.AbilitaGruppi
    End Sub

    ''' <summary>
    ''' Pairs each snapshot entry with fresh entries of the same ID, TipoSonda and TipoScadenza and
    ''' returns True at the first differing Tempo; entries present in only one of the two lists do
    ''' not count.
    ''' </summary>
    Private Function CercaModifiche() As Boolean
        Dim ret As Boolean = False
        For Each myScadOld As cScadenza In mUltimaListaScadenze.Tipi.Values
            For Each myScadNew As cScadenza In mNowListaScadenze.Tipi.Values
                If myScadOld.ID = myScadNew.ID And _
                myScadOld.TipoSonda = myScadNew.TipoSonda And _
                myScadOld.TipoScadenza = myScadNew.TipoScadenza Then
                    If myScadOld.Tempo <> myScadNew.Tempo Then
                        Return True
                    End If
                End If
            Next
        Next

        Return ret
    End Function
    ''' <summary>
    ''' Base texts are updated first; if the section is absent the current texts stay. The three
    ''' base-class messages are pushed again afterwards whether or not the section was found.
    ''' </summary>
    Public Overrides Sub UpdateLanguage(ByVal Lang As cLanguage)
        MyBase.UpdateLanguage(Lang)

        If Lang.SetSection("fScadenzeClass") Then
            mErrIngr = Lang.CercaVoce("ErrIngr", mErrIngr)
            mErrGr = Lang.CercaVoce("ErrGr", mErrGr)
            mErrCar = Lang.CercaVoce("ErrCar", mErrCar)
            mErrSalva = Lang.CercaVoce("ErrSalva", mErrSalva)
            mElScad = Lang.CercaVoce("ElScad", mElScad)
            mNessunaScadenza = Lang.CercaVoce("NessunaScadenza", mNessunaScadenza)
            mScaduta = Lang.CercaVoce("Scaduta", mScaduta)
            mErrSalvaScad = Lang.CercaVoce("ErrSalvaScad", mErrSalvaScad)
            mScadPres = Lang.CercaVoce("ScadPres", mScadPres)
        End If

        MyBase.ErrCarica = mErrCar
        MyBase.ErrSalva = mErrSalva
        MyBase.StringElimina = mElScad
    End Sub

End Class
