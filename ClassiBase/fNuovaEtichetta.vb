''' <summary>
''' Dialog for creating or editing a label made of a name and a numeric range with one or two bound
''' operators. Before showing the dialog, the caller sets CustomLabel (ID 0 means new) and
''' ListaEtichette. Load fills the combo boxes and fields from that label. OK runs ValidaCampi,
''' which writes the fields back into the same cCustomLabel object and checks for overlaps through
''' ListaEtichette.Sovrappone. The dialog closes with OK only if every check passes. UpdateLanguage
''' swaps the captions and messages for translated text and keeps the Italian defaults when an entry
''' is missing.
''' </summary>
Public Class fNuovaEtichetta
    Implements ILanguage
    ''' <summary>
    ''' A fresh instance has ID 0, so the dialog opens in "new label" mode unless the caller assigns
    ''' an existing label.
    ''' </summary>
    Private mCustomLabel As New cCustomLabel
    Private mListaEtichette As IListaLabel
    ''' <summary>
    ''' Copied from the label's ID on Load and passed to Sovrappone together with the edited label.
    ''' </summary>
    Private mID As Integer = 0
    Private mNewLabel As String = "Nuova Etichetta"
    Private mModLabel As String = "Modifica Etichetta"
    Private mNullName As String = "Il nome non può essere nullo"
    Private mDueVincoli As String = "Specificare entrambi i vincoli"
    Private mVincoloMaggiore As String = "Il valore del primo vincolo deve essere minore del valore del secondo"
    Private mSovrappone As String = "L'etichetta è definita in un intervallo che si sovrappone con altri"
    Private mMsgBoxCap As String = "Etichette"

#Region "Public Property"
    Public Property CustomLabel() As cCustomLabel
        Get
            Return mCustomLabel
        End Get
        Set(ByVal value As cCustomLabel)
            mCustomLabel = value
        End Set
    End Property

    Public Property ListaEtichette() As IListaLabel
        Get
            Return mListaEtichette
        End Get
        Set(ByVal value As IListaLabel)
            mListaEtichette = value
        End Set
    End Property

    ''' <summary>
    ''' Applies the same number of decimal places to both limit boxes.
    ''' </summary>
    Public WriteOnly Property Decimali() As Integer
        Set(ByVal value As Integer)
            nudVal1.DecimalPlaces = value
            nudVal2.DecimalPlaces = value
        End Set
    End Property
#End Region


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' On failure the dialog stays open so the user can correct the field that ValidaCampi
        ' reported.
        If ValidaCampi() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New()
        InitializeComponent()
        ' Supplies a default list so ValidaCampi can call Sovrappone even if the caller never sets
        ' ListaEtichette.
        mListaEtichette = New cListaLabel

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: name, then a second bound whenever the first operator is &gt;
    ''' or &gt;=, then that the bounds are ascending, then overlap. The label object is updated
    ''' before the overlap test, so after an overlap failure it already holds the edited values.
    ''' </summary>
    Private Function ValidaCampi() As Boolean
        ValidaCampi = True
        ' controllo nome
        If tbNome.Text.Trim() = "" Then
            MsgBox(mNullName, MsgBoxStyle.Information, mMsgBoxCap)
            Return False
        End If
        If (cbOp1.SelectedIndex > 0) And (cbOp2.SelectedIndex = 0) Then
            MsgBox(mDueVincoli, MsgBoxStyle.Information, mMsgBoxCap)
            Return False
        End If
        If (cbOp1.SelectedIndex > 0) And (cbOp2.SelectedIndex > 0) Then
            ' Equal limits are rejected too: 5 and 5 fails, and 5 and 6 passes.
            If nudVal1.Value >= nudVal2.Value Then
                MsgBox(mVincoloMaggiore, MsgBoxStyle.Information, mMsgBoxCap)
                Return False
            End If
        End If
        mCustomLabel.Nome = tbNome.Text.Trim()
        ' The Decimal values are narrowed to Single, so very fine decimals can lose precision.
        mCustomLabel.PrimoLimite = CType(nudVal1.Value, Single)
        mCustomLabel.SecondoLimite = CType(nudVal2.Value, Single)
        ' Combo index 0, 1 and 2 (=, >, >=) maps to enum values 1, 2 and 3.
        mCustomLabel.PrimoOperatore = CType(cbOp1.SelectedIndex + 1, cCustomLabel.OPERATORE_LABEL)
        If cbOp2.SelectedIndex = 0 Then
            mCustomLabel.SecondoOperatore = cCustomLabel.OPERATORE_LABEL.OL_NO
        Else
            ' Index 1 or 2 (<, <=) maps to 4 or 5. For example, "<=" at index 2 becomes 5, and
            ' Load reverses this with 5 - 3 = 2.
            mCustomLabel.SecondoOperatore = CType(cbOp2.SelectedIndex + 3, cCustomLabel.OPERATORE_LABEL)
        End If
        ' controlla eventuali conflitti
        If mListaEtichette.Sovrappone(mCustomLabel, mID) Then
            MsgBox(mSovrappone, MsgBoxStyle.Information, mMsgBoxCap)
            Return False
        End If

    End Function
