''' <summary>
''' A form that hands nearly all of its data work to one fScadenzeClass instance held in Contenuto.
''' The new, edit, copy, delete and save actions each run the base form's version first and then
''' Contenuto's. The ExitSalva, Modificato and CaricaDati members and the Applica getter read from
''' Contenuto. The Load handler passes the grid and the data and ID labels to Contenuto. The
''' connection string reaches Contenuto through CustomConnectionString.
''' </summary>
Public Class fScadenze

    ''' <summary>
    ''' One helper is created with the form, and every forwarding member below uses this same
    ''' instance.
    ''' </summary>
    Dim Contenuto As New fScadenzeClass

    Public Property Utente As GestioneUtenti.cUtente
        Get
            Utente = Contenuto.Utente
        End Get
        Set(ByVal value As GestioneUtenti.cUtente)
            ' The user is stored first and Livello is read afterwards, so value must not be
            ' Nothing.
            Contenuto.Utente = value
            ' Only the supervisor and administrator levels enable both channel-configuration
            ' items. Every other level disables them.
            If value.Livello = GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_SUPERVISORE Or value.Livello = GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_AMMINISTRATORE Then
                tsConfCanali.Enabled = True
                msConfCanali.Enabled = True
            Else
                tsConfCanali.Enabled = False
                msConfCanali.Enabled = False
            End If
        End Set
    End Property

    Protected Overrides Sub CustomConnectionString(ByVal Str As String)
        Contenuto.ConnectionString = Str
    End Sub

    Public Overrides Property ExitSalva() As Boolean
        Set(ByVal value As Boolean)
            Contenuto.ExitSalva = value
        End Set
        Get
            ExitSalva = Contenuto.ExitSalva
        End Get
    End Property

    Public Overrides Property Applica() As Boolean
        Protected Set(ByVal value As Boolean)
            MyBase.Applica = value
        End Set
        Get
            Return Contenuto.Applica
        End Get
    End Property

    Public Overrides ReadOnly Property Modificato() As Boolean
        Get
            Return Contenuto.Modificato
        End Get
    End Property

    Protected Overrides Sub Nuovo(ByVal e As System.EventArgs)
        ' The base runs first and Contenuto second, and the four actions below keep the same
        ' order.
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
        Return Contenuto.CaricaDati

    End Function

    Private Sub fScadenze_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Contenuto.BaseFormClosing(e)
    End Sub

    Private Sub fScadenze_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' From here on, Contenuto holds references to the form's own grid and labels.
        Contenuto.Dgw = dgwScad
        Contenuto.StatusLabel = StatusLabel()
        Contenuto.ManutData = lManutData
        Contenuto.CalData = lCalData
        Contenuto.ManutID = lManutID
        Contenuto.CalID = lCalID
    End Sub

#Region "Gestione lingua"
    Public Overrides Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage)
        ' If no section matches the form name, the texts stay unchanged, but the base form and
        ' Contenuto are still updated.
        If Lang.SetSection(Me.Name) Then
            Me.Text = Lang.CercaVoce("Title", Me.Text)
            Me.MenuText = Lang.CercaVoce("MenuText", Me.MenuText)

            gbScadenze.Text = Lang.CercaVoce("gbScadenze", gbScadenze.Text)
            lCalStr.Text = Lang.CercaVoce("lCalStr", lCalStr.Text)
            lManutStr.Text = Lang.CercaVoce("lManutStr", lManutStr.Text)
            gbTutteSc.Text = Lang.CercaVoce("gbTutteSc", gbTutteSc.Text)
            For i = 0 To dgwScad.Columns.Count - 1
                ' Keys start at 1, so column 0 looks up "dgwScad1" and column 2 looks up
                ' "dgwScad3". The current header text is used when no entry is found.
                dgwScad.Columns(i).HeaderText = Lang.CercaVoce("dgwScad" & i + 1, dgwScad.Columns(i).HeaderText)
            Next
        End If
        MyBase.UpdateLanguage(Lang)
        Contenuto.UpdateLanguage(Lang)
    End Sub
#End Region

End Class
