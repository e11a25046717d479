' Holds the users-and-groups settings window, which loads the user list and group list, shows them
' in a grid and a listbox, and saves them back together. CaricaDati fills the grid, the listbox
' and the option controls from the two lists. The New, Edit and Delete buttons and menu items go
' to the user or group routine depending on which tab is selected. Edits change the in-memory
' lists and set mMod, which Salva and the closing handler use to decide whether to save. Closing
' can save pending edits and then asks whether to apply them, exposing the answer through Applica.
Imports ClassiBase

Public Class fUtenti
    Implements ClassiBase.ILanguage

    Private ListaUtenti As New cListaUtenti
    Private ListaGruppi As New cListaGruppi
    ''' <summary>
    ''' Set by every add, edit or delete; Salva clears it only after both lists save successfully,
    ''' so a failed save leaves it set for the closing prompt.
    ''' </summary>
    Private mMod As Boolean = False
    ''' <summary>
    ''' Becomes True once a save has written real changes. It is never reset in this form, and it
    ''' triggers the apply question on closing.
    ''' </summary>
    Private mModificato As Boolean = False
    ''' <summary>
    ''' The user's answer to the apply question on closing; the caller reads it through Applica.
    ''' </summary>
    Private mApplica As Boolean = False
    ''' <summary>
    ''' When False, closing skips the save prompt entirely and goes straight to the apply question.
    ''' </summary>
    Private mExitSalva As Boolean = True
    Private mAbilitaManutenzione As Boolean = False
    Private ConnStr As String
    Private mLang As cLanguage
    ''' <summary>
    ''' Short date pattern with a two-digit year, for example "dd/MM/yyyy" becomes "dd/MM/yy". A
    ''' pattern without "yyyy" is left as is.
    ''' </summary>
    Private mDateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")

    'Valori Globalizzabili
    Dim mMsgBoxCap As String = "Attenzione"
    Dim mErrUt As String = "Errore nel caricamento degli utenti: "
    Dim mErrGr As String = "Errore nel caricamento dei gruppi: "
    Dim mNuovoUt As String = "Nuovo Utente"
    Dim mModUt As String = "Modifica Utente"
    Dim mElUt As String = "Elimina Utente"
    Dim mElSalva As String = "Elementi Salvati"
    Dim mErrSvGr As String = "Errore nel salvataggio della configurazione dei gruppi. "
    Dim mErrSvUt As String = "Errore nel salvataggio della configurazione degli utenti. "
    Dim mUtPres As String = "Utente già presente nella configurazione"
    Dim mPronto As String = "Pronto"
    Dim mAdNoMod As String = "L'utente Administrator non può essere modificato"
    Dim mUt As String = "L'utente "
    Dim mEsGia As String = " esiste già."
    Dim mAdNoEl As String = "L'utente Administrator non può essere eliminato"
    Dim mDomElUt As String = "Eliminare l'utente?"
    Dim mSalvaMod As String = "Salvare le modifiche prima di uscire?"
    Dim mAppMod As String = "Applicare le modifiche?"
    Dim mSi As String = "SI"
    Dim mNo As String = "NO"
    Dim mGrPres As String = "Gruppo già presente nella configurazione"
    Dim mVisEl As String = "Il gruppo VisAdmin non può essere eliminato"
    Dim mEvEl As String = "Il gruppo Everyone non può essere eliminato"
    Dim mDomElGr As String = "Eliminando il gruppo, gli elementi che ne fanno parte (Ingressi, Utenti, Indirizzi Mail, Numeri Cell.) perderanno il riferimento a questo gruppo oppure saranno visibili solo dagli utenti appartenenti al gruppo VisAdmin. Eliminare il gruppo?"
    Dim mVisMod As String = "Il gruppo VisAdmin non può essere modificato"
    Dim mEvMod As String = "Il gruppo Everyone non può essere modificato"
    Dim mGr As String = "Il gruppo "
    Dim mNuovoGr As String = "Nuovo Gruppo"
    Dim mModGr As String = "Modifica Gruppo"
    Dim mElGr As String = "Elimina Gruppo"

    ''' <summary>
    ''' Raised at the start of saving and of each add, edit and delete, so the host sees every
    ''' action in this form as user activity.
    ''' </summary>
    Public Event UserActive()

    Public Property ConnectionString() As String
        Get
            ConnectionString = ConnStr
        End Get
        Set(ByVal vConnStr As String)
            ' Passed on to both lists so that loading and saving use the same connection; set it
            ' before calling CaricaDati.
            ConnStr = vConnStr
            ListaUtenti.ConnectionString = ConnStr
            ListaGruppi.ConnectionString = ConnStr
        End Set
    End Property

    Public ReadOnly Property Applica() As Boolean
        Get
            Applica = mApplica
        End Get
    End Property

    Public Property ExitSalva() As Boolean
        Get
            ExitSalva = mExitSalva
        End Get
        Set(ByVal vExitSalva As Boolean)
            mExitSalva = vExitSalva
        End Set
    End Property

    Public ReadOnly Property Modificato() As Boolean
        Get
            Modificato = mModificato
        End Get
    End Property

    Public Property AbilitaManutenzione() As Boolean
        Get
            AbilitaManutenzione = mAbilitaManutenzione
        End Get
        Set(ByVal vAbilitaManutenzione As Boolean)
            ' Also forwarded to the user list. NuovoUtente and ModificaUtente pass the stored
            ' value to the user dialog.
            mAbilitaManutenzione = vAbilitaManutenzione
            ListaUtenti.AbilitaManutenzione = vAbilitaManutenzione
        End Set
    End Property

    ''' <summary>
    ''' Returns False as soon as either list fails to load, after showing that list's error. The
    ''' controls are only filled once both loads succeed.
    ''' </summary>
    Public Function CaricaDati() As Boolean
        'Carica Dati Utenti
        CaricaDati = ListaUtenti.CaricaDati
        If CaricaDati = False Then
            MsgBox(mErrUt & ListaUtenti.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
            Exit Function
        End If

        'CaricaDati Gruppi
        CaricaDati = ListaGruppi.CaricaDati
        If CaricaDati = False Then
            MsgBox(mErrGr & ListaGruppi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
            Exit Function
        End If

        ' Setting Checked raises CheckedChanged only when the value actually changes, so
        ' AbilitaUtenti is also called directly to apply the state in every case.
        If ListaUtenti.AbilitaUtenti Then
            cbGestioneUtenti.Checked = True
            AbilitaUtenti(True)
        Else
            cbGestioneUtenti.Checked = False
            AbilitaUtenti(False)
        End If

        If ListaUtenti.TempoLogout > 0 Then
            cbAutoLogout.Checked = True
            nudAutoLogout.Enabled = True
            nudAutoLogout.Value = ListaUtenti.TempoLogout
        Else
            cbAutoLogout.Checked = False
            nudAutoLogout.Enabled = False
        End If

        If ListaUtenti.AbilitaVisualizzazionePersonalizzata Then
            cbVis.Checked = True
        Else
            cbVis.Checked = False
        End If

        ' Minimum must be set before Value, because NumericUpDown rejects a Value below its
        ' Minimum. With strict passwords, a stored length of 5 is shown as 7.
        If ListaUtenti.CritPass Then
            cbCritPass.Checked = True
            nudPassLen.Minimum = 7
            If ListaUtenti.MinLenPass < 7 Then
                nudPassLen.Value = 7
            Else
                nudPassLen.Value = ListaUtenti.MinLenPass
            End If

        Else
            cbCritPass.Checked = False
            nudPassLen.Minimum = 1
            nudPassLen.Value = ListaUtenti.MinLenPass
        End If

        ' Both refreshes keep the current selection where they can. The form always reopens on the
        ' users tab, with user tooltips.
        RefreshGrid()
        RefreshListBox()
        MyTab.SelectedIndex = 0
        NuovoToolStripButton.ToolTipText = mNuovoUt
        ModificaToolStripButton.ToolTipText = mModUt
        EliminaToolStripButton.ToolTipText = mElUt

    End Function

    ''' <summary>
    ''' The stored lists are compared with the controls before being overwritten, because toggling
    ''' the option controls does not set mMod.
    ''' </summary>
    Private Sub Salva()
        Dim Result As Boolean

        'Evento per gestione logout automatico
        RaiseEvent UserActive()

        'Controllo e gestione modifiche
        If ListaUtenti.AbilitaUtenti <> cbGestioneUtenti.Checked Then mMod = True
        If ListaGruppi.AbilitaGruppi <> cbGestioneGruppi.Checked Then mMod = True
        If ListaUtenti.AbilitaVisualizzazionePersonalizzata <> cbVis.Checked Then mMod = True
        If cbAutoLogout.Checked Then
            If ListaUtenti.TempoLogout = 0 Then
                'non era settato il logout automatico...
                mMod = True
            Else
                If CInt(nudAutoLogout.Value) <> ListaUtenti.TempoLogout Then mMod = True
            End If
            ' The NumericUpDown holds a Decimal, so the 0 stored when auto logout is off marks it
            ' as disabled. That is why 0 is checked above.
            ListaUtenti.TempoLogout = nudAutoLogout.Value
        Else
            If ListaUtenti.TempoLogout > 0 Then mMod = True
            ListaUtenti.TempoLogout = 0
        End If
        If ListaUtenti.CritPass <> cbCritPass.Checked Then mMod = True
        If ListaUtenti.MinLenPass <> nudPassLen.Value Then mMod = True

        ListaUtenti.AbilitaUtenti = cbGestioneUtenti.Checked
        ListaGruppi.AbilitaGruppi = cbGestioneGruppi.Checked
        ListaUtenti.AbilitaVisualizzazionePersonalizzata = cbVis.Checked
        ListaUtenti.CritPass = cbCritPass.Checked
        ListaUtenti.MinLenPass = nudPassLen.Value

        Cursor = Cursors.WaitCursor

        ' Groups are saved only after the users save succeeds. A users failure leaves the groups
        ' unsaved and mMod untouched.
        Result = ListaUtenti.SalvaDati
        If Result Then
            Result = ListaGruppi.SalvaDati
            Cursor = Cursors.Default
            If Result Then
                slUtenti.Text = mElSalva
                ' mModificato records that a save contained changes; mMod is then cleared so the
                ' next save starts clean.
                If mMod Then mModificato = True
                mMod = False
            Else
                MsgBox(mErrSvGr & ListaGruppi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
                Exit Sub
            End If
        Else
            Cursor = Cursors.Default
            MsgBox(mErrSvUt & ListaUtenti.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the listbox from active groups only and reselects the previously selected name. For
    ''' example, with A active, B inactive and C active and C selected, C comes back at index 1,
    ''' because i counts only the rows that were added.
    ''' </summary>
    Private Sub RefreshListBox()
        Dim i As Integer
        Dim GruppoSelezionato As String = ""
        Dim GruppoTrovato As Integer = -1
        Dim MygGruppo As cGruppo

        i = 1
        If lbGruppi.SelectedItems.Count > 0 Then
            GruppoSelezionato = lbGruppi.SelectedItem.ToString
        End If
        lbGruppi.Items.Clear()

        For Each MygGruppo In ListaGruppi.Tipi.Values
            With MygGruppo
                If .Attivo Then
                    lbGruppi.Items.Add(MygGruppo.Nome)
                    If MygGruppo.Nome = GruppoSelezionato Then
                        GruppoTrovato = i - 1
                    End If
                    i += 1
                End If
            End With
        Next MygGruppo
        'Evidenzia gruppo prima selezionato 
        If GruppoTrovato >= 0 Then lbGruppi.SelectedIndex = GruppoTrovato

    End Sub

    ''' <summary>
    ''' Same rebuild-and-reselect approach as RefreshListBox, applied to active users. The selection
    ''' is matched by the name IdRiga returns.
    ''' </summary>
    Private Sub RefreshGrid()
        Dim i As Integer
        Dim IdSelez As String
        Dim RigaTrovata As Integer = -1
        Dim DataString As String
        Dim MygUtente As cUtente

        i = 1
        'Ricerca utente selezionato
        IdSelez = IdRiga()
        'Aggiornamento dgwUtenti
        dgwUtenti.Rows.Clear()

        For Each MygUtente In ListaUtenti.Tipi.Values
            With MygUtente
                If MygUtente.Attivo Then
                    'Formatta Scadenza
                    If .IntervalloScadenza > 0 Then
                        ' An expiry date is shown only when the expiry interval is positive;
                        ' otherwise the cell stays empty.
                        DataString = .TempoScadenza.ToString(mDateFormat & " HH:mm:ss")
                    Else
                        DataString = ""
                    End If
                    ' Six columns are added, in the order UpdateLanguage expects for headers
                    ' dgwUtentiCol1 to dgwUtentiCol6. The enabled flags are shown with the
                    ' localized yes/no strings.
                    dgwUtenti.Rows.Add(.Nome, VariabiliGlobali.StringaTipoLivello(.Livello), StringaTipoAbilita(.Abilitato), .IntervalloScadenza & " gg", StringaTipoAbilita(.ModificaPrima), DataString)
                    If MygUtente.Nome = IdSelez Then RigaTrovata = i - 1
                    i += 1
                End If
            End With
        Next MygUtente
        'Evidenzia utente prima selezionato 
        If RigaTrovata >= 0 Then dgwUtenti.Rows(RigaTrovata).Selected = True
    End Sub

    ''' <summary>
    ''' Returns the value of the first selected cell, which the callers treat as the user's name and
    ''' key, or "" when no row is selected.
    ''' </summary>
    Private Function IdRiga() As String
        If dgwUtenti.SelectedRows.Count > 0 Then
            IdRiga = dgwUtenti.SelectedCells.Item(0).Value.ToString
        Else
            IdRiga = ""
        End If
    End Function

    Private Sub NuovoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuovoToolStripButton.Click
        If MyTab.SelectedIndex = 0 Then
            NuovoUtente()
        Else
            NuovoGruppo()
        End If

    End Sub

    ''' <summary>
    ''' The dialog gets the current password rules and group settings from the controls, so unsaved
    ''' option changes already apply to the new user.
    ''' </summary>
    Private Sub NuovoUtente()
        Dim MyUtente As New cUtente
        Dim MyDlg As New fNuovoUtente
        Dim Aggiunto As Boolean = False
        Dim i As Integer = 1

        'Evento per gestione logout automatico
        RaiseEvent UserActive()

        MyDlg.Utente = MyUtente
        MyDlg.ListaGruppi = ListaGruppi
        MyDlg.AbilitaGruppi = cbGestioneGruppi.Checked
        MyDlg.LenPass = CInt(nudPassLen.Value)
        MyDlg.CritPass = cbCritPass.Checked
        MyDlg.AbilitaManutenzione = mAbilitaManutenzione
        If mLang IsNot Nothing Then MyDlg.UpdateLanguage(mLang)
        If MyDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim UtenteNuovo As New cUtente
            Dim VecchioUtente As cUtente
            UtenteNuovo = MyDlg.Utente
            ' Deleted users stay in the collection with Attivo False. An active name is refused.
            ' An inactive one is replaced, and the new user keeps the old ID.
            If ListaUtenti.Tipi.Contains(UtenteNuovo.Nome) Then
                VecchioUtente = ListaUtenti.Tipi(CType(UtenteNuovo.Nome, Object))
                If VecchioUtente.Attivo Then
                    MsgBox(mUtPres, MsgBoxStyle.Information, Me.Text)
                Else
                    UtenteNuovo.ID = VecchioUtente.ID
                    Aggiunto = True
                    ListaUtenti.Tipi.Remove(VecchioUtente.Nome)
                End If
            Else
                ' A new ID is one more than the number of stored entries, inactive ones included.
                ' For example, 3 entries give ID 4.
                UtenteNuovo.ID = CType(ListaUtenti.Tipi.Count + 1, Short)
                Aggiunto = True
            End If

            If Aggiunto Then
                ListaUtenti.Inserisci(UtenteNuovo)
                mMod = True
            End If

            RefreshGrid()
            slUtenti.Text = mPronto
        End If
    End Sub

    ''' <summary>
    ''' Finds the lowest missing ID in the sequence starting at 1. For IDs {4,1,2}, sorting gives
    ''' 1,2,4, and the mismatch at index 2 returns 3. With no gap, for example {1,2,3}, Mid stays 0
    ''' and Count + 1 = 4 is returned.
    ''' </summary>
    Private Function TrovaNuovoID() As Integer
        Dim i As Integer
        Dim Mid As Integer
        Dim MyUtente As cUtente
        TrovaNuovoID = 0
        ' Sized to the number of stored users, so an empty list gives an empty array and the
        ' result is 1.
        Dim Shell(ListaUtenti.Tipi.Count - 1) As Integer
        i = 0
        For Each MyUtente In ListaUtenti.Tipi.Values
            Shell(i) = MyUtente.ID
            i += 1
        Next MyUtente

        ' sort $shell array
        Array.Sort(Shell)

        Mid = 0
        For i = 0 To Shell.Length - 1
            If Shell(i) <> i + 1 Then
                Mid = i + 1
                Exit For
            End If
        Next i

        If Mid = 0 Then
            TrovaNuovoID = ListaUtenti.Tipi.Count + 1
        Else
            TrovaNuovoID = Mid
        End If
    End Function

    ''' <summary>
    ''' The dialog edits a clone, so cancelling leaves the stored user untouched.
    ''' </summary>
    Private Sub ModificaUtente()
        Dim MyUtente As New cUtente
        Dim MyDlg As New fNuovoUtente

        'Evento per gestione logout automatico
        RaiseEvent UserActive()

        If dgwUtenti.SelectedRows.Count > 0 Then
            MyUtente = ListaUtenti.Tipi(CType(IdRiga(), Object))
            ' The Administrator entry is blocked by an exact name match before the dialog opens.
            If MyUtente.Nome = "Administrator" Then
                MsgBox(mAdNoMod, MsgBoxStyle.Information, Me.Text)
                Exit Sub
            End If
            MyDlg.Utente = MyUtente.Clone
            MyDlg.LenPass = CInt(nudPassLen.Value)
            MyDlg.CritPass = cbCritPass.Checked
            MyDlg.ListaGruppi = ListaGruppi
            MyDlg.AbilitaGruppi = cbGestioneGruppi.Checked
            MyDlg.AbilitaManutenzione = mAbilitaManutenzione
            If mLang IsNot Nothing Then MyDlg.UpdateLanguage(mLang)
            If MyDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' With the name unchanged, the entry under the same key is replaced by a copy of
                ' the edited user.
                If MyUtente.Nome = MyDlg.Utente.Nome Then
                    'Non sono cambiate chiave o tipologia utente
                    ListaUtenti.Tipi(CType(IdRiga(), Object)) = MyDlg.Utente.Clone
                    'Ricarica griglia
                    RefreshGrid()
                    mMod = True
                Else
                    'Cambiata chiave o tipologia - rimuovere vecchi elementi e inserire nuovo elemento
                    If ListaUtenti.Tipi.Contains(MyDlg.Utente.Key) Then
                        MsgBox(mUt & MyDlg.Utente.Nome & mEsGia, MsgBoxStyle.Information, Me.Text)
                        Exit Sub
                    Else
                        ' The old entry is removed under its name and the edited copy is added
                        ' under its Key, so the user's ID carries over from the clone.
                        ListaUtenti.Tipi.Remove(MyUtente.Nome)
                        MyUtente = MyDlg.Utente.Clone
                        ListaUtenti.Tipi.Add(MyUtente.Key, MyUtente)
                        'Ricarica griglia
                        RefreshGrid()
                        mMod = True
                    End If
                End If
                slUtenti.Text = mPronto
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletion only marks the user inactive. The entry stays in the collection, so RefreshGrid
    ''' hides it and NuovoUtente can revive its name and ID.
    ''' </summary>
    Private Sub EliminaUtente()
        Dim MyUtente As New cUtente

        'Evento per gestione logout automatico
        RaiseEvent UserActive()

        If dgwUtenti.SelectedRows.Count > 0 Then
            ' The protection check runs before the confirmation prompt, so Administrator is never
            ' offered for deletion.
            If IdRiga() = "Administrator" Then
                MsgBox(mAdNoEl, MsgBoxStyle.Information, Me.Text)
                Exit Sub
            End If
            If MsgBox(mDomElUt, MsgBoxStyle.YesNo + MsgBoxStyle.Question, Me.Text) = MsgBoxResult.Yes Then
                MyUtente = ListaUtenti.Tipi(CType(IdRiga(), Object))
                'Rende invisibile l'utente.
                MyUtente.Attivo = False
                'Ricarica griglia
                RefreshGrid()
                slUtenti.Text = mPronto
                mMod = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' The toolbar buttons and menu items share one set of routines: tab 0 works on users and any
    ''' other tab on groups.
    ''' </summary>
    Private Sub ModificaToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModificaToolStripButton.Click
        If MyTab.SelectedIndex = 0 Then
            ModificaUtente()
        Else
            ModificaGruppo()
        End If
    End Sub

    Private Sub EliminaToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EliminaToolStripButton.Click
        If MyTab.SelectedIndex = 0 Then
            EliminaUtente()
        Else
            EliminaGruppo()
        End If
    End Sub

    Private Sub SalvaToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalvaToolStripButton.Click
        Salva()
    End Sub

    Private Sub NuovoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuovoToolStripMenuItem.Click
        If MyTab.SelectedIndex = 0 Then
            NuovoUtente()
        Else
            NuovoGruppo()
        End If

    End Sub

    Private Sub ModificaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModificaToolStripMenuItem.Click
        If MyTab.SelectedIndex = 0 Then
            ModificaUtente()
        Else
            ModificaGruppo()
        End If
    End Sub

    Private Sub EliminaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EliminaToolStripMenuItem.Click
        If MyTab.SelectedIndex = 0 Then
            EliminaUtente()
        Else
            EliminaGruppo()
        End If
    End Sub

    Private Sub SalvaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalvaToolStripMenuItem.Click
        Salva()
    End Sub

    Private Sub EsciToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EsciToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub cbGestioneUtenti_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGestioneUtenti.CheckedChanged
        If cbGestioneUtenti.Checked Then
            AbilitaUtenti(True)
        Else
            AbilitaUtenti(False)
        End If
    End Sub

    ''' <summary>
    ''' Turning user management off also turns group management off, both in the stored group list
    ''' and in the controls. Turning it on restores the group state stored in the list.
    ''' </summary>
    Private Sub AbilitaUtenti(ByVal MyBool As Boolean)
        If MyTab.SelectedIndex = 0 Then AttivaBottoni(MyBool)
        gbUtenti.Enabled = MyBool
        cbGestioneGruppi.Enabled = MyBool
        If MyBool Then
            If ListaGruppi.AbilitaGruppi Then
                AbilitaGruppi(True)
            Else
                AbilitaGruppi(False)
            End If
        Else
            ' This changes the stored list immediately, before any save, so Salva may find the
            ' group flag already equal to the checkbox.
            ListaGruppi.AbilitaGruppi = False
            AbilitaGruppi(False)
        End If
    End Sub

    ''' <summary>
    ''' Setting Checked here raises cbGestioneGruppi_CheckedChanged, which calls back into this
    ''' routine once. The second call sets the same value, so no further event is raised.
    ''' </summary>
    Private Sub AbilitaGruppi(ByVal MyBool As Boolean)
        gbGruppi.Enabled = MyBool
        cbGestioneGruppi.Checked = MyBool
        If MyTab.SelectedIndex = 1 Then AttivaBottoni(MyBool)
    End Sub

    ''' <summary>
    ''' Repeats Salva's comparison of controls against the stored lists, so option changes that were
    ''' never saved also count as pending.
    ''' </summary>
    Private Sub fUtenti_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim Result As Boolean

        If mExitSalva Then
            'Controllo e gestione modifiche
            If ListaUtenti.AbilitaUtenti <> cbGestioneUtenti.Checked Then mMod = True
            If ListaGruppi.AbilitaGruppi <> cbGestioneGruppi.Checked Then mMod = True
            If ListaUtenti.AbilitaVisualizzazionePersonalizzata <> cbVis.Checked Then mMod = True
            If cbAutoLogout.Checked Then
                If ListaUtenti.TempoLogout = 0 Then
                    'non era settato il logout automatico...
                    mMod = True
                Else
                    If nudAutoLogout.Value <> ListaUtenti.TempoLogout Then mMod = True
                End If
            Else
                If ListaUtenti.TempoLogout > 0 Then mMod = True
            End If
            If ListaUtenti.CritPass <> cbCritPass.Checked Then mMod = True
            If ListaUtenti.MinLenPass <> nudPassLen.Value Then mMod = True

            If mMod Then
                ' Yes saves both lists in the same order as Salva and cancels the close on any
                ' failure. No closes without saving. Cancel keeps the form open.
                Select Case MsgBox(mSalvaMod, MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, Me.Text)
                    Case MsgBoxResult.Yes
                        ListaUtenti.AbilitaUtenti = cbGestioneUtenti.Checked
                        ListaGruppi.AbilitaGruppi = cbGestioneGruppi.Checked
                        ListaUtenti.AbilitaVisualizzazionePersonalizzata = cbVis.Checked
                        If cbAutoLogout.Checked Then
                            ListaUtenti.TempoLogout = nudAutoLogout.Value
                        Else
                            ListaUtenti.TempoLogout = 0
                        End If
                        ListaUtenti.CritPass = cbCritPass.Checked
                        ListaUtenti.MinLenPass = nudPassLen.Value
                        Result = ListaUtenti.SalvaDati
                        If Result = False Then
                            e.Cancel = True
                            MsgBox(mErrSvUt & ListaUtenti.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
                            Exit Sub
                        Else
                            Result = ListaGruppi.SalvaDati
                            If Result = False Then
                                e.Cancel = True
                                MsgBox(mErrSvGr & ListaGruppi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
                                Exit Sub
                            Else
                                mModificato = True
                            End If
                        End If
                    Case MsgBoxResult.Cancel
                        e.Cancel = True
                        Exit Sub
                End Select
            End If
        End If
        ' Asked after any save in this session that wrote changes, whether from Salva or from the
        ' prompt above.
        If mModificato Then
            If MsgBox(mAppMod, MsgBoxStyle.YesNo + MsgBoxStyle.Question, Me.Text) = MsgBoxResult.Yes Then mApplica = True
        End If
    End Sub

    Private Sub fUtenti_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Inizializzo il Datagrid
        dgwUtenti.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Public so the grid and callers can use the localized yes/no text, which follows the current
    ''' language once UpdateLanguage has run.
    ''' </summary>
    Public Function StringaTipoAbilita(ByVal mBool As Boolean) As String
        If mBool Then
            StringaTipoAbilita = mSi
        Else
            StringaTipoAbilita = mNo
        End If
    End Function

    Private Sub cbGestioneGruppi_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGestioneGruppi.CheckedChanged
        gbGruppi.Enabled = cbGestioneGruppi.Checked
        AbilitaGruppi(cbGestioneGruppi.Checked)
    End Sub

    ''' <summary>
    ''' Unlike NuovoUtente, the group dialog gets no settings besides the empty group and the
    ''' language.
    ''' </summary>
    Private Sub NuovoGruppo()
        Dim MyGruppo As New cGruppo
        Dim MyDlg As New fGruppoDlg
        Dim Aggiunto As Boolean = False
        Dim i As Integer = 1

        'Evento per gestione logout automatico
        RaiseEvent UserActive()

        MyDlg.Gruppo = MyGruppo
        If mLang IsNot Nothing Then MyDlg.UpdateLanguage(mLang)
        If MyDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim GruppoNuovo As New cGruppo
            Dim VecchioGruppo As cGruppo
            GruppoNuovo = MyDlg.Gruppo
            ' The match is found by scanning values for the same name; the loop stops at the first
            ' match whether or not that group is active.
            If ListaGruppi.Tipi.Contains(GruppoNuovo.Nome) Then
                For Each VecchioGruppo In ListaGruppi.Tipi.Values
                    If VecchioGruppo.Nome = GruppoNuovo.Nome Then
                        If VecchioGruppo.Attivo Then
                            MsgBox(mGrPres, MsgBoxStyle.Information, Me.Text)
                        Else
                            GruppoNuovo.ID = VecchioGruppo.ID
                            Aggiunto = True
                            ListaGruppi.Tipi.Remove(VecchioGruppo.Nome)
                        End If
                        Exit For
                    End If
                Next VecchioGruppo
            Else
                ' Same ID rule as for users: the stored entry count plus one, inactive groups
                ' included.
                GruppoNuovo.ID = CType(ListaGruppi.Tipi.Count + 1, Short)
                Aggiunto = True
            End If
            If Aggiunto Then
                ListaGruppi.Inserisci(GruppoNuovo)
                mMod = True
            End If
            RefreshListBox()
            slUtenti.Text = mPronto
        End If
    End Sub

    ''' <summary>
    ''' The built-in VisAdmin and Everyone groups are refused by exact name before confirmation.
    ''' </summary>
    Private Sub EliminaGruppo()
        Dim MyGruppo As New cGruppo
        'Evento per gestione logout automatico
        RaiseEvent UserActive()

        If lbGruppi.SelectedItems.Count > 0 Then
            If lbGruppi.SelectedItem.ToString = "VisAdmin" Then
                MsgBox(mVisEl, MsgBoxStyle.Information, Me.Text)
                Exit Sub
            End If

            If lbGruppi.SelectedItem.ToString = "Everyone" Then
                MsgBox(mEvEl, MsgBoxStyle.Information, Me.Text)
                Exit Sub
            End If
            If MsgBox(mDomElGr, MsgBoxStyle.YesNo + MsgBoxStyle.Question, Me.Text) = MsgBoxResult.Yes Then
                'Rende invisibile il gruppo.
                MyGruppo = ListaGruppi.Tipi(CType(lbGruppi.SelectedItem.ToString(), Object))
                MyGruppo.Attivo = False
                'Rende invisibile gruppo agli utenti che lo possiedono
                Dim MyUtente As cUtente
                For Each MyUtente In ListaUtenti.Tipi.Values
                    ' Users hold their groups as ID strings, so the deleted group's ID is removed
                    ' from every user, including inactive ones.
                    If MyUtente.Gruppi.Contains(MyGruppo.ID.ToString) Then MyUtente.Gruppi.Remove(MyGruppo.ID.ToString)
                Next MyUtente
                RefreshListBox()
                slUtenti.Text = mPronto
                mMod = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The dialog edits a clone; only a change of name is written back, by renaming the stored
    ''' group itself.
    ''' </summary>
    Private Sub ModificaGruppo()
        Dim MyGruppo As New cGruppo
        Dim MyDlg As New fGruppoDlg

        'Evento per gestione logout automatico
        RaiseEvent UserActive()

        If lbGruppi.SelectedItems.Count > 0 Then
            MyGruppo = ListaGruppi.Tipi(CType(lbGruppi.SelectedItem.ToString, Object))
            If MyGruppo.Nome = "VisAdmin" Then
                MsgBox(mVisMod, MsgBoxStyle.Information, Me.Text)
                Exit Sub
            End If

            If MyGruppo.Nome = "Everyone" Then
                MsgBox(mEvMod, MsgBoxStyle.Information, Me.Text)
                Exit Sub
            End If

            MyDlg.Gruppo = MyGruppo.Clone
            If mLang IsNot Nothing Then MyDlg.UpdateLanguage(mLang)
            If MyDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' With the name unchanged, only the listbox is redrawn, and mMod is not set.
                If MyGruppo.Nome = MyDlg.Gruppo.Nome Then
                    'Nome invariato
                    RefreshListBox()
                Else
                    ' A new name that already exists, active or not, is refused and nothing is
                    ' changed.
                    If ListaGruppi.Tipi.Contains(MyDlg.Gruppo.Key) Then
                        MsgBox(mGr & MyDlg.Gruppo.Nome & mEsGia, MsgBoxStyle.Information, Me.Text)
                        Exit Sub
                    Else
                        'Rimuovi vecchio gruppo e aggiungi nuovo
                        ListaGruppi.Tipi.Remove(MyGruppo.Nome)
                        MyGruppo.Nome = MyDlg.Gruppo.Nome
                        ListaGruppi.Inserisci(MyGruppo)
                        RefreshListBox()
                        mMod = True
                    End If
                End If
                slUtenti.Text = mPronto
            End If
        End If
    End Sub

    ''' <summary>
    ''' The shared buttons change tooltips with the tab. On the groups tab they follow
    ''' gbGruppi.Enabled, which AbilitaGruppi keeps in step with the group checkbox.
    ''' </summary>
    Private Sub MyTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyTab.SelectedIndexChanged
        If MyTab.SelectedIndex = 0 Then
            NuovoToolStripButton.ToolTipText = mNuovoUt
            ModificaToolStripButton.ToolTipText = mModUt
            EliminaToolStripButton.ToolTipText = mElUt
            AttivaBottoni(cbGestioneUtenti.Checked)
        Else
            NuovoToolStripButton.ToolTipText = mNuovoGr
            ModificaToolStripButton.ToolTipText = mModGr
            EliminaToolStripButton.ToolTipText = mElGr
            AttivaBottoni(gbGruppi.Enabled)
        End If

    End Sub

    Private Sub AttivaBottoni(ByVal MyBool As Boolean)
        NuovoToolStripButton.Enabled = MyBool
        ModificaToolStripButton.Enabled = MyBool
        EliminaToolStripButton.Enabled = MyBool
        NuovoToolStripMenuItem.Enabled = MyBool
        ModificaToolStripMenuItem.Enabled = MyBool
        EliminaToolStripMenuItem.Enabled = MyBool
    End Sub

    ''' <summary>
    ''' The minutes field can only be edited while auto logout is checked. Salva reads it only in
    ''' that case.
    ''' </summary>
    Private Sub cbAutoLogout_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAutoLogout.CheckedChanged
        If cbAutoLogout.Checked Then
            nudAutoLogout.Enabled = True
        Else
            nudAutoLogout.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' When the minimum is raised to 7, NumericUpDown also raises a smaller current value to 7.
    ''' Unchecking lowers the minimum without changing the value.
    ''' </summary>
    Private Sub cbCritPass_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCritPass.CheckedChanged
        If cbCritPass.Checked Then
            nudPassLen.Minimum = 7
        Else
            nudPassLen.Minimum = 1
        End If
    End Sub

    ''' <summary>
    ''' The language is kept in mLang so that each dialog opened later is localized with it. Every
    ''' lookup passes the current text as its default, so a missing key leaves the text unchanged.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        'Aggiornamento etichette e messaggi per localizzazione
        mLang = Lang
        If Lang.SetSection("fUtenti") Then
            mNuovoUt = Lang.CercaVoce("NuovoUt", mNuovoUt)
            mModUt = Lang.CercaVoce("ModUt", mModUt)
            mElUt = Lang.CercaVoce("ElUt", mElUt)
            mErrSvGr = Lang.CercaVoce("ErrSvGr", mErrSvGr)
            mErrSvUt = Lang.CercaVoce("ErrSvUt", mErrSvUt)
            mUtPres = Lang.CercaVoce("UtPres", mUtPres)
            mAdNoMod = Lang.CercaVoce("AdNoMod", mAdNoMod)
            mUt = Lang.CercaVoce("Ut", mUt)
            mAdNoEl = Lang.CercaVoce("AdNoEl", mAdNoEl)
            mDomElUt = Lang.CercaVoce("DomElUt", mDomElUt)
            mGrPres = Lang.CercaVoce("GrPres", mGrPres)
            mVisEl = Lang.CercaVoce("VisEl", mVisEl)
            mEvEl = Lang.CercaVoce("EvEl", mEvEl)
            mDomElGr = Lang.CercaVoce("DomElGr", mDomElGr)
            mVisMod = Lang.CercaVoce("VisMod", mVisMod)
            mEvMod = Lang.CercaVoce("EvMod", mEvMod)
            mGr = Lang.CercaVoce("Gr", mGr)
            mNuovoGr = Lang.CercaVoce("NuovoGr", mNuovoGr)
            mModGr = Lang.CercaVoce("ModGr", mModGr)
            mElGr = Lang.CercaVoce("ElGr", mElGr)
            Me.Text = Lang.CercaVoce("Title", Me.Text)
            cbGestioneUtenti.Text = Lang.CercaVoce("cbGestioneUtenti", cbGestioneUtenti.Text)
            cbGestioneGruppi.Text = Lang.CercaVoce("cbGestioneGruppi", cbGestioneGruppi.Text)
            gbUtenti.Text = Lang.CercaVoce("gbUtenti", gbUtenti.Text)
            gbGruppi.Text = Lang.CercaVoce("gbGruppi", gbGruppi.Text)
            cbAutoLogout.Text = Lang.CercaVoce("cbAutoLogout", cbAutoLogout.Text)
            Label1.Text = Lang.CercaVoce("label1", Label1.Text)
            cbVis.Text = Lang.CercaVoce("cbVis", cbVis.Text)
            lLenPass.Text = Lang.CercaVoce("lLenPass", lLenPass.Text)
            cbCritPass.Text = Lang.CercaVoce("cbCritPass", cbCritPass.Text)
            ' "&" binds more loosely than "+", so i = 0 looks up "dgwUtentiCol1", through
            ' "dgwUtentiCol6" for the sixth column.
            For i As Integer = 0 To 5
                dgwUtenti.Columns(i).HeaderText = Lang.CercaVoce("dgwUtentiCol" & i + 1, dgwUtenti.Columns(i).HeaderText)
            Next
            UtentiToolStripMenuItem.Text = Lang.CercaVoce("MenùUtenti", UtentiToolStripMenuItem.Text)
        End If

        ' The shared section supplies captions, yes/no text and the common menu labels; it is
        ' applied even if the form's own section is missing.
        If Lang.SetSection("Generali") Then
            'Aggionamento valori comuni a tutte le maschere
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
            mErrUt = Lang.CercaVoce("ErrUt", mErrUt)
            mErrGr = Lang.CercaVoce("ErrGr", mErrGr)
            mElSalva = Lang.CercaVoce("ElSalva", mElSalva)
            mPronto = Lang.CercaVoce("Pronto", mPronto)
            mEsGia = Lang.CercaVoce("EsGia", mEsGia)
            mSalvaMod = Lang.CercaVoce("SalvaMod", mSalvaMod)
            mAppMod = Lang.CercaVoce("AppMod", mAppMod)
            mSi = Lang.CercaVoce("Si", mSi)
            mNo = Lang.CercaVoce("No", mNo)
            SalvaToolStripButton.ToolTipText = Lang.CercaVoce("bSalva", SalvaToolStripButton.ToolTipText)
            NuovoToolStripMenuItem.Text = Lang.CercaVoce("bNuovo", NuovoToolStripMenuItem.Text)
            ModificaToolStripMenuItem.Text = Lang.CercaVoce("bModifica", ModificaToolStripMenuItem.Text)
            EliminaToolStripMenuItem.Text = Lang.CercaVoce("bElimina", EliminaToolStripMenuItem.Text)
            SalvaToolStripMenuItem.Text = Lang.CercaVoce("bSalva", SalvaToolStripMenuItem.Text)
            EsciToolStripMenuItem.Text = Lang.CercaVoce("bEsci", EsciToolStripMenuItem.Text)
        End If

        'Aggiorna Tooltip
        If MyTab.SelectedIndex = 0 Then
            NuovoToolStripButton.ToolTipText = mNuovoUt
            ModificaToolStripButton.ToolTipText = mModUt
            EliminaToolStripButton.ToolTipText = mElUt
            AttivaBottoni(cbGestioneUtenti.Checked)
        Else
            NuovoToolStripButton.ToolTipText = mNuovoGr
            ModificaToolStripButton.ToolTipText = mModGr
            EliminaToolStripButton.ToolTipText = mElGr
            AttivaBottoni(gbGruppi.Enabled)
        End If
        slUtenti.Text = mPronto
        ' The language is also passed on to VariabiliGlobali, whose StringaTipoLivello supplies
        ' the level column in the grid.
        VariabiliGlobali.UpdateLanguage(Lang)
    End Sub

End Class
