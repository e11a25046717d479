' A Windows Forms window built on ClassiBase.fCollPlus that passes nearly all of its logic and
' state to a fGestSmsClass instance. The properties read from and write to that instance. The Load
' handler gives it the grid, status label and input controls. Each editing override calls the base
' class first and then the same method on the instance. UpdateLanguage sets the visible captions
' and then lets the instance update itself.
Imports System.Windows.Forms

Public Class fGestSms
    Inherits ClassiBase.fCollPlus
    ''' <summary>
    ''' Single owner of the form's data and behaviour; every override below forwards to it.
    ''' </summary>
    Dim Contenuto As New fGestSmsClass
    ''' <summary>
    ''' Fallback status text, replaced by the "Pronto" entry of the "Generali" language section when
    ''' that section exists.
    ''' </summary>
    Dim mPronto As String = "Pronto"

    Public Overloads Property Utente() As GestioneUtenti.cUtente
        Get
            Utente = Contenuto.Utente
        End Get
        Set(ByVal value As GestioneUtenti.cUtente)
            Contenuto.Utente = value
        End Set
    End Property

    ''' <summary>
    ''' The connection string is stored only on Contenuto, not on the form.
    ''' </summary>
    Protected Overloads Overrides Sub CustomConnectionString(ByVal Str As String)
        Contenuto.ConnectionString = Str
    End Sub

    Public Overrides Property ExitSalva() As Boolean
        Get
            Return Contenuto.ExitSalva
        End Get
        Set(ByVal Value As Boolean)
            Contenuto.ExitSalva = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads come from Contenuto, while the protected setter stores into the base class, so the two
    ''' sides use different state.
    ''' </summary>
    Public Overrides Property Applica() As Boolean
        Get
            Return Contenuto.Applica
        End Get
        Protected Set(ByVal Value As Boolean)
            MyBase.Applica = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Modificato() As Boolean
        Get
            Return Contenuto.Modificato
        End Get
    End Property

    ''' <summary>
    ''' The closing event args are passed on, so Contenuto receives the same request object the form
    ''' got.
    ''' </summary>
    Private Sub fGestSms_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Contenuto.BaseFormClosing(e)
    End Sub

    ''' <summary>
    ''' Until this runs, Contenuto holds no references to these controls.
    ''' </summary>
    Private Sub fGestSms_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Contenuto.Dgw = dgwSms
        Contenuto.StatusLabel = StatusLabel()
        Contenuto.Porta = cbPorta
        Contenuto.Baud = cbBaud
        Contenuto.Timeout = nudTimeout
        Contenuto.Soggetto = tbSoggetto
        Contenuto.AbilitaOrario = cbAbilitaOrario
        Contenuto.StSogg = tbStSogg
        Contenuto.StForRT = tbStForRt
        Contenuto.StForDL = tbStForDL
    End Sub

    ''' <summary>
    ''' Base behaviour runs before Contenuto's in this and the following overrides.
    ''' </summary>
    Protected Overrides Sub Nuovo(ByVal e As System.EventArgs)
        MyBase.Nuovo(e)
        Contenuto.Nuovo(e)
    End Sub

    Protected Overrides Sub Modifica(ByVal e As System.EventArgs)
        MyBase.Modifica(e)
        Contenuto.Modifica(e)
    End Sub
    Protected Overrides Sub Copia(ByVal e As System.EventArgs)
        MyBase.Copia(e)
        Contenuto.Copia(e)
    End Sub
    Protected Overrides Sub Elimina(ByVal e As System.EventArgs)
        MyBase.Elimina(e)
        Contenuto.Elimina(e)
    End Sub
    Protected Overrides Sub Salva(ByVal e As System.EventArgs)
        MyBase.Salva(e)
        Contenuto.Salva(e)
    End Sub
    Public Overrides Function CaricaDati() As Boolean
        CaricaDati = Contenuto.CaricaDati()
    End Function
    Public Overrides Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage)
        MyBase.UpdateLanguage(Lang)
        ' Every lookup passes the current text as default, so a missing key leaves the caption
        ' unchanged.
        If Lang.SetSection("fGestSms") Then
            Me.Text = Lang.CercaVoce("Title", Me.Text)
            BaseMenuItem.Text = Lang.CercaVoce("Menu", BaseMenuItem.Text)
            GroupBox1.Text = Lang.CercaVoce("GroupBox1", GroupBox1.Text)
            Label1.Text = Lang.CercaVoce("label1", Label1.Text)
            Label2.Text = Lang.CercaVoce("label2", Label2.Text)
            lTimeout.Text = Lang.CercaVoce("lTimeout", lTimeout.Text)
            GroupBox2.Text = Lang.CercaVoce("GroupBox2", GroupBox2.Text)
            cbAbilitaOrario.Text = Lang.CercaVoce("cbAbilitaOrario", cbAbilitaOrario.Text)
            ' Only the first two grid columns are translated, with keys "dgwSmsCol1" and
            ' "dgwSmsCol2"; the grid needs at least two columns.
            For i As Integer = 0 To 1
                dgwSms.Columns(i).HeaderText = Lang.CercaVoce("dgwSmsCol" & (i + 1), dgwSms.Columns(i).HeaderText)
            Next
            GroupBox3.Text = Lang.CercaVoce("GroupBox3", GroupBox3.Text)
            Label3.Text = Lang.CercaVoce("label3", Label3.Text)

            GroupBox4.Text = Lang.CercaVoce("GroupBox4", GroupBox4.Text)
            lStOgg.Text = Lang.CercaVoce("lStOgg", lStOgg.Text)
            lStForRT.Text = Lang.CercaVoce("lStForRT", lStForRT.Text)
            lStForDL.Text = Lang.CercaVoce("lStForDL", lStForDL.Text)
        End If
        If Lang.SetSection("Generali") Then
            mPronto = Lang.CercaVoce("Pronto", mPronto)
        End If
        ' Set even when "Generali" is absent, keeping the previous mPronto value.
        StatusLabel.Text = mPronto
        Contenuto.UpdateLanguage(Lang)
    End Sub

End Class
