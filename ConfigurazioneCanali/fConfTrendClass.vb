Imports ClassiBase

''' <summary>
''' The work of the trend pages window: loads PagineTrend and the inputs the pages can show.
''' </summary>
Public Class fConfTrendClass
    Inherits cFormClassPlus(Of cPaginaTrend, cConfTrend, fPaginaDlg, String)

    ''' <summary>
    ''' The configured inputs; they must load before the pages and are handed to every page dialog
    ''' as the inputs a page can show.
    ''' </summary>
    Private mListaIngressi As New cConfCanali
    ''' <summary>
    ''' Utente and AbilitaGruppi are only stored here and passed to each dialog in CustomNuovo.
    ''' </summary>
    Private mUtente As GestioneUtenti.cUtente
    Private mAbilitaGruppi As Boolean

    Private mErrCar As String = "Errore nel caricamento delle pagine trend. "
    Private mErrSalva As String = "Errore nel salvataggio delle pagine trend. "
    Private mElPag As String = "Elimina la pagina?"

    Public Sub New()
        MyBase.New()
        ErrCarica = mErrCar
        ErrSalva = mErrSalva
        StringElimina = mElPag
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

    Protected Overrides Sub CustomConnectionString(ByVal iStr As String)
        ' Only the inputs list receives the string here.
        mListaIngressi.ConnectionString = iStr
    End Sub

    Public Overrides Function CaricaDati() As Boolean
        ' Unlike the inputs and outputs windows, a failure of this side list stops the load: the
        ' message is shown and the pages themselves are not loaded.
        If Not mListaIngressi.CaricaDati() Then
            MsgBox(mErrCar & mListaIngressi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
            Return False
        End If
        Return MyBase.CaricaDati()
    End Function

    Protected Overrides Function AddToGrid(ByVal myObj As cPaginaTrend, ByVal str As String) As Integer
        With myObj
            ' The first three input IDs get a column each; the limits are shown as one range, e.g.
            ' 0 and 100 become "0 ÷ 100".
            Dgw.Rows.Add(New Object() {.Descrizione, .IDIngresso(0), .IDIngresso(1), .IDIngresso(2), .LimiteBasso & " ÷ " & .LimiteAlto})
            ' Pages are matched by Descrizione: 0 when it equals str, 1 otherwise.
            Return If(.Descrizione = str, 0, 1)
        End With
    End Function

    Protected Overrides Sub CustomNuovo(ByVal MyCollObj As cPaginaTrend, ByVal fNI As fPaginaDlg)
        ' The same three values go to the dialog for new, edited and copied pages, since
        ' CustomModifica and CustomCopia call this method.
        fNI.ListaIngressi = mListaIngressi
        fNI.Utente = mUtente
        fNI.AbilitaGruppi = mAbilitaGruppi
    End Sub
    Protected Overrides Function CustomModifica(ByVal MyCollObj As cPaginaTrend, ByVal fNI As fPaginaDlg) As Boolean
        ' Editing is never refused here: after the setup it always returns True.
        CustomNuovo(MyCollObj, fNI)
        Return True
    End Function
    Protected Overrides Sub CustomCopia(ByVal MyCollObj As cPaginaTrend, ByVal fNI As fPaginaDlg)
        CustomNuovo(MyCollObj, fNI)
    End Sub

    Public Overrides Sub UpdateLanguage(ByVal Lang As cLanguage)
        MyBase.UpdateLanguage(Lang)
        If Lang.SetSection("fConfTrendClass") Then
            mErrCar = Lang.CercaVoce("ErrCar", mErrCar)
            mErrSalva = Lang.CercaVoce("ErrSalva", mErrSalva)
            mElPag = Lang.CercaVoce("ElPag", mElPag)
        End If
        ' Set even when the section is missing, so the base always holds the current texts.
        ErrCarica = mErrCar
        ErrSalva = mErrSalva
        StringElimina = mElPag
    End Sub

End Class
