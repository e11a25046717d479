' Implements a mail configuration form whose behaviour lives almost entirely in a separate
' fMailConfClass instance. On Load the form hands that instance references to its own text boxes,
' check boxes, grid, numeric port field and status label. The form's properties read from it, and
' the new, edit, copy, delete and save actions run the base form's step first and then its own.
' Data loading is left to it, and language updates are applied to the form's captions before being
' passed on.
Imports ClassiBase
Imports ClassiGen
Imports System.Windows.Forms
Imports GestioneUtenti
Imports GestioneOrario

Public Class fMailConf

    Inherits fCollPlus

    ''' <summary>
    ''' Holds the mail settings logic; the Utente, ExitSalva, Modificato and connection string
    ''' values are all kept here rather than in the form.
    ''' </summary>
    Private Contenuto As New fMailConfClass
    ''' <summary>
    ''' Status bar text; it starts as "Pronto", may be replaced by the language file, and is shown
    ''' again on every UpdateLanguage call.
    ''' </summary>
    Private mPronto As String = "Pronto"

    Public Property Utente() As cUtente
        Get
            Return Contenuto.Utente
        End Get
        Set(ByVal value As cUtente)
            Contenuto.Utente = value
        End Set
    End Property

    ''' <summary>
    ''' Routes the connection string supplied through the base form to Contenuto, which does the
    ''' data access.
    ''' </summary>
    Protected Overrides Sub CustomConnectionString(ByVal Str As String)
        Contenuto.ConnectionString = Str
    End Sub

    Public Overrides Property ExitSalva() As Boolean
        Get
            Return Contenuto.ExitSalva
        End Get
        Set(ByVal value As Boolean)
            Contenuto.ExitSalva = value
        End Set
    End Property

    Public Overrides Property Applica() As Boolean
        Get
            Return Contenuto.Applica
        End Get
        Protected Set(ByVal value As Boolean)
            MyBase.Applica = value
        End Set
    End Property

    Public Overrides ReadOnly Property Modificato() As Boolean
        Get
            Return Contenuto.Modificato
        End Get
    End Property

    ''' <summary>
    ''' Passes the closing event arguments on, so Contenuto's handling applies to this close.
    ''' </summary>
    Private Sub fMailConf_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Contenuto.BaseFormClosing(e)
    End Sub

    Private Sub fMailConf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Contenuto works on the form's own control instances, so any value it writes to them
        ' appears directly on screen.
        Contenuto.Dgw = dgwMail
        Contenuto.StatusLabel = Me.StatusLabel

        Contenuto.SMTP = tbSMTP
        Contenuto.IndMitt = tbIndMitt
        Contenuto.Soggetto = tbSoggetto
        Contenuto.Corpo = tbBody

        Contenuto.AbilitaCredenziali = cbAbAut
        Contenuto.NomeUtente = tbUtente
        Contenuto.Password = tbPassword
        Contenuto.Dominio = tbDominio
        Contenuto.Porta = nudPort

        Contenuto.AbilitaOrario = cbAbilitaOrario

        Contenuto.StSogg = tbStSogg
        Contenuto.StForRT = tbStForRt
        Contenuto.StForDL = tbStForDL

    End Sub

    ''' <summary>
    ''' The base form's step always runs before Contenuto's, and the same order is kept in the four
    ''' actions below.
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
        Return Contenuto.CaricaDati()
    End Function

    ''' <summary>
    ''' Each lookup passes the current text as the default, so a missing entry leaves that caption
    ''' unchanged.
    ''' </summary>
    Public Overrides Sub UpdateLanguage(ByVal Lang As cLanguage)

        MyBase.UpdateLanguage(Lang)

        If Lang.SetSection("fMailConf") Then

            Me.Text = Lang.CercaVoce("Title", Me.Text)
            BaseMenuItem.Text = Lang.CercaVoce("Menu", BaseMenuItem.Text)
            GroupBox1.Text = Lang.CercaVoce("GroupBox1", GroupBox1.Text)
            Label1.Text = Lang.CercaVoce("label1", Label1.Text)
            Label2.Text = Lang.CercaVoce("label2", Label2.Text)
            Label4.Text = Lang.CercaVoce("label4", Label4.Text)
            cbAbAut.Text = Lang.CercaVoce("cbAbAut", cbAbAut.Text)
            Label5.Text = Lang.CercaVoce("label5", Label5.Text)
            Label6.Text = Lang.CercaVoce("label6", Label6.Text)
            Label7.Text = Lang.CercaVoce("label7", Label7.Text)
            GroupBox2.Text = Lang.CercaVoce("GroupBox2", GroupBox2.Text)
            cbAbilitaOrario.Text = Lang.CercaVoce("cbAbilitaOrario", cbAbilitaOrario.Text)

            ' Only the first two grid columns are translated: i = 0 looks up key "dgwMailCol1" and
            ' i = 1 looks up "dgwMailCol2".
            For i As Integer = 0 To 1
                dgwMail.Columns(i).HeaderText = Lang.CercaVoce("dgwMailCol" & (i + 1), dgwMail.Columns(i).HeaderText)
            Next

            GroupBox3.Text = Lang.CercaVoce("GroupBox3", GroupBox3.Text)
            Label3.Text = Lang.CercaVoce("label3", Label3.Text)
            Label8.Text = Lang.CercaVoce("label8", Label8.Text)
            GroupBox4.Text = Lang.CercaVoce("GroupBox4", GroupBox4.Text)
            lStOgg.Text = Lang.CercaVoce("lStOgg", lStOgg.Text)
            lStForRT.Text = Lang.CercaVoce("lStForRT", lStForRT.Text)
            lStForDL.Text = Lang.CercaVoce("lStForDL", lStForDL.Text)

        End If

        ' The ready text comes from the shared "Generali" section, not from this form's section.
        If Lang.SetSection("Generali") Then
            mPronto = Lang.CercaVoce("Pronto", mPronto)
        End If

        StatusLabel.Text = mPronto

        ' Contenuto updates its own texts last, after the form's captions are set.
        Contenuto.UpdateLanguage(Lang)

    End Sub

End Class
