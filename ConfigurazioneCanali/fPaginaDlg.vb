Imports ClassiBase

''' <summary>
''' Edits one trend page: its inputs and colours, the alarm lines and the scale. Inputs are offered
''' only if the user belongs to their groups (all of them with groups off).
''' </summary>
Public Class fPaginaDlg
    Implements IMyDlgForm(Of cPaginaTrend)

    ''' <summary>
    ''' The page is edited in place: only a successful OK writes the form back into it, so Cancel or
    ''' a failed check leaves it as it was.
    ''' </summary>
    Private mPagina As New cPaginaTrend
    Private mNuovo As Boolean = True
    Private mListaIngressi As New cConfCanali
    Private mUtente As GestioneUtenti.cUtente
    ''' <summary>
    ''' When False, every input in mListaIngressi is offered, whoever mUtente is.
    ''' </summary>
    Private mAbilitaGruppi As Boolean
    ''' <summary>
    ''' The colour names offered in both colour columns. NomeColore turns a stored ARGB into one of
    ''' these names only on an exact match.
    ''' </summary>
    Private Shared mColori() As String = {"Black", "Blue", "Red", "Green", "Orange", "Magenta", "Cyan", "Brown", "Gray", "Purple", "Gold", "DarkGreen"}

    Private mDescrNulla As String = "La descrizione non può essere vuota"
    Private mScala As String = "Il limite alto deve superare il limite basso"
    Private mNuovaPag As String = "Nuova Pagina"
    Private mModificaPag As String = "Modifica Pagina"
    ' Stored for an empty slot: the trend and history windows skip the slots holding it.
    Private mNessuno As String = "Nessuno"

    Public Property CustomObj() As cPaginaTrend Implements IMyDlgForm(Of cPaginaTrend).CustomObj
        Get
            Return mPagina
        End Get
        Set(ByVal value As cPaginaTrend)
            mPagina = value
        End Set
    End Property
    Public WriteOnly Property ListaIngressi() As cConfCanali
        Set(ByVal value As cConfCanali)
            mListaIngressi = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing shows every input.
    ''' </summary>
    Public WriteOnly Property Utente() As GestioneUtenti.cUtente
        Set(ByVal value As GestioneUtenti.cUtente)
            mUtente = value
        End Set
    End Property
    Public WriteOnly Property AbilitaGruppi() As Boolean
        Set(ByVal value As Boolean)
            mAbilitaGruppi = value
        End Set
    End Property

    Public Function MyShowDialog(ByVal iNuovo As Boolean) As DialogResult Implements IMyDlgForm(Of cPaginaTrend).MyShowDialog
        mNuovo = iNuovo
        Return ShowDialog()
    End Function

    ''' <summary>
    ''' Matches the list by ARGB, so &amp;HFF0000FF gives "Blue". Any other value falls back to
    ''' Color.Name, which for an unnamed colour is its hex ARGB text, such as "ff123456".
    ''' </summary>
    Private Shared Function NomeColore(ByVal iArgb As Integer) As String
        Dim c As Color = Color.FromArgb(iArgb)
        For Each n As String In mColori
            If Color.FromName(n).ToArgb = iArgb Then Return n
        Next
        Return c.Name
    End Function

    ''' <summary>
    ''' Known names go through ToArgb, and other text is read as hex. This undoes NomeColore's
    ''' fallback: "ff123456" gives back &amp;HFF123456, so a colour outside mColori survives a load
    ''' and save unchanged.
    ''' </summary>
    Private Shared Function ArgbColore(ByVal iNome As String) As Integer
        Dim c As Color = Color.FromName(iNome)
        If c.IsKnownColor Then Return c.ToArgb
        Return Convert.ToInt32(iNome, 16)
    End Function

    ''' <summary>
    ''' The combo items are filled before any row is added. The grid rejects a combo cell whose
    ''' value is not among its column's items.
    ''' </summary>
    Private Sub fPaginaDlg_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Text = If(mNuovo, mNuovaPag, mModificaPag)
        ' The channel and alarm input columns share one list: the empty-slot word first, then the
        ' IDs the user may see.
        For Each col As DataGridViewComboBoxColumn In New DataGridViewComboBoxColumn() {colIngresso, colAllIngresso}
            col.Items.Clear()
            col.Items.Add(mNessuno)
            For Each ing As cIngresso In mListaIngressi.Tipi.Values
                If Not mAbilitaGruppi OrElse mUtente Is Nothing OrElse mUtente.AppartieneForza(ing.Gruppi) Then col.Items.Add(ing.ID)
            Next
        Next
        For Each col As DataGridViewComboBoxColumn In New DataGridViewComboBoxColumn() {colColore, colAllColore}
            col.Items.Clear()
            col.Items.AddRange(mColori)
        Next
        colAllSoglia.Items.Clear()
        ' Thresholds are offered as the strings "0" to "4". The rows are given
        ' AllarmeIndex.ToString so that their values match these items.
        For i As Integer = 0 To 4
            colAllSoglia.Items.Add(i.ToString)
        Next
        tbDescrizione.Text = mPagina.Descrizione
        dgwCanali.Rows.Clear()
        ' Aggiungi adds the stored ID and colour name when they are absent. A page that names an
        ' input hidden from this user, or an unlisted colour, still loads and keeps that value on
        ' OK.
        For i As Integer = 0 To cPaginaTrend.NUM_CANALI - 1
            Aggiungi(colIngresso, mPagina.IDIngresso(i))
            Aggiungi(colColore, NomeColore(mPagina.Colore(i)))
            ' The cells are the row number, the input and the colour name. OK reads cells 1 and 2
            ' back by index.
            dgwCanali.Rows.Add(i + 1, mPagina.IDIngresso(i), NomeColore(mPagina.Colore(i)))
        Next
        dgwAllarmiPag.Rows.Clear()
        For i As Integer = 0 To cPaginaTrend.NUM_ALLARMI - 1
            Aggiungi(colAllIngresso, mPagina.AllarmeIng(i))
            Aggiungi(colAllColore, NomeColore(mPagina.AllarmeColore(i)))
            ' The cells are the number, input, threshold, colour and real-time flag. OK reads
            ' indexes 1 to 4 in this same order.
            dgwAllarmiPag.Rows.Add(i + 1, mPagina.AllarmeIng(i), mPagina.AllarmeIndex(i).ToString, NomeColore(mPagina.AllarmeColore(i)), mPagina.VisRealTime(i))
        Next
        nudLimiteAlto.Value = CDec(mPagina.LimiteAlto)
        nudLimiteBasso.Value = CDec(mPagina.LimiteBasso)
        nudZoom.Value = mPagina.Zoom
        nudAggiornamento.Value = mPagina.Aggiornamento
    End Sub

    ''' <summary>
    ''' A blank or Nothing cell is stored as the empty-slot word rather than "".
    ''' </summary>
    Private Function Slot(ByVal iValore As Object) As String
        Dim s As String = If(iValore, "").ToString
        Return If(s = "", mNessuno, s)
    End Function

    Private Shared Sub Aggiungi(ByVal col As DataGridViewComboBoxColumn, ByVal s As String)
        If Not col.Items.Contains(s) Then col.Items.Add(s)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        ' Nothing is written to mPagina until both checks pass, and a failed check keeps the
        ' dialog open.
        If tbDescrizione.Text.Trim = "" Then
            MsgBox(mDescrNulla, MsgBoxStyle.Information, Text)
        ElseIf nudLimiteAlto.Value <= nudLimiteBasso.Value Then
            MsgBox(mScala, MsgBoxStyle.Information, Text)
        Else
            mPagina.Descrizione = tbDescrizione.Text.Trim
            For i As Integer = 0 To cPaginaTrend.NUM_CANALI - 1
                mPagina.IDIngresso(i) = Slot(dgwCanali.Rows(i).Cells(1).Value)
                mPagina.Colore(i) = ArgbColore(dgwCanali.Rows(i).Cells(2).Value.ToString)
            Next
            For i As Integer = 0 To cPaginaTrend.NUM_ALLARMI - 1
                With dgwAllarmiPag.Rows(i)
                    mPagina.AllarmeIng(i) = Slot(.Cells(1).Value)
                    ' The threshold cell holds one of the strings "0" to "4", which are converted
                    ' back to the index.
                    mPagina.AllarmeIndex(i) = CInt(.Cells(2).Value)
                    mPagina.AllarmeColore(i) = ArgbColore(.Cells(3).Value.ToString)
                    mPagina.VisRealTime(i) = CBool(.Cells(4).Value)
                End With
            Next
            mPagina.LimiteAlto = nudLimiteAlto.Value
            mPagina.LimiteBasso = nudLimiteBasso.Value
            mPagina.Zoom = nudZoom.Value
            mPagina.Aggiornamento = nudAggiornamento.Value
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Load reads the title and empty-slot fields. Their translations take effect only if this runs
    ''' before the dialog is shown. Each lookup falls back to the current text.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        If Lang.SetSection("fPaginaDlg") Then
            mDescrNulla = Lang.CercaVoce("DescrNulla", mDescrNulla)
            mScala = Lang.CercaVoce("Scala", mScala)
            mNuovaPag = Lang.CercaVoce("NuovaPag", mNuovaPag)
            mModificaPag = Lang.CercaVoce("ModificaPag", mModificaPag)
            mNessuno = Lang.CercaVoce("Nessuno", mNessuno)
            For Each l As Control In New Control() {lDescrizione, lLimiteAlto, lLimiteBasso, lZoom, lAggiornamento}
                l.Text = Lang.CercaVoce(l.Name, l.Text)
            Next
            For Each col As DataGridViewColumn In dgwCanali.Columns
                col.HeaderText = Lang.CercaVoce(col.Name, col.HeaderText)
            Next
            For Each col As DataGridViewColumn In dgwAllarmiPag.Columns
                col.HeaderText = Lang.CercaVoce(col.Name, col.HeaderText)
            Next
        End If
        ' The Cancel caption comes from the shared section even when the dialog's own section is
        ' missing.
        If Lang.SetSection("Generali") Then Cancel_Button.Text = Lang.CercaVoce("bCancel", Cancel_Button.Text)
    End Sub

End Class
