' Lets a user's group memberships be edited: a combo box offers the active groups the current user
' may assign, and a list box shows the working set of group IDs held in mGruppi. The caller sets
' ListaGruppi, Utente, CtlUtente and Gruppi, then calls RefreshCtl; the add and remove buttons
' edit only mGruppi, and the caller reads the result back from GruppiModificati. The same
' privilege rules decide which groups can be offered and which can be removed. The module beside
' the control keeps the localizable names of user levels.
Imports ClassiBase

Public Class ucGruppi
    Implements ILanguage

    ''' <summary>
    ''' Catalogue of all groups, looked up by name through Tipi and by ID through GruppoFromID.
    ''' </summary>
    Private mListaGruppi As New cListaGruppi
    ''' <summary>
    ''' Working set edited by the buttons: keys are group IDs as strings, so SortedList orders them
    ''' as text ("10" comes before "2").
    ''' </summary>
    Private mGruppi As New SortedList
    ''' <summary>
    ''' Set passed in through Gruppi; the buttons never change it, so the caller can compare it with
    ''' GruppiModificati.
    ''' </summary>
    Private MyGruppi As New SortedList
    Private mUtente As New cUtente
    ''' <summary>
    ''' When False, every active group is offered and any group can be removed, whatever mUtente
    ''' holds.
    ''' </summary>
    Private mCtlUtente As Boolean = False
    ''' <summary>
    ''' Default message texts, replaced by UpdateLanguage when the language file has the entries.
    ''' </summary>
    Private mNoEl As String = "Operazione non consentita. Per eliminare un gruppo è necessario appartenervi."
    Private mGrPres As String = "Gruppo già presente"

    Public Property ListaGruppi() As cListaGruppi
        Get
            Return mListaGruppi
        End Get
        Set(ByVal vListaGruppi As cListaGruppi)
            mListaGruppi = vListaGruppi
        End Set
    End Property

    Public ReadOnly Property GruppiModificati() As SortedList
        Get
            Return mGruppi
        End Get
    End Property

    Public Property Gruppi() As SortedList
        Get
            Return MyGruppi
        End Get
        Set(ByVal vGruppi As SortedList)
            ' The working set is rebuilt from the keys of the new value, so earlier edits are
            ' lost; every key must be numeric or CInt throws.
            MyGruppi = vGruppi
            mGruppi.Clear()
            Dim s As String
            For Each s In MyGruppi.Keys
                mGruppi.Add(s, CInt(s))
            Next
        End Set
    End Property

    Public Property Utente() As cUtente
        Get
            Return mUtente
        End Get
        Set(ByVal vUtente As cUtente)
            mUtente = vUtente
        End Set
    End Property

    Public Property CtlUtente() As Boolean
        Get
            Return mCtlUtente
        End Get
        Set(ByVal vCtlUtente As Boolean)
            mCtlUtente = vCtlUtente
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the list box from mGruppi in key order and keeps the earlier selection by matching
    ''' display text; if that item is gone, nothing is selected.
    ''' </summary>
    Private Sub RefreshListBox()
        Dim k As String
        Dim i As Integer = 1 'indice del ciclo For
        Dim s As String = "" 'stringa contenente l'elemento selezionato
        Dim IndSel As Integer = -1 'indice dell'item selezionato
        'Memorizzo l'elemento selezionato
        If lbGruppi.SelectedItems.Count > 0 Then
            s = lbGruppi.SelectedItem.ToString
        End If
        'Ripristino la ListBox
        lbGruppi.Items.Clear()
        For Each k In mGruppi.Keys
            lbGruppi.Items.Add(mListaGruppi.GruppoFromID(CShort(k)))
            ' Records the position of the item whose text equals the saved selection; with
            ' duplicate texts the last match wins.
            If s <> "" AndAlso lbGruppi.Items(lbGruppi.Items.Count - 1).ToString = s Then IndSel = lbGruppi.Items.Count - 1
        Next
        'Seleziono l'elemento precedentemente selezionato
        If IndSel >= 0 Then
            lbGruppi.SelectedIndex = IndSel
        End If
    End Sub

    Private Sub bElimina_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bElimina.Click
        ' Result of the privilege check; it starts as False, so any case that sets nothing denies
        ' removal.
        Dim k As Boolean = False 'variable rappresentante IF seguente
        If lbGruppi.SelectedItems.Count > 0 Then
            If mListaGruppi.Tipi.Contains(lbGruppi.SelectedItem.ToString) Then
                Dim Gruppo As cGruppo = mListaGruppi.Tipi(lbGruppi.SelectedItem.ToString)
                'Controllo i privilegi dell'utente se abilitato il Controllo Utente
                If CtlUtente Then
                    If mUtente.ForzaGruppo Then
                        ' A user forced into group "1" may remove any group.
                        If mUtente.GruppoForzato = "1" Then
                            k = True
                        ElseIf mUtente.GruppoForzato = "2" Then
                            If Gruppo.ID.ToString = "1" Then
                                k = False
                            Else
                                k = True
                            End If
                        ElseIf mUtente.GruppoForzato = Gruppo.ID.ToString Then
                            k = True
                        Else
                            k = False

                        End If
                    ElseIf mUtente.Livello = cUtente.LIVELLO_UTENTE.LU_AMMINISTRATORE Then
                        k = True
                    ElseIf mUtente.Gruppi.Contains("1") Then
                        k = True
                    ElseIf mUtente.Gruppi.Contains("2") Then
                        If Gruppo.ID.ToString = "1" Then
                            k = False
                        Else
                            k = True
                        End If
                    ElseIf mUtente.Gruppi.Contains(Gruppo.ID.ToString) Then
                        k = True
                    Else
                        k = False
                    End If
                Else
                    k = True
                End If
                If k Then
                    mGruppi.Remove(Gruppo.ID.ToString)
                Else
                    MsgBox(mNoEl, MsgBoxStyle.Information, "Info")
                End If
                ' The list is refreshed even after a denied removal.
                RefreshListBox()
            End If
        End If
    End Sub

    Private Sub bAggiungi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAggiungi.Click
        If cbGruppi.SelectedItem Is Nothing Then Exit Sub
        ' Compares the combo text with the list items, so a group already shown is reported
        ' instead of being added again.
        If lbGruppi.Items.Contains(cbGruppi.SelectedItem.ToString) Then
            MsgBox(mGrPres, MsgBoxStyle.Information, "Info")
        Else
            Dim g As cGruppo = mListaGruppi.Tipi(cbGruppi.SelectedItem.ToString)
            ' Second guard on the ID key, because adding a key that is already present to a
            ' SortedList throws.
            If Not mGruppi.Contains(g.ID.ToString) Then
                mGruppi.Add(g.ID.ToString, g.ID)
            End If
            RefreshListBox()
        End If
    End Sub

    Private Sub ucGruppi_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Must be called after the properties are set, since both controls are filled from mGruppi,
    ''' mListaGruppi and mUtente.
    ''' </summary>
    Public Sub RefreshCtl()
        Dim g As cGruppo
        RefreshListBox()
        cbGruppi.Items.Clear()
        For Each g In mListaGruppi.Tipi.Values
            If g.Attivo Then
                If CtlUtente Then
                    If mUtente.ForzaGruppo Then
                        If mUtente.GruppoForzato = "1" Then
                            cbGruppi.Items.Add(g.Nome)
                        ElseIf mUtente.GruppoForzato = "2" Then
                            ' Here the group-"2" rule leaves out the group named "VisAdmin" by
                            ' name, while bElimina_Click checks for ID 1.
                            If g.Nome <> "VisAdmin" Then cbGruppi.Items.Add(g.Nome)
                        ElseIf mUtente.GruppoForzato = g.ID.ToString Then
                            cbGruppi.Items.Add(g.Nome)
                        End If
                    Else
                        If mUtente.Livello = cUtente.LIVELLO_UTENTE.LU_AMMINISTRATORE Then
                            cbGruppi.Items.Add(g.Nome)
                        ElseIf mUtente.Gruppi.Contains("1") Then
                            cbGruppi.Items.Add(g.Nome)
                        ElseIf mUtente.Gruppi.Contains("2") Then
                            If g.Nome <> "VisAdmin" Then cbGruppi.Items.Add(g.Nome)
                        ElseIf mUtente.Gruppi.Contains(g.ID.ToString) Then
                            cbGruppi.Items.Add(g.Nome)
                        End If
                    End If
                Else
                    cbGruppi.Items.Add(g.Nome)
                End If
            End If
        Next
        ' Preselects the first offered group so bAggiungi has something to add; an empty combo
        ' leaves SelectedItem Nothing, which bAggiungi_Click ignores.
        If cbGruppi.Items.Count > 0 Then cbGruppi.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The message texts and title come from the "ucGruppi" section, and the button captions from
    ''' the shared "Generali" section, with each current text passed as the default.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        If Lang.SetSection("ucGruppi") Then
            mNoEl = Lang.CercaVoce("NoEl", mNoEl)
            mGrPres = Lang.CercaVoce("GrPres", mGrPres)
            gbGruppi.Text = Lang.CercaVoce("Title", gbGruppi.Text)
        End If
        If Lang.SetSection("Generali") Then
            bAggiungi.Text = Lang.CercaVoce("bAggiungi", bAggiungi.Text)
            bElimina.Text = Lang.CercaVoce("bElimina", bElimina.Text)
        End If
    End Sub

End Class

Public Module VariabiliGlobali
    ''' <summary>
    ''' Entry 0 is left empty so that level numbers from 1 to 6 index the names directly.
    ''' </summary>
    Public StringaTipoLivello() As String = {"", "Operatore", "Supervisore", "Amministratore", "Manutentore", "Calibratore", "Manutentore e Calibratore"}

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage)
        If Lang.SetSection("Generali") Then
            ' Starts at 1 so the empty entry is never translated; the keys read are
            ' "StringaTipoLivello1" to "StringaTipoLivello6".
            For i As Integer = 1 To StringaTipoLivello.Length - 1
                StringaTipoLivello(i) = Lang.CercaVoce("StringaTipoLivello" & i, StringaTipoLivello(i))
            Next
        End If
    End Sub
End Module
