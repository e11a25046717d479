' Shows a read-only table of the alarm settings for one input channel, chosen by the "Input"
' request value. Page_Init applies the language first, so the translated caption is ready when
' Page_Load uses it. Page_Load then loads the channel configuration and the criticality list, and
' looks up the channel. It turns each of the channel's four alarm slots, plus a fifth
' communication slot, into a cAlarmInfo row of display strings and binds the list to GridView1.
' cAlarmInfo is a plain holder of strings whose properties the grid reads through data binding.
Imports System.Web

Imports ConfigurazioneCanali

Imports System.Data.SqlClient

Imports ClassiBase

Partial Public Class AlarmInfo
    Inherits System.Web.UI.Page
    Implements ILanguage

    ''' <summary>
    ''' Set in Page_Init; Page_Load reads the configuration connection string through it, so Init
    ''' must run first.
    ''' </summary>
    Private MyMaster As MasterPopup


    ''' <summary>
    ''' Filled on every request in Page_Load from the configuration database; its Tipi collection is
    ''' keyed by the value passed in "Input".
    ''' </summary>
    Private mIngressi As New cConfCanali
    Private mListaCriticita As New cListaCriticita

    Private mAllarmi As New List(Of cAlarmInfo)

#Region "Recupero Nomi variabili Lingua"
    ''' <summary>
    ''' Default caption, replaced by UpdateLanguage when the language file has an entry; used in
    ''' both the page title and Label1.
    ''' </summary>
    Private mInfoAll As String = "Info Allarmi"

#End Region

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        MyMaster = Me.Master

        If Not MyMaster.MyGlobal.mLang Is Nothing Then
            UpdateLanguage(MyMaster.MyGlobal.mLang)
        End If

    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        mIngressi.ConnectionString = MyMaster.MyGlobal.gConnStrConf
        mIngressi.CaricaDati()

        mListaCriticita.ConnectionString = MyMaster.MyGlobal.gConnStrConf
        mListaCriticita.CaricaDati()

        Dim pInput As Object

        ' Context.Request searches the query string, form, cookies and server variables, so the
        ' value can come from any of them.
        pInput = Context.Request("Input")
        If pInput Is Nothing Then

            Exit Sub
        End If
        Dim mInput As String

        mInput = pInput.ToString

        ' A missing or empty value exits before binding, so the page renders with an unbound grid.
        If mInput = "" Then
            Exit Sub
        End If


        'Controlo se esiste la sonda (passo l'ID invece del SerNum su cui è impostato il datakey)

        If mIngressi.Tipi.Contains(mInput) Then
            Dim ing As cIngresso = mIngressi.Tipi(mInput)

            ' Indexes 0 to 3 are the alarm slots, shown as alarms 1 to 4 in the All column; index
            ' 4 holds the communication settings used below.
            For I As Integer = 0 To 3
                Dim AllInfo As New cAlarmInfo
                AllInfo.All = I + 1
                AllInfo.Tipo = StringaTipoAllarme(ing.Allarme(I))
                AllInfo.SetPoint = ing.SetPoint(I)
                AllInfo.Ritardo = ing.Ritardo(I)
                ' The channel stores a criticality code, which is used as the key into the loaded
                ' list to get its display name.
                AllInfo.Criticita = mListaCriticita.Tipi(ing.Criticita(I)).Nome
                AllInfo.Azione1 = StringaTipoAttività(ing.Attivita1(I))
                AllInfo.Uscita1 = ing.Uscita1(I)
                AllInfo.Azione2 = StringaTipoAttività(ing.Attivita2(I))
                AllInfo.Uscita2 = ing.Uscita2(I)

                mAllarmi.Add(AllInfo)

            Next

            ' The communication row reuses index 4 of the same arrays but has no alarm type or
            ' setpoint, so those cells stay empty.
            Dim AllCom As New cAlarmInfo
            AllCom.All = "Com"
            AllCom.Tipo = ""
            AllCom.SetPoint = ""
            AllCom.Ritardo = ing.Ritardo(4)
            AllCom.Criticita = mListaCriticita.Tipi(ing.Criticita(4)).Nome
            AllCom.Azione1 = StringaTipoAttività(ing.Attivita1(4))
            AllCom.Uscita1 = ing.Uscita1(4)
            AllCom.Azione2 = StringaTipoAttività(ing.Attivita2(4))
            AllCom.Uscita2 = ing.Uscita2(4)

            mAllarmi.Add(AllCom)


            GridView1.DataSource = mAllarmi

            GridView1.DataBind()

            Me.Title = "Ralravik Telecontrollo - " & ing.ID & " - " & mInfoAll
            Label1.Text = ing.ID & " - " & mInfoAll


        End If


    End Sub


#Region "Language"
    ''' <summary>
    ''' Global strings are updated first; then, if the section exists, each column header is looked
    ''' up as GridAllInfo1, GridAllInfo2 and so on, keeping the current text as the fallback.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        VariabiliGlobali.UpdateLanguage(Lang)
        If Lang.SetSection("InfoAllarmi") Then
            mInfoAll = Lang.CercaVoce("InfoAll", mInfoAll)
            'Update gridview colonne
            For I As Integer = 0 To GridView1.Columns.Count - 1
                GridView1.Columns(I).HeaderText = Lang.CercaVoce("GridAllInfo" & (I + 1), GridView1.Columns(I).HeaderText)

            Next
        End If

    End Sub
#End Region

End Class

''' <summary>
''' Every field starts as an empty string, so any property left unset renders as an empty cell
''' rather than failing.
''' </summary>
Public Class cAlarmInfo
    Private mAll As String = ""
    Private mTipo As String = ""
    Private mSetPoint As String = ""
    Private mRitardo As String = ""
    Private mCriticita As String = ""
    Private mAzione1 As String = ""
    Private mUscita1 As String = ""
    Private mAzione2 As String = ""
    Private mUscita2 As String = ""

    Property All() As String
        Get
            Return mAll
        End Get
        Set(ByVal value As String)
            mAll = value
        End Set
    End Property

    Property Tipo() As String
        Get
            Return mTipo
        End Get
        Set(ByVal value As String)
            mTipo = value
        End Set
    End Property

    Property SetPoint() As String
        Get
            Return mSetPoint
        End Get
        Set(ByVal value As String)
            mSetPoint = value
        End Set
    End Property

    Property Ritardo() As String
        Get
            Return mRitardo
        End Get
        Set(ByVal value As String)
            mRitardo = value
        End Set
    End Property

    Property Criticita() As String
        Get
            Return mCriticita
        End Get
        Set(ByVal value As String)
            mCriticita = value
        End Set
    End Property

    Property Azione1() As String
        Get
            Return mAzione1
        End Get
        Set(ByVal value As String)
            mAzione1 = value

        End Set
    End Property


    Property Uscita1() As String
        Get
            Return mUscita1
        End Get
        Set(ByVal value As String)
            mUscita1 = value
        End Set
    End Property

    Property Azione2() As String
        Get
            Return mAzione2
        End Get
        Set(ByVal value As String)
            mAzione2 = value
        End Set
    End Property

    Property Uscita2() As String
        Get
            Return mUscita2
        End Get
        Set(ByVal value As String)
            mUscita2 = value
        End Set
    End Property

End Class
