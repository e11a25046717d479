''' <summary>
''' Shows a list of labels in a grid and lets the user add, edit and delete them through
''' fNuovaEtichetta dialogs. Every change goes to the IListaLabel in mListaEtichette, and
''' RefreshGrid then rebuilds the grid from its Tipi list. The delete and edit handlers look entries
''' up in Tipi by the selected row's ID. Before anything is stored, the list's Sovrappone check
''' rejects ranges that overlap other labels. Texts start in Italian, and once UpdateLanguage has
''' run, the same cLanguage is also passed to each dialog.
''' </summary>
Public Class ucEtichette
  Implements ILanguage

  ''' <summary>
  ''' The constructor sets this to a new cListaLabel; replacing it through ListaEtichette does not
  ''' redraw, so the grid shows the new list only after RefreshGrid.
  ''' </summary>
  Private mListaEtichette As IListaLabel
  ''' <summary>
  ''' Number of decimals handed to each dialog; this control does not otherwise use it.
  ''' </summary>
  Private mDecimali As Integer
  ''' <summary>
  ''' Italian defaults for the caption and messages, replaced by UpdateLanguage when the language
  ''' data has matching entries.
  ''' </summary>
  Private mMsgBoxCap As String = "Attenzione"
  Private mMsgSovrappone As String = "L'etichetta modificata ha un intervallo che si sovrappone con altre."
  Private mMsgNomePresente As String = "Nome già presente."
  Private mMsgNewSovrappone As String = "La nuova etichetta ha un intervallo che si sovrappone con altre."
  Private mMsgIDPresente As String = "ID già presente nella configurazione."

  ''' <summary>
  ''' Stays Nothing until UpdateLanguage runs, and dialogs are translated only once it is set.
  ''' </summary>
  Private mLang As cLanguage

  Public Property ListaEtichette() As IListaLabel
    Get
      ListaEtichette = mListaEtichette
    End Get
    Set(ByVal value As IListaLabel)
      mListaEtichette = value
    End Set
  End Property

  Public Property Decimali() As Integer
    Get
      Decimali = mDecimali
    End Get
    Set(ByVal value As Integer)
      mDecimali = value
    End Set
  End Property

  Public Sub New()
    InitializeComponent()

    mListaEtichette = New cListaLabel()
  End Sub

  ''' <summary>
  ''' Rebuilds every row from Tipi.Values, which come in sorted key order, and reselects the row
  ''' whose ID was selected before the clear, so a refresh after an edit keeps the user's place; if
  ''' that ID is gone, no row is reselected here.
  ''' </summary>
  Public Sub RefreshGrid()
    Dim IdSel As Integer = 0
    Dim riga As Integer = -1
    Dim i As Integer
    Dim etichetta As cCustomLabel

    i = 0
    IdSel = IdRiga()
    dgwEtichette.Rows.Clear()
    For Each etichetta In mListaEtichette.Tipi.Values
      ' The six values fill columns 0 to 5, the same columns UpdateLanguage renames; the ID must
      ' stay first because IdRiga reads it from there.
      dgwEtichette.Rows.Add(etichetta.ID, etichetta.Nome, cCustomLabel.StringaOperatore(etichetta.PrimoOperatore), etichetta.PrimoLimite, _
                            cCustomLabel.StringaOperatore(etichetta.SecondoOperatore), etichetta.SecondoLimite)
      If etichetta.ID = IdSel Then
        riga = i
      End If
      i += 1
    Next
    If riga > -1 Then
      dgwEtichette.Rows(riga).Selected = True
    End If
  End Sub


  ''' <summary>
  ''' Returns the ID from the first selected cell, or 0 when no row is selected.
  ''' </summary>
  Public Function IdRiga() As Integer
    Dim id As Integer = 0

    If dgwEtichette.SelectedRows.Count > 0 Then
      id = dgwEtichette.SelectedCells(0).Value
    End If
    Return id
  End Function

  Private Sub bElimina_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bElimina.Click
    If dgwEtichette.SelectedRows.Count > 0 Then
      mListaEtichette.Tipi.Remove(IdRiga)
      RefreshGrid()
    End If
  End Sub

  ''' <summary>
  ''' Edits a clone of the selected label, so a cancelled or rejected change leaves the stored label
  ''' untouched.
  ''' </summary>
  Private Sub bModifica_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bModifica.Click
    Dim Dlg As fNuovaEtichetta
    Dim etichetta As cCustomLabel
    Dim oldOK As Boolean = False

    Dlg = New fNuovaEtichetta
    If dgwEtichette.SelectedRows.Count > 0 Then
      etichetta = CType(mListaEtichette.Tipi.Item(IdRiga), cCustomLabel)
      If mLang IsNot Nothing Then
        Dlg.UpdateLanguage(mLang)
      End If
      Dlg.ListaEtichette = mListaEtichette
      Dlg.CustomLabel = etichetta.Clone
      Dlg.Decimali = mDecimali
      If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
        ' When the key is unchanged, overlap is checked against the other labels, with the old key
        ' passed so the label is not compared with itself, and then the label is overwritten in
        ' place.
        If etichetta.Key = Dlg.CustomLabel.Key Then
          If mListaEtichette.Sovrappone(Dlg.CustomLabel.Clone, etichetta.Key) Then
            MsgBox(mMsgSovrappone, MsgBoxStyle.Exclamation, mMsgBoxCap)
          Else
            mListaEtichette.Tipi.Item(IdRiga) = Dlg.CustomLabel.Clone
          End If
          RefreshGrid()
        Else
          ' When the key has changed, a key already in use is refused; otherwise the old entry is
          ' dropped and the edited copy is inserted under a fresh ID.
          If mListaEtichette.Tipi.Contains(Dlg.CustomLabel.Key) Then
            MsgBox(mMsgNomePresente, MsgBoxStyle.Exclamation, mMsgBoxCap)
          Else
            If mListaEtichette.Sovrappone(Dlg.CustomLabel.Clone, etichetta.Key) Then
              MsgBox(mMsgSovrappone, MsgBoxStyle.Exclamation, mMsgBoxCap)
            Else
              mListaEtichette.Tipi.Remove(etichetta.Key)
              etichetta = Dlg.CustomLabel.Clone
              ' NuovoID runs after the removal, so the freed ID can be reused: with IDs 1, 2 and
              ' 5, editing ID 5 this way gives ID 3.
              etichetta.ID = NuovoID()
              mListaEtichette.Inserisci(etichetta)
            End If
            RefreshGrid()
          End If
        End If
      End If
    End If
    ' Disposed on every path, because a form shown with ShowDialog is not disposed when it closes.
    Dlg.Dispose()
  End Sub

  ''' <summary>
  ''' Creates a label through the dialog; nothing is stored unless the dialog returns OK and the
  ''' range passes the overlap check.
  ''' </summary>
  Private Sub bNuovo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bNuovo.Click
    Dim etichetta As New cCustomLabel
    Dim Dlg As New fNuovaEtichetta

    If mLang IsNot Nothing Then
      Dlg.UpdateLanguage(mLang)
    End If
    Dlg.Decimali = mDecimali
    Dlg.ListaEtichette = mListaEtichette
    Dlg.CustomLabel = etichetta
    If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
      Dim nuova As New cCustomLabel
      nuova = Dlg.CustomLabel
      ' Key 0 is passed because the new label has no entry of its own to exclude.
      If mListaEtichette.Sovrappone(nuova, 0) Then
        MsgBox(mMsgNewSovrappone, MsgBoxStyle.Exclamation, mMsgBoxCap)
      Else
        nuova.ID = NuovoID()
        ' A negative result from Inserisci is reported as an ID already present.
        If mListaEtichette.Inserisci(nuova) < 0 Then
          MsgBox(mMsgIDPresente, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If
      End If
      ' Refreshes after any OK, including when the label was rejected.
      RefreshGrid()
    End If
    Dlg.Dispose()
  End Sub

  ''' <summary>
  ''' Returns one more than the highest ID in the list: IDs 1, 2 and 5 give 6, and an empty list
  ''' gives 1.
  ''' </summary>
  Private Function NuovoID() As Integer
    Dim id As Integer = 0
    Dim label As cCustomLabel

    For Each label In mListaEtichette.Tipi.Values
      If label.ID > id Then
        id = label.ID
      End If
    Next
    id += 1
    Return (id)
  End Function

  ''' <summary>
  ''' Stores Lang for later dialogs. It then reads this control's own texts from the ucEtichette
  ''' section, and the shared button texts and caption from Generali. Each lookup passes the current
  ''' text as the fallback, so a missing entry, or a section that SetSection cannot select, leaves
  ''' the text unchanged.
  ''' </summary>
  Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ILanguage.UpdateLanguage
    Dim i As Integer
    mLang = Lang
    If Lang.SetSection("ucEtichette") Then
      gbEt.Text = Lang.CercaVoce("gbEtLabel", gbEt.Text)
      For i = 0 To 5
        ' Column i uses key dgwEtCol(i+1), so keys dgwEtCol1 to dgwEtCol6 cover the six grid
        ' columns.
        dgwEtichette.Columns.Item(i).HeaderText = Lang.CercaVoce("dgwEtCol" & CStr(i + 1), dgwEtichette.Columns.Item(i).HeaderText)
      Next
      mMsgSovrappone = Lang.CercaVoce("MsgSovrappone", mMsgSovrappone)
      mMsgNomePresente = Lang.CercaVoce("MsgNomePresente", mMsgNomePresente)
      mMsgNewSovrappone = Lang.CercaVoce("MsgNewSovrappone", mMsgNewSovrappone)
      mMsgIDPresente = Lang.CercaVoce("MsgIDPresente", mMsgIDPresente)
    End If
    If Lang.SetSection("Generali") Then
      bNuovo.Text = Lang.CercaVoce("bNuovo", bNuovo.Text)
      bModifica.Text = Lang.CercaVoce("bModifica", bModifica.Text)
      bElimina.Text = Lang.CercaVoce("bElimina", bElimina.Text)
      mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
    End If
  End Sub
End Class
