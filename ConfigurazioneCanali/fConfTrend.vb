''' <summary>
''' Configura > Pagine Trend. ConnectionString is the configuration database.
''' </summary>
Public Class fConfTrend
    Inherits ClassiBase.fCollPlus

    ''' <summary>
    ''' Does the grid filling, the page dialogs and the saving; the form forwards its commands and
    ''' properties to it.
    ''' </summary>
    Private Contenuto As New fConfTrendClass
    Private mPronto As String = "Pronto"

    Public ReadOnly Property Classe() As fConfTrendClass
        Get
            Return Contenuto
        End Get
    End Property
    Public Property Utente() As GestioneUtenti.cUtente
        Get
            Return Contenuto.Utente
        End Get
        Set(ByVal value As GestioneUtenti.cUtente)
            Contenuto.Utente = value
        End Set
    End Property

    Protected Overrides Sub CustomConnectionString(ByVal Str As String)
        ' The form's connection string goes straight to Contenuto; the base form's handler is not
        ' called here.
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

    Private Sub fConfTrend_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' The closing arguments go to Contenuto so it can act on the closing through e.
        Contenuto.BaseFormClosing(e)
    End Sub
    Private Sub fConfTrend_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' CaricaDati repeats these assignments, so loading works before the Load event has run.
        Contenuto.Dgw = dgwPagine
        Contenuto.StatusLabel = StatusLabel()
    End Sub

    Protected Overrides Sub Nuovo(ByVal e As EventArgs)
        ' Base form first, then Contenuto, for each of the five commands.
        MyBase.Nuovo(e)
        Contenuto.Nuovo(e)
    End Sub
    Protected Overrides Sub Modifica(ByVal e As EventArgs)
        MyBase.Modifica(e)
        Contenuto.Modifica(e)
    End Sub
    Protected Overrides Sub Copia(ByVal e As EventArgs)
        MyBase.Copia(e)
        Contenuto.Copia(e)
    End Sub
    Protected Overrides Sub Elimina(ByVal e As EventArgs)
        MyBase.Elimina(e)
        Contenuto.Elimina(e)
    End Sub
    Protected Overrides Sub Salva(ByVal e As EventArgs)
        MyBase.Salva(e)
        Contenuto.Salva(e)
    End Sub
    Public Overrides Function CaricaDati() As Boolean
        Contenuto.Dgw = dgwPagine
        Contenuto.StatusLabel = StatusLabel()
        Return Contenuto.CaricaDati()
    End Function

    Private Sub dgwPagine_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgwPagine.CellDoubleClick
        ' Row -1 is the header, so only a double-click on a data row opens the page for editing.
        If e.RowIndex >= 0 Then Modifica(e)
    End Sub

    Public Overrides Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage)
        MyBase.UpdateLanguage(Lang)
        ' Title, menu and headers change only when the form's section exists; headers are looked
        ' up by column Name.
        If Lang.SetSection("fConfTrend") Then
            Text = Lang.CercaVoce("Title", Text)
            BaseMenuItem.Text = Lang.CercaVoce("Menu", BaseMenuItem.Text)
            For Each col As DataGridViewColumn In dgwPagine.Columns
                col.HeaderText = Lang.CercaVoce(col.Name, col.HeaderText)
            Next
        End If
        ' The ready text is written to the status label on every language change, replacing any
        ' message there.
        If Lang.SetSection("Generali") Then mPronto = Lang.CercaVoce("Pronto", mPronto)
        StatusLabel.Text = mPronto
        ' Contenuto's message texts are updated last.
        Contenuto.UpdateLanguage(Lang)
    End Sub

End Class