#Region "Language"

    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        ' When a section is missing, the built-in texts stay in place.
        If Lang.SetSection("fNuovaEtichetta") Then
            Label1.Text = Lang.CercaVoce("label1", Label1.Text)
            Label2.Text = Lang.CercaVoce("label2", Label2.Text)
            Label3.Text = Lang.CercaVoce("label3", Label3.Text)
            mNewLabel = Lang.CercaVoce("NuovaEt", mNewLabel)
            mModLabel = Lang.CercaVoce("ModEt", mModLabel)
            mNullName = Lang.CercaVoce("NomeNullo", mNullName)
            mDueVincoli = Lang.CercaVoce("DueVincoli", mDueVincoli)
            mVincoloMaggiore = Lang.CercaVoce("VincoloMaggiore", mVincoloMaggiore)
            mSovrappone = Lang.CercaVoce("Sovrappone", mSovrappone)
        End If
        If Lang.SetSection("Generali") Then
            Cancel_Button.Text = Lang.CercaVoce("bCancel", Cancel_Button.Text)
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
        End If
    End Sub

#End Region

    Private Sub fNuovaEtichetta_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cbOp1.Items.Clear()
        cbOp1.Items.Add("=")
        cbOp1.Items.Add(">")
        cbOp1.Items.Add(">=")
        cbOp2.Items.Clear()
        cbOp2.Items.Add("No")
        cbOp2.Items.Add("<")
        cbOp2.Items.Add("<=")

        ' ID 0 selects the blank "new" form, and any other value loads the existing label.
        If mCustomLabel.ID = 0 Then
            mID = 0
            tbNome.Text = ""
            ' Setting cbOp1 to index 0 raises its change handler, which forces cbOp2 to "No" and
            ' disables it.
            cbOp1.SelectedIndex = 0
            cbOp2.SelectedIndex = 0
            nudVal1.Value = 0.0
            nudVal2.Value = 0.0
            Me.Text = mNewLabel
        Else
            mID = mCustomLabel.ID
            tbNome.Text = mCustomLabel.Nome
            ' cbOp1 is set before cbOp2 because the cbOp1 handler resets cbOp2 when "=" is chosen.
            ' In the other order, a saved second operator would be overwritten.
            cbOp1.SelectedIndex = CType(mCustomLabel.PrimoOperatore, Integer) - 1
            If mCustomLabel.SecondoOperatore = cCustomLabel.OPERATORE_LABEL.OL_NO Then
                cbOp2.SelectedIndex = 0
            Else
                cbOp2.SelectedIndex = CType(mCustomLabel.SecondoOperatore, Integer) - 3
            End If
            ' NumericUpDown throws if a stored limit lies outside the control's Minimum and
            ' Maximum.
            nudVal1.Value = CType(mCustomLabel.PrimoLimite, Decimal)
            nudVal2.Value = CType(mCustomLabel.SecondoLimite, Decimal)
            Me.Text = mModLabel
        End If
        tbNome.Focus()
    End Sub

    Private Sub cbOp1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbOp1.SelectedIndexChanged
        ' "=" fixes a single value, so no upper bound is allowed and the second operator is locked
        ' to "No".
        If cbOp1.SelectedIndex = 0 Then
            cbOp2.SelectedIndex = 0
            cbOp2.Enabled = False
        Else
            cbOp2.Enabled = True
        End If
    End Sub

  
End Class
