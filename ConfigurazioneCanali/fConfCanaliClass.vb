Imports ClassiBase

''' <summary>
''' The work of the inputs window: loads ConfCanali with the lists the dialog offers (outputs,
''' criticality levels, devices), fills the grid and passes the licence's limits to the dialog.
''' </summary>
Public Class fConfCanaliClass
    Inherits GestioneUtenti.cFormClassGroup(Of cMainIngresso, cConfCanali, fIngressoDlg, String)

    ''' <summary>
    ''' The three side lists get the same connection string as the inputs, are filled in CaricaDati
    ''' and are handed to every input dialog by Prepara.
    ''' </summary>
    Private mListaUscite As New cConfUscite
    Private mListaCriticita As New cListaCriticita
    Private mListaDispositivi As New cListaDispositivi
    ''' <summary>
    ''' True until the form sets it; passed to every dialog, where it enables or disables the
    ''' maintenance group.
    ''' </summary>
    Private mAbilitaManutenzione As Boolean = True

    ''' <summary>
    ''' Default messages; they are copied into ErrCarica, ErrSalva and StringElimina here and again
    ''' after each UpdateLanguage, because the base class uses those properties, not these fields.
    ''' </summary>
    Private mErrCar As String = "Errore nel caricamento della configurazione ingressi. "
    Private mErrSalva As String = "Errore nel salvataggio della configurazione ingressi. "
    Private mElIng As String = "Elimina l'ingresso?"

    Public Sub New()
        MyBase.New()
        ErrCarica = mErrCar
        ErrSalva = mErrSalva
        StringElimina = mElIng
    End Sub

    Public Property AbilitaManutenzione() As Boolean
        Get
            Return mAbilitaManutenzione
        End Get
        Set(ByVal value As Boolean)
            mAbilitaManutenzione = value
        End Set
    End Property
    Public ReadOnly Property ListaDispositivi() As cListaDispositivi
        Get
            Return mListaDispositivi
        End Get
    End Property

    Protected Overrides Sub CustomConnectionString(ByVal iStr As String)
        ' The base's handling runs first; then the outputs, criticality and device lists share the
        ' same string, so in fConfCanali they all read the configuration database.
        MyBase.CustomConnectionString(iStr)
        mListaUscite.ConnectionString = iStr
        mListaCriticita.ConnectionString = iStr
        mListaDispositivi.ConnectionString = iStr
    End Sub

    ''' <summary>
    ''' The side lists only feed the dialog's combos: a failure there is shown but the inputs
    ''' stay loaded.
    ''' </summary>
    Public Overrides Function CaricaDati() As Boolean
        ' If the inputs themselves fail to load, the side lists are not tried.
        If Not MyBase.CaricaDati() Then Return False
        ' The lists are of different types, so the loop uses Object and late binding: CaricaDati
        ' and ExMessage are resolved at run time, each failing list shows its own message, and the
        ' loop goes on.
        For Each l As Object In New Object() {mListaUscite, mListaCriticita, mListaDispositivi}
            If Not l.CaricaDati() Then MsgBox(mErrCar & l.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        Next
        ' Returns True even when a side list failed, as long as the inputs loaded.
        Return True
    End Function

    Protected Overrides Function AddToGrid(ByVal myObj As cMainIngresso, ByVal str As String) As Integer
        With myObj
            ' Values follow the grid's column order; the type goes in as its enum name.
            Dgw.Rows.Add(New Object() {.ID, .Descrizione, .TipoIngresso.ToString, .Abilitato, .Dispositivo, .FullAddress})
            ' Returns 0 when the row's ID equals str and 1 otherwise, e.g. str "A1" on the input
            ' "A1" gives 0.
            Return If(.ID = str, 0, 1)
        End With
    End Function

    Private Sub Prepara(ByVal fNI As fIngressoDlg)
        ' The dialog gets the same list objects this class holds, not copies; ListaIngressi is the
        ' live collection whose licence settings the dialog checks on OK.
        fNI.ListaUscite = mListaUscite
        fNI.ListaCriticita = mListaCriticita
        fNI.ListaDispositivi = mListaDispositivi
        fNI.ListaIngressi = MyTableColl
        fNI.BloccoIndirizzi = MyTableColl.BloccoIndirizzi
        fNI.AbilitaManutenzione = mAbilitaManutenzione
    End Sub

    Protected Overrides Sub CustomNuovo(ByVal MyCollObj As cMainIngresso, ByVal fNI As fIngressoDlg)
        MyBase.CustomNuovo(MyCollObj, fNI)
        ' With devices locked, a new input starts on the only allowed device, e.g.
        ' UnicoDispositivo "X" makes Dispositivo "X" before the dialog shows it.
        If MyTableColl.BloccoDispositivi Then MyCollObj.Dispositivo = MyTableColl.UnicoDispositivo
        Prepara(fNI)
    End Sub
    Protected Overrides Function CustomModifica(ByVal MyCollObj As cMainIngresso, ByVal fNI As fIngressoDlg) As Boolean
        ' When the base refuses the edit, the dialog is not prepared and False is returned.
        If Not MyBase.CustomModifica(MyCollObj, fNI) Then Return False
        Prepara(fNI)
        Return True
    End Function
    Protected Overrides Sub CustomCopia(ByVal MyCollObj As cMainIngresso, ByVal fNI As fIngressoDlg)
        MyBase.CustomCopia(MyCollObj, fNI)
        Prepara(fNI)
    End Sub

    Public Overrides Sub UpdateLanguage(ByVal Lang As cLanguage)
        MyBase.UpdateLanguage(Lang)
        If Lang.SetSection("fConfCanaliClass") Then
            mErrCar = Lang.CercaVoce("ErrCar", mErrCar)
            mErrSalva = Lang.CercaVoce("ErrSalva", mErrSalva)
            mElIng = Lang.CercaVoce("ElIng", mElIng)
        End If
        ' Assigned whether or not the section exists, so the base always holds the current texts.
        ErrCarica = mErrCar
        ErrSalva = mErrSalva
        StringElimina = mElIng
    End Sub

End Class
