''' <summary>
''' The Database window: the program's databases and archives with their size, the install of the
''' databases that are missing and, once the program has stopped its work (Ricomincia), the move
''' of the data into a new historical archive.
''' </summary>
Public Class fDimData
    Implements ClassiBase.ILanguage

    ''' <summary>
    ''' Raised first in each button handler except Chiudi, before any work is done.
    ''' </summary>
    Public Event UserActive()

    ''' <summary>
    ''' Set only by the constructor; CaricaDati enables archiving only when it is True.
    ''' </summary>
    Private mRicomincia As Boolean
    ''' <summary>
    ''' Becomes True after a successful install or archive and is never reset by this class, so the
    ''' host can read it after the window closes.
    ''' </summary>
    Private mModificato As Boolean = False
    ''' <summary>
    ''' Holds the connection settings; CaricaDati copies its connection string into mConfig on every
    ''' call.
    ''' </summary>
    Private mInstall As New cInstallDB
    Private mConfig As New cConfigDB

#Region "Lingua"
    ''' <summary>
    ''' Default Italian texts; UpdateLanguage replaces them when the language file has the keys.
    ''' </summary>
    Private mNonTrovato As String = "Non trovato"
    Private mErrore As String = "Errore: "
    Private mConfArchivio As String = "I dati saranno spostati in un nuovo archivio. Continuare?"
    Private mArchivioCreato As String = "Archivio creato: "
    Private mInstallato As String = "Database installati."
    Private mMsgBoxCap As String = "Database"
#End Region

    Public Sub New(ByVal Ricomincia As Boolean)
        InitializeComponent()
        mRicomincia = Ricomincia
    End Sub

    Public Property DataSource() As String
        Get
            Return mInstall.DataSource
        End Get
        Set(ByVal value As String)
            mInstall.DataSource = value
        End Set
    End Property

    ''' <summary>Folder of the database files made from this window.</summary>
    Public Property MyPath() As String
        Get
            Return mInstall.PercorsoFile
        End Get
        Set(ByVal value As String)
            mInstall.PercorsoFile = value
        End Set
    End Property

    ''' <summary>True once a database or an archive has been made from this window.</summary>
    Public ReadOnly Property Modificato() As Boolean
        Get
            Return mModificato
        End Get
    End Property

    ''' <summary>Server of the window (set through DataSource, or directly by whoever hosts it).</summary>
    Public Property ConnectionString() As String
        Get
            Return mInstall.ConnectionString
        End Get
        Set(ByVal value As String)
            mInstall.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Lists CEAMTF, CEAMTF_CONFIG and the archives with their size in KB. Returns False with the
    ''' error shown in lInfo when the server can't be read.
    ''' </summary>
    Public Function CaricaDati() As Boolean
        ' The list and lInfo are cleared first, so a caller that wants to show a message must set
        ' lInfo after calling this.
        lvDb.Items.Clear()
        lInfo.Text = ""
        ' Copying on each load lets a changed ConnectionString take effect at the next refresh.
        mConfig.ConnectionString = mInstall.ConnectionString
        Dim nomi As New List(Of String)
        nomi.Add(cInstallDB.DB_DATI)
        nomi.Add(cInstallDB.DB_CONF)
        ' When the archive list can't be read, nothing is listed, not even the two main databases
        ' already in nomi, and both action buttons are disabled.
        If Not mInstall.SerHistDB() Then
            lInfo.Text = mErrore & mInstall.ExMessage
            bInstalla.Enabled = False
            bArchivia.Enabled = False
            Return False
        End If
        nomi.AddRange(mInstall.HistoricalDb)
        Dim mancante As Boolean = False
        For Each n As String In nomi
            ' A positive value is the size in KB, zero means not found and a negative value means
            ' an error whose text mConfig.ExMessage holds; for example 2048 shows as "2,048 KB"
            ' under a culture with a comma group separator.
            Dim d As Long = mConfig.DimensioneDatabase(n)
            Dim it As ListViewItem = lvDb.Items.Add(n)
            If d > 0 Then
                it.SubItems.Add(d.ToString("N0") & " KB")
            ElseIf d = 0 Then
                it.SubItems.Add(mNonTrovato)
                ' Only the two main databases count as missing; an archive that isn't found leaves
                ' install disabled.
                If n = cInstallDB.DB_DATI OrElse n = cInstallDB.DB_CONF Then mancante = True
            Else
                it.SubItems.Add(mErrore & mConfig.ExMessage)
            End If
        Next
        ' Install is offered only while a main database is missing; archive is offered only in
        ' Ricomincia mode with both main databases present.
        bInstalla.Enabled = mancante
        bArchivia.Enabled = mRicomincia AndAlso Not mancante
        Return True
    End Function

    Private Sub bInstalla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bInstalla.Click
        RaiseEvent UserActive()
        Cursor = Cursors.WaitCursor
        ' The cursor is restored before CaricaDati, which rereads the sizes so the list shows the
        ' new state.
        Dim ok As Boolean = mInstall.InstallaDatabase()
        Cursor = Cursors.Default
        If ok Then mModificato = True
        CaricaDati()
        ' Set after CaricaDati because that call clears lInfo; any read error CaricaDati wrote
        ' here is replaced.
        lInfo.Text = If(ok, mInstallato, mErrore & mInstall.ExMessage)
    End Sub

    Private Sub bArchivia_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bArchivia.Click
        RaiseEvent UserActive()
        ' Any answer but Yes leaves without touching the data.
        If MsgBox(mConfArchivio, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, mMsgBoxCap) <> MsgBoxResult.Yes Then Exit Sub
        Cursor = Cursors.WaitCursor
        Dim nome As String = mInstall.CreaArchivio()
        Cursor = Cursors.Default
        ' An empty name from CreaArchivio means failure, and ExMessage then holds the reason.
        If nome <> "" Then mModificato = True
        CaricaDati()
        lInfo.Text = If(nome <> "", mArchivioCreato & nome, mErrore & mInstall.ExMessage)
    End Sub

    Private Sub bAggiorna_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bAggiorna.Click
        RaiseEvent UserActive()
        CaricaDati()
    End Sub

    Private Sub bChiudi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bChiudi.Click
        Close()
    End Sub

    ''' <summary>
    ''' Each CercaVoce gets the current text as its default, so a missing key keeps it, and nothing
    ''' changes when the section is absent.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        If Lang.SetSection("fDimData") Then
            Text = Lang.CercaVoce("Title", Text)
            chNome.Text = Lang.CercaVoce("chNome", chNome.Text)
            chDim.Text = Lang.CercaVoce("chDim", chDim.Text)
            bInstalla.Text = Lang.CercaVoce("bInstalla", bInstalla.Text)
            bArchivia.Text = Lang.CercaVoce("bArchivia", bArchivia.Text)
            bAggiorna.Text = Lang.CercaVoce("bAggiorna", bAggiorna.Text)
            bChiudi.Text = Lang.CercaVoce("bChiudi", bChiudi.Text)
            mNonTrovato = Lang.CercaVoce("NonTrovato", mNonTrovato)
            mErrore = Lang.CercaVoce("Errore", mErrore)
            mConfArchivio = Lang.CercaVoce("ConfArchivio", mConfArchivio)
            mArchivioCreato = Lang.CercaVoce("ArchivioCreato", mArchivioCreato)
            mInstallato = Lang.CercaVoce("Installato", mInstallato)
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
        End If
    End Sub
End Class
