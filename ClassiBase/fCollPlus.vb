''' <summary>
''' Extends the base collection form with a connection string, an Applica flag, an ExitSalva flag
''' and a UserActive event. The five command overrides (save, new, edit, copy, delete) each raise
''' UserActive whenever the base form calls them, so a host can track user activity; OnUserActive
''' lets outside code raise the same event. Setting ConnectionString stores the value, then passes
''' it to the overridable CustomConnectionString hook, which is empty here so subclasses can react.
''' UpdateLanguage relabels the menu and status text from the "Generali" section, then copies the
''' menu texts into the toolbar tooltips.
''' </summary>
Public Class fCollPlus
    Inherits ClassiBase.fBaseColl
    Implements ILanguage
    Private mMod As Boolean = False
    Private mModificato As Boolean = False
    Private mApplica As Boolean = False
    Private mExitSalva As Boolean = True
    Private ConnStr As String

    Public Event UserActive()
    Public Property ConnectionString() As String
        Get
            Return ConnStr
        End Get
        Set(ByVal Value As String)
            ConnStr = Value
            ' The hook runs after the field is stored, so an override that reads ConnectionString
            ' already sees the new value.
            CustomConnectionString(ConnStr)
        End Set
    End Property
    Public Overridable Property Applica() As Boolean
        Get
            Return mApplica
        End Get
        Protected Set(ByVal Value As Boolean)
            mApplica = Value
        End Set
    End Property
    Public Overridable Property ExitSalva() As Boolean
        Get
            Return mExitSalva
        End Get
        Set(ByVal Value As Boolean)
            mExitSalva = Value
        End Set
    End Property
    Public Overridable ReadOnly Property Modificato() As Boolean
        Get
            Return mModificato
        End Get
    End Property
    ''' <summary>
    ''' Exposes the base form's protected menu item so code outside the class hierarchy can read or
    ''' replace it.
    ''' </summary>
    Public Property BaseMenuItem() As ToolStripMenuItem
        Get
            Return MyBase.MyToolStripMenuItem
        End Get
        Set(ByVal Value As ToolStripMenuItem)
            MyBase.MyToolStripMenuItem = Value
        End Set
    End Property
    Protected Overrides Sub Salva(ByVal e As System.EventArgs)
        RaiseEvent UserActive()
    End Sub
    Protected Overrides Sub Nuovo(ByVal e As System.EventArgs)
        RaiseEvent UserActive()
    End Sub
    Protected Overrides Sub Modifica(ByVal e As System.EventArgs)
        RaiseEvent UserActive()
    End Sub
    Protected Overrides Sub Copia(ByVal e As System.EventArgs)
        RaiseEvent UserActive()
    End Sub

    Protected Overrides Sub Elimina(ByVal e As System.EventArgs)
        RaiseEvent UserActive()
    End Sub

    ''' <summary>
    ''' Empty by default; subclasses override it to act on each new connection string.
    ''' </summary>
    Protected Overridable Sub CustomConnectionString(ByVal Str As String)

    End Sub

    Public Overridable Function CaricaDati() As Boolean

    End Function
    Public Overridable Sub OnUserActive()
        RaiseEvent UserActive()
    End Sub
    Public Overridable Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        ' When the section cannot be selected, every label keeps its current text; otherwise each
        ' lookup also receives the control's current text.
        If Lang.SetSection("Generali") Then
            NuovoToolStripMenuItem.Text = Lang.CercaVoce("bNuovo", NuovoToolStripMenuItem.Text)
            ModificaToolStripMenuItem.Text = Lang.CercaVoce("bModifica", ModificaToolStripMenuItem.Text)
            EliminaToolStripMenuItem.Text = Lang.CercaVoce("bElimina", EliminaToolStripMenuItem.Text)
            CopiaToolStripMenuItem.Text = Lang.CercaVoce("bCopia", CopiaToolStripMenuItem.Text)
            SalvaToolStripMenuItem.Text = Lang.CercaVoce("bSalva", SalvaToolStripMenuItem.Text)
            EsciToolStripMenuItem.Text = Lang.CercaVoce("bEsci", EsciToolStripMenuItem.Text)
            StatusLabel.Text = Lang.CercaVoce("Pronto", StatusLabel.Text)

            ' The tooltips are copied only after the menu texts are updated, so each button shows
            ' the translated text. ToolStripButton1 takes the Modifica text and ToolStripButton2
            ' takes the Elimina text.
            NuovoToolStripButton.ToolTipText = NuovoToolStripMenuItem.Text
            ToolStripButton1.ToolTipText = ModificaToolStripMenuItem.Text
            CopiaToolStripButton.ToolTipText = CopiaToolStripMenuItem.Text
            ToolStripButton2.ToolTipText = EliminaToolStripMenuItem.Text
            SalvaToolStripButton.ToolTipText = SalvaToolStripMenuItem.Text
        End If
    End Sub

End Class
