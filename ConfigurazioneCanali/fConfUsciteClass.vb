Imports ClassiBase

''' <summary>
''' The work of the outputs window: loads ConfUscite and the configured devices, fills the grid.
''' </summary>
Public Class fConfUsciteClass
    Inherits GestioneUtenti.cFormClassGroup(Of cUscita, cConfUscite, fUscitaDlg, String)

    ''' <summary>
    ''' Filled in CaricaDati with the same connection string as the outputs and given to every
    ''' output dialog.
    ''' </summary>
    Private mListaDispositivi As New cListaDispositivi
    ''' <summary>
    ''' True until the form sets it; each dialog gets it through Prepara.
    ''' </summary>
    Private mAbilitaManutenzione As Boolean = True

    ''' <summary>
    ''' Default messages, copied into the base's properties in New and after each UpdateLanguage.
    ''' </summary>
    Private mErrCar As String = "Errore nel caricamento della configurazione uscite. "
    Private mErrSalva As String = "Errore nel salvataggio della configurazione uscite. "
    Private mElUsc As String = "Elimina l'uscita?"

    Public Sub New()
        MyBase.New()
        ErrCarica = mErrCar
        ErrSalva = mErrSalva
        StringElimina = mElUsc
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
        ' The base's handling runs first, then the device list shares the same string.
        MyBase.CustomConnectionString(iStr)
        mListaDispositivi.ConnectionString = iStr
    End Sub

    Public Overrides Function CaricaDati() As Boolean
        ' If the outputs fail to load, the device list is not tried.
        If Not MyBase.CaricaDati() Then Return False
        ' A device list failure only shows a message: the outputs stay loaded and True is
        ' returned.
        If Not mListaDispositivi.CaricaDati() Then MsgBox(mErrCar & mListaDispositivi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        Return True
    End Function

    Protected Overrides Function AddToGrid(ByVal myObj As cUscita, ByVal str As String) As Integer
        With myObj
            ' Values follow the grid's column order; the type goes in as its enum name.
            Dgw.Rows.Add(New Object() {.ID, .Descrizione, .TipoIngresso.ToString, .Abilitato, .Dispositivo, .FullAddress})
            ' Returns 0 when the row's ID equals str and 1 otherwise.
            Return If(.ID = str, 0, 1)
        End With
    End Function

    Private Sub Prepara(ByVal fNI As fUscitaDlg)
        ' The dialog gets the live outputs collection and the same device list, not copies.
        fNI.ListaUscite = MyTableColl
        fNI.ListaDispositivi = mListaDispositivi
        fNI.AbilitaManutenzione = mAbilitaManutenzione
    End Sub

    Protected Overrides Sub CustomNuovo(ByVal MyCollObj As cUscita, ByVal fNI As fUscitaDlg)
        MyBase.CustomNuovo(MyCollObj, fNI)
        ' With devices locked, a new output starts on the only allowed device before the dialog
        ' shows it.
        If MyTableColl.BloccoDispositivi Then MyCollObj.Dispositivo = MyTableColl.UnicoDispositivo
        Prepara(fNI)
    End Sub
    Protected Overrides Function CustomModifica(ByVal MyCollObj As cUscita, ByVal fNI As fUscitaDlg) As Boolean
        ' When the base refuses the edit, the dialog is not prepared and False is returned.
        If Not MyBase.CustomModifica(MyCollObj, fNI) Then Return False
        Prepara(fNI)
        Return True
    End Function
    Protected Overrides Sub CustomCopia(ByVal MyCollObj As cUscita, ByVal fNI As fUscitaDlg)
        ' A copied output gets the same dialog setup as a new or edited one.
        MyBase.CustomCopia(MyCollObj, fNI)
        Prepara(fNI)
    End Sub

    Public Overrides Sub UpdateLanguage(ByVal Lang As cLanguage)
        MyBase.UpdateLanguage(Lang)
        If Lang.SetSection("fConfUsciteClass") Then
            mErrCar = Lang.CercaVoce("ErrCar", mErrCar)
            mErrSalva = Lang.CercaVoce("ErrSalva", mErrSalva)
            mElUsc = Lang.CercaVoce("ElUsc", mElUsc)
        End If
        ' Assigned whether or not the section exists, so the base always holds the current texts.
        ErrCarica = mErrCar
        ErrSalva = mErrSalva
        StringElimina = mElUsc
    End Sub

End Class
