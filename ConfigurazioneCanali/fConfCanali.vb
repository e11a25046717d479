''' <summary>
''' Configura > Ingressi. ConnectionString is the data database (CEAMTF), ConnectionStringConf the
''' configuration one the inputs live in; the licence's limits are set before CaricaDati.
''' </summary>
Public Class fConfCanali
    Inherits ClassiBase.fCollPlus

    ''' <summary>
    ''' Every command, property and load below is forwarded to this object, which does the grid
    ''' filling, the dialogs and the saving; the form only supplies its grid and status label.
    ''' </summary>
    Private Contenuto As New fConfCanaliClass
    Private mConnStrConf As String
    Private mSaveDirectory As String = ""
    Private mPath As String = ""
    ''' <summary>
    ''' Default status text; UpdateLanguage may replace it and then writes it to the status label.
    ''' </summary>
    Private mPronto As String = "Pronto"

    Public ReadOnly Property Classe() As fConfCanaliClass
        Get
            Return Contenuto
        End Get
    End Property
    Public Property ConnectionStringConf() As String
        Get
            Return mConnStrConf
        End Get
        Set(ByVal value As String)
            mConnStrConf = value
            ' The configuration string becomes Contenuto's ConnectionString; nothing else in this
            ' class passes a connection string to Contenuto, so the inputs are read and written
            ' with this one.
            Contenuto.ConnectionString = value
        End Set
    End Property
    Public Property Utente() As GestioneUtenti.cUtente
        Get
            Return Contenuto.Utente
        End Get
        Set(ByVal value As GestioneUtenti.cUtente)
            Contenuto.Utente = value
        End Set
    End Property
    Public Property AbilitaManutenzione() As Boolean
        Get
            Return Contenuto.AbilitaManutenzione
        End Get
        Set(ByVal value As Boolean)
            Contenuto.AbilitaManutenzione = value
        End Set
    End Property
    Public Property MaxIngressi() As Integer
        Get
            ' The limit is kept on Contenuto's collection of inputs, not on the form, so it is in
            ' place when Contenuto loads and edits.
            Return Contenuto.MyTableCollection.MaxIngressi
        End Get
        Set(ByVal value As Integer)
            Contenuto.MyTableCollection.MaxIngressi = value
        End Set
    End Property
    Public Property BloccoDispositivi() As Boolean
        Get
            Return Contenuto.MyTableCollection.BloccoDispositivi
        End Get
        Set(ByVal value As Boolean)
            ' Both the collection and the device list get the lock; the collection's value decides
            ' the device of a new input in fConfCanaliClass.CustomNuovo, so setting only one would
            ' let the two disagree.
            Contenuto.MyTableCollection.BloccoDispositivi = value
            Contenuto.ListaDispositivi.BloccoDispositivi = value
        End Set
    End Property
    Public Property UnicoDispositivo() As String
        Get
            Return Contenuto.MyTableCollection.UnicoDispositivo
        End Get
        Set(ByVal value As String)
            ' Paired like BloccoDispositivi: when the lock is on, the collection's value becomes a
            ' new input's device, and the device list holds the same value.
            Contenuto.MyTableCollection.UnicoDispositivo = value
            Contenuto.ListaDispositivi.UnicoDispositivo = value
        End Set
    End Property
    Public Property BloccoIndirizzi() As Boolean
        Get
            Return Contenuto.MyTableCollection.BloccoIndirizzi
        End Get
        Set(ByVal value As Boolean)
            ' Read by fConfCanaliClass.Prepara and passed to each input dialog, where it locks the
            ' address of an existing input.
            Contenuto.MyTableCollection.BloccoIndirizzi = value
        End Set
    End Property
    ''' <summary>
    ''' Folder the program starts from.
    ''' </summary>
    Public Property SaveDirectory() As String
        Get
            Return mSaveDirectory
        End Get
        Set(ByVal value As String)
            mSaveDirectory = value
        End Set
    End Property
    ''' <summary>
    ''' Folder of the drivers' descriptions for the current language.
    ''' </summary>
    Public Property Path() As String
        Get
            Return mPath
        End Get
        Set(ByVal value As String)
            mPath = value
        End Set
    End Property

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
            ' Unsaved changes are tracked by Contenuto, so the base form asks it rather than its
            ' own state.
            Return Contenuto.Modificato
        End Get
    End Property

    Private Sub fConfCanali_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' The closing arguments go to Contenuto so it can act on the closing through e.
        Contenuto.BaseFormClosing(e)
    End Sub
    Private Sub fConfCanali_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' CaricaDati repeats these two assignments, so data can be loaded before the Load event
        ' has wired the grid.
        Contenuto.Dgw = dgwIngressi
        Contenuto.StatusLabel = StatusLabel()
    End Sub

    Protected Overrides Sub Nuovo(ByVal e As EventArgs)
        ' Each of the five commands runs the base form's version first, then Contenuto's.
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
        Contenuto.Dgw = dgwIngressi
        Contenuto.StatusLabel = StatusLabel()
        Return Contenuto.CaricaDati()
    End Function

    Private Sub dgwIngressi_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgwIngressi.CellDoubleClick
        ' RowIndex is -1 for the header row, so a double-click on a column header opens no dialog.
        If e.RowIndex >= 0 Then Modifica(e)
    End Sub

    Public Overrides Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage)
        MyBase.UpdateLanguage(Lang)
        ' Title, menu text and column headers are looked up only when the form's own section
        ' exists; columns are looked up by Name, so renaming a column changes its key.
        If Lang.SetSection("fConfCanali") Then
            Text = Lang.CercaVoce("Title", Text)
            BaseMenuItem.Text = Lang.CercaVoce("Menu", BaseMenuItem.Text)
            For Each col As DataGridViewColumn In dgwIngressi.Columns
                col.HeaderText = Lang.CercaVoce(col.Name, col.HeaderText)
            Next
        End If
        ' The status label is reset to the ready text on every language change, replacing whatever
        ' message it showed.
        If Lang.SetSection("Generali") Then mPronto = Lang.CercaVoce("Pronto", mPronto)
        StatusLabel.Text = mPronto
        ' Contenuto updates its own message texts after the form.
        Contenuto.UpdateLanguage(Lang)
    End Sub

End Class
