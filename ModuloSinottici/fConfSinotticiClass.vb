Imports ClassiBase
Imports ConfigurazioneCanali

''' <summary>
''' The work of the synoptics window: loads Sinottici with the inputs and outputs the pages can
''' place.
''' </summary>
Public Class fConfSinotticiClass
    Inherits cFormClassPlus(Of cSinottico, cListaSinottici, fSinotticoDlg, String)

    Private mListaIngressi As New cConfCanali
    Private mListaUscite As New cConfUscite
    Private mUtente As GestioneUtenti.cUtente
    Private mAbilitaGruppi As Boolean
    Private mSaveDirectory As String = ""

    Private mErrCar As String = "Errore nel caricamento dei sinottici. "
    Private mErrSalva As String = "Errore nel salvataggio dei sinottici. "
    Private mElSin As String = "Elimina il sinottico?"

    Public Sub New()
        MyBase.New()
        ErrCarica = mErrCar
        ErrSalva = mErrSalva
        StringElimina = mElSin
    End Sub

    Public Property Utente() As GestioneUtenti.cUtente
        Get
            Return mUtente
        End Get
        Set(ByVal value As GestioneUtenti.cUtente)
            mUtente = value
        End Set
    End Property
    Public Property AbilitaGruppi() As Boolean
        Get
            Return mAbilitaGruppi
        End Get
        Set(ByVal value As Boolean)
            mAbilitaGruppi = value
        End Set
    End Property
    Public Property SaveDirectory() As String
        Get
            Return mSaveDirectory
        End Get
        Set(ByVal value As String)
            mSaveDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Inputs and outputs get the same connection string as the base list, so CaricaDati below
    ''' reads all three from one place.
    ''' </summary>
    Protected Overrides Sub CustomConnectionString(ByVal iStr As String)
        mListaIngressi.ConnectionString = iStr
        mListaUscite.ConnectionString = iStr
    End Sub

    ''' <summary>
    ''' Inputs load first, then outputs, then the synoptics through the base class. The first
    ''' failure shows its message and returns False at once, so the synoptics are never loaded
    ''' unless both lists loaded.
    ''' </summary>
    Public Overrides Function CaricaDati() As Boolean
        If Not mListaIngressi.CaricaDati() Then
            MsgBox(mErrCar & mListaIngressi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
            Return False
        End If
        If Not mListaUscite.CaricaDati() Then
            MsgBox(mErrCar & mListaUscite.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
            Return False
        End If
        Return MyBase.CaricaDati()
    End Function

    ''' <summary>
    ''' Adds one row with the description, image name and element count. The return is 0 for the
    ''' page whose description equals str and 1 for any other.
    ''' </summary>
    Protected Overrides Function AddToGrid(ByVal myObj As cSinottico, ByVal str As String) As Integer
        With myObj
            Dgw.Rows.Add(New Object() {.Descrizione, .Immagine, .Elementi.Count})
            Return If(.Descrizione = str, 0, 1)
        End With
    End Function

    ''' <summary>
    ''' MyCollObj is not used. Each dialog gets the same shared lists and the whole synoptics
    ''' collection, so link elements can point to other pages.
    ''' </summary>
    Protected Overrides Sub CustomNuovo(ByVal MyCollObj As cSinottico, ByVal fNI As fSinotticoDlg)
        fNI.ListaIngressi = mListaIngressi
        fNI.ListaUscite = mListaUscite
        fNI.Sinottici = MyTableColl
        fNI.Utente = mUtente
        fNI.AbilitaGruppi = mAbilitaGruppi
        fNI.SaveDirectory = mSaveDirectory
    End Sub
    ''' <summary>
    ''' Editing prepares the dialog exactly as a new page does, and always returns True.
    ''' </summary>
    Protected Overrides Function CustomModifica(ByVal MyCollObj As cSinottico, ByVal fNI As fSinotticoDlg) As Boolean
        CustomNuovo(MyCollObj, fNI)
        Return True
    End Function
    Protected Overrides Sub CustomCopia(ByVal MyCollObj As cSinottico, ByVal fNI As fSinotticoDlg)
        CustomNuovo(MyCollObj, fNI)
    End Sub

    ''' <summary>
    ''' The three base properties are reassigned after the lookup, whether or not the section was
    ''' found, so they always match the fields.
    ''' </summary>
    Public Overrides Sub UpdateLanguage(ByVal Lang As cLanguage)
        MyBase.UpdateLanguage(Lang)
        If Lang.SetSection("fConfSinotticiClass") Then
            mErrCar = Lang.CercaVoce("ErrCar", mErrCar)
            mErrSalva = Lang.CercaVoce("ErrSalva", mErrSalva)
            mElSin = Lang.CercaVoce("ElSin", mElSin)
        End If
        ErrCarica = mErrCar
        ErrSalva = mErrSalva
        StringElimina = mElSin
    End Sub

End Class
