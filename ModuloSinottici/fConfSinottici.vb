''' <summary>
''' Configura > Sinottici: the synoptic pages of the configuration database. SaveDirectory is the
''' program folder; background images are copied into its Immagini folder.
''' </summary>
Public Class fConfSinottici
    Inherits ClassiBase.fCollPlus

    ''' <summary>
    ''' Contenuto keeps the data, the modified state and the saving, and the properties and commands
    ''' below forward to it.
    ''' </summary>
    Private Contenuto As New fConfSinotticiClass
    Private mPronto As String = "Pronto"

    Public Property Utente() As GestioneUtenti.cUtente
        Get
            Return Contenuto.Utente
        End Get
        Set(ByVal value As GestioneUtenti.cUtente)
            Contenuto.Utente = value
        End Set
    End Property
    Public Property AbilitaGruppi() As Boolean
        Get
            Return Contenuto.AbilitaGruppi
        End Get
        Set(ByVal value As Boolean)
            Contenuto.AbilitaGruppi = value
        End Set
    End Property
    Public Property SaveDirectory() As String
        Get
            Return Contenuto.SaveDirectory
        End Get
        Set(ByVal value As String)
            Contenuto.SaveDirectory = value
        End Set
    End Property

    Protected Overrides Sub CustomConnectionString(ByVal Str As String)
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
    ''' Reads come from Contenuto, but a set reaches only the base form, so it leaves Contenuto's
    ''' value as it was.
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

    Private Sub fConfSinottici_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Contenuto.BaseFormClosing(e)
    End Sub

    ''' <summary>
    ''' Each command runs the base form's handling first, then Contenuto's.
    ''' </summary>
    Protected Overrides Sub Nuovo(ByVal e As EventArgs)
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
        ' The grid and status label are handed over on every load, before Contenuto.CaricaDati
        ' runs, so Contenuto already holds them when it loads.
        Contenuto.Dgw = dgwSinottici
        Contenuto.StatusLabel = StatusLabel()
        Return Contenuto.CaricaDati()
    End Function

    Private Sub dgwSinottici_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgwSinottici.CellDoubleClick
        ' RowIndex is -1 for the column header, so a double-click there opens no edit. The cell's
        ' event args reach Modifica as plain EventArgs.
        If e.RowIndex >= 0 Then Modifica(e)
    End Sub

    Public Overrides Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage)
        MyBase.UpdateLanguage(Lang)
        If Lang.SetSection("fConfSinottici") Then
            Text = Lang.CercaVoce("Title", Text)
            BaseMenuItem.Text = Lang.CercaVoce("Menu", BaseMenuItem.Text)
            ' Each header is looked up under its column's Name, so a new column needs only a
            ' matching language entry and no change to the loop.
            For Each col As DataGridViewColumn In dgwSinottici.Columns
                col.HeaderText = Lang.CercaVoce(col.Name, col.HeaderText)
            Next
        End If
        If Lang.SetSection("Generali") Then mPronto = Lang.CercaVoce("Pronto", mPronto)
        ' This is set even when neither section is found, so the status text always goes back to
        ' the ready message.
        StatusLabel.Text = mPronto
        ' Contenuto's texts are updated after the form's own.
        Contenuto.UpdateLanguage(Lang)
    End Sub

End Class
