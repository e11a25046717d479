' Gives list-style forms a shared frame of menu items and toolbar buttons that derived forms fill
' in. Each click handler forwards to an overridable hook, and the menu item and the toolbar button
' for the same action call the same hook. Derived forms override the hooks to do the work. Load
' and FormClosing are passed on to their own hooks in the same way. The properties let callers set
' the menu text, the button tooltips and the Copia visibility without reaching the controls.
Imports System.Windows

Public Class fBaseColl

    ''' <summary>
    ''' The value lives in the Text of MyToolStripMenuItem, not in a field, so reading it returns
    ''' whatever the control holds now.
    ''' </summary>
    Public Property MenuText() As String
        Get
            Return Me.MyToolStripMenuItem.Text
        End Get
        Set(ByVal value As String)
            Me.MyToolStripMenuItem.Text = value
        End Set
    End Property

    Public Property NuovoToolTip() As String
        Get
            Return Me.NuovoToolStripButton.ToolTipText
        End Get
        Set(ByVal value As String)
            Me.NuovoToolStripButton.ToolTipText = value
        End Set
    End Property

    ''' <summary>
    ''' The Modifica tooltip is kept on ToolStripButton1, which is also the button whose click calls
    ''' Modifica.
    ''' </summary>
    Public Property ModificaToolTip() As String
        Get
            Return Me.ToolStripButton1.ToolTipText
        End Get
        Set(ByVal value As String)
            Me.ToolStripButton1.ToolTipText = value
        End Set
    End Property

    Public Property CopiaToolTip() As String
        Get
            Return Me.CopiaToolStripButton.ToolTipText
        End Get
        Set(ByVal value As String)
            Me.CopiaToolStripButton.ToolTipText = value
        End Set
    End Property
''' <summary>
''' The setter shows or hides the Copia button and the Copia menu item together, but the getter
''' reads only the button, so the two can disagree if the menu item is changed elsewhere.
''' </summary>
Public Property CopiaVisible() As Boolean
        Get
            Return Me.CopiaToolStripButton.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.CopiaToolStripButton.Visible = value
            Me.CopiaToolStripMenuItem.Visible = value
        End Set
    End Property
    ''' <summary>
    ''' The Elimina tooltip is kept on ToolStripButton2, which is also the button whose click calls
    ''' Elimina.
    ''' </summary>
    Public Property EliminaToolTip() As String
        Get
            Return Me.ToolStripButton2.ToolTipText
        End Get
        Set(ByVal value As String)
            Me.ToolStripButton2.ToolTipText = value
        End Set
    End Property

    Public Property SalvaToolTip() As String
        Get
            Return Me.SalvaToolStripButton.ToolTipText
        End Get
        Set(ByVal value As String)
            Me.SalvaToolStripButton.ToolTipText = value
        End Set
    End Property

    ''' <summary>
    ''' The base forms of Nuovo, Modifica, Elimina, Copia and Salva are empty, so clicking their
    ''' button or menu item does nothing unless a derived form overrides the hook.
    ''' </summary>
    Protected Overridable Sub Nuovo(ByVal e As EventArgs)
	
    End Sub

    Protected Overridable Sub Modifica(ByVal e As EventArgs)
	
    End Sub

    Protected Overridable Sub Elimina(ByVal e As EventArgs)
	
    End Sub
    Protected Overridable Sub Copia(ByVal e As EventArgs)

    End Sub
    Protected Overridable Sub Salva(ByVal e As EventArgs)
	
    End Sub

    ''' <summary>
    ''' Close raises FormClosing, which reaches BaseFormClosing, where an override can set e.Cancel
    ''' to keep the form open.
    ''' </summary>
    Protected Overridable Sub Esci(ByVal e As EventArgs)
        Me.Close()
    End Sub

#Region "GESTIONE EVENTI"


    Private Sub NuovoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuovoToolStripMenuItem.Click
        Nuovo(e)
    End Sub

    Private Sub ModificaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModificaToolStripMenuItem.Click
        Modifica(e)
    End Sub

    Private Sub EliminaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EliminaToolStripMenuItem.Click
        Elimina(e)
    End Sub

    Private Sub NuovoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuovoToolStripButton.Click
        Nuovo(e)
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Modifica(e)
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Elimina(e)
    End Sub

    Private Sub SalvaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalvaToolStripMenuItem.Click
        Salva(e)
    End Sub

    Private Sub EsciToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EsciToolStripMenuItem.Click
        Esci(e)
    End Sub

    ''' <summary>
    ''' The same args object is passed on, so if the hook sets Cancel, the close is stopped.
    ''' </summary>
    Private Sub fBaseColl_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        BaseFormClosing(e)
    End Sub

    ''' <summary>
    ''' Derived forms override BaseFormLoad instead of attaching their own Load handler.
    ''' </summary>
    Private Sub fBaseColl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BaseFormLoad(e)
    End Sub

    Protected Overridable Sub BaseFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
    End Sub
    Protected Overridable Sub BaseFormLoad(ByVal e As EventArgs)
    End Sub
    ''' <summary>
    ''' Gives code outside the class access to sl.
    ''' </summary>
    Function StatusLabel() As System.Windows.Forms.ToolStripStatusLabel

        Return Me.sl

    End Function

#End Region

#Region "COndifiche e Animazione"

Private Sub SalvaToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalvaToolStripButton.Click
    Salva(e)
End Sub

Private Sub CopiaToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopiaToolStripMenuItem.Click
Copia(e)
End Sub

    Private Sub CopiaToolStripButton_Click(sender As Object, e As EventArgs) Handles CopiaToolStripButton.Click
        Copia(e)
    End Sub
#End Region

End Class
