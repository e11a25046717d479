' Serves as the master page shared by content pages. Page_Init loads session settings and language
' into MyGlobal, sets the thread culture, sends requests without a known user to Login.aspx, and
' fills the groups, trend-page and synoptic menus on the first request. Page_Load recomputes the
' general alarm indicator from the inputs' communication results and rebuilds the footer links.
' Menu clicks either log out, change the forced group in session and reload the page, or are
' passed to content pages as string Command events; timer ticks, mode changes and synoptic
' requests are re-raised as events too. Menu1 items are addressed by fixed index positions, so the
' markup order must match the indexes used here.
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ConfigurazioneCanali
Imports WebConf
Imports ClassiBase


Partial Class MasterMain
    Inherits System.Web.UI.MasterPage
    Implements ILanguage

    ''' <summary>
    ''' Public, so content pages can reach the same loaded settings through the master.
    ''' </summary>
    Public MyGlobal As New cGlobal
    ''' <summary>
    ''' Shared by AggiornaAllarmeGenerale, CaricaPagine and CaricaSinottici; each one reloads it
    ''' with CaricaDati before reading it.
    ''' </summary>
    Private mIngressi As New cListaIngressi
    Private mListaPagine As New cConfTrend
    Private mListaSinottici As New Modulo_Sinottici.cListaSinottici
    ''' <summary>
    ''' Default texts that UpdateLanguage replaces. mTutti is also compared against menu item text
    ''' in Menu1_MenuItemClick to recognise the all-groups entry.
    ''' </summary>
    Private mUser As String = "Utente: "
    Private mTutti As String = "Tutti"
    Private mGruppo As String = "Gruppo: "
    Private mGestUtDis As String = "Gestione utenti disabilitata"
    Private mGestGrDis As String = "Gestione gruppi disabilitata"
    Private mGenAll As String = "Allarme Generale: "

    Public Event ModeChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Comm is "ElfoPag" or "ElfoSin" followed by the clicked item's text, or one of the fixed keys
    ''' "RiepIngr" and "AllAtt".
    ''' </summary>
    Public Event Command(ByVal Comm As String)
    Public Event TickTimer(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Syn_ApriSinottico(ByVal sender As Object, ByVal Chiudi As Boolean, ByVal SynID As String)

    ''' <summary>
    ''' Because mSupportedModes is bound with Handles, it is a WithEvents field, so assigning a new
    ''' list here moves the SelectedIndexChanged handler to that list.
    ''' </summary>
    Public Property SupportedModes() As WebControls.DropDownList
        Get
            Return Me.mSupportedModes
        End Get
        Set(ByVal Value As WebControls.DropDownList)
            mSupportedModes = Value
        End Set
    End Property

    ''' <summary>
    ''' Timer1's Interval is overwritten in Page_Init from gRefreshMain, so a value set through this
    ''' property lasts only until the next Init.
    ''' </summary>
    Public Property Timer() As System.Web.UI.Timer
        Get
            Return Me.Timer1
        End Get
        Set(ByVal Value As System.Web.UI.Timer)
            Me.Timer1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs on every request, including postbacks, so labels, culture and access checks are redone
    ''' each time. Menu children are built only on the first request because Menu items persist in
    ''' view state across postbacks.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        lUtente.Text = ""
        lGruppo.Text = ""
        lVersion.Text = MyGlobal.gVersion
        MyGlobal.CaricaImpostazioniUtenti(Session)

        ' The language is applied only when a language file is named; otherwise the built-in
        ' default texts stay. This happens before the labels below are filled, so they receive
        ' translated text.
        If MyGlobal.mLangFile <> "" Then
            MyGlobal.LoadLanguage(Server, Me.GetType, Page)
            UpdateLanguage(MyGlobal.mLang)
        End If

        ' CurrentCulture needs a specific culture for formatting, so a neutral value such as "it"
        ' becomes "it-IT" here, while the UI culture may stay neutral.
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture(MyGlobal.mCulture)
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(MyGlobal.mCulture)

        ' With user management on, a missing gUtente ends the request with a redirect; Redirect
        ' with True stops execution, so no later line runs.
        If MyGlobal.gAbUtenti Then
            If MyGlobal.gUtente Is Nothing Then
                Response.Redirect("Login.aspx", True)
            Else
                lUtente.Text = MyGlobal.gUtente.Nome
                lStatoUtente.Text = mUser
                Menu1.Items(0).Enabled = True
                If MyGlobal.gAbGruppi Then
                    If MyGlobal.gUtente.ForzaGruppo Then
                        ' The group list is loaded lazily when it is empty. CShort throws if the
                        ' forced group ID is not a number within Short range.
                        If MyGlobal.ListaGruppi.Tipi.Count = 0 Then
                            MyGlobal.ListaGruppi.ConnectionString = MyGlobal.gConnStrConf
                            MyGlobal.ListaGruppi.CaricaDati()
                        End If
                        Me.lGruppo.Text = MyGlobal.ListaGruppi.GruppoFromID(CShort(MyGlobal.gUtente.GruppoForzato))
                    Else
                        Me.lGruppo.Text = mTutti
                    End If
                    lStatoGruppo.Text = mGruppo
                Else
                    lStatoGruppo.Text = mGestGrDis
                End If
                If Not IsPostBack Then
                    Me.AggiornaMenu()
                End If
            End If
        Else
            ' Without user management, an authenticated forms identity is the only requirement.
            ' The groups menu Items(4) and the logout entry Items(0) are disabled.
            If HttpContext.Current.User.Identity.Name = "" Then Response.Redirect("Login.aspx", True)
            Menu1.Items(4).Enabled = False
            lStatoUtente.Text = mGestUtDis
            lStatoGruppo.Text = mGestGrDis
            Menu1.Items(0).Enabled = False
        End If
        ' The fourth child of Items(3) is enabled only when gManutenzione is true, and this is
        ' re-evaluated on every request.
        Menu1.Items(3).ChildItems(3).Enabled = MyGlobal.gManutenzione
        ' Timer Interval is in milliseconds, so a gRefreshMain of 30 gives 30000.
        Me.Timer1.Interval = MyGlobal.gRefreshMain * 1000
        ' These calls only append children, so running them on a postback would duplicate the
        ' view-state items.
        If Not Page.IsPostBack Then
            Me.CaricaPagine()
            Me.CaricaSinottici()
        End If
    End Sub

    ''' <summary>
    ''' Scans every membership user in turn and stops at the first exact name match; it returns
    ''' False when no user matches or the store is empty.
    ''' </summary>
    Private Function UserExists(ByVal Name As String) As Boolean
        Dim val As Boolean = False
        Dim U As MembershipUser
        For Each U In Membership.GetAllUsers
            If U.UserName = Name Then
                val = True
                Exit For
            End If
        Next
        Return val
    End Function


    ''' <summary>
    ''' Runs on every request, including timer postbacks, so the alarm indicator reflects the latest
    ''' input values.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.AggiornaAllarmeGenerale()
        Response.Expires = 60
        ' Set after Expires, so the expiry lands one minute in the past and, together with the
        ' no-cache headers, browsers refetch the page.
        Response.ExpiresAbsolute = Now.AddMinutes(-1)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"

        ' Dynamically added controls are not persisted, so the links must be recreated on every
        ' request.
        Me.CaricaLink()
    End Sub

    ''' <summary>
    ''' Hides the whole footer when there are no links. Otherwise it adds one hyperlink per link,
    ''' opening in a new window, with "|" labels between them: three links give link, |, link, |,
    ''' link.
    ''' </summary>
    Private Sub CaricaLink()
        Dim l As New cListaLink
        l.ConnectionString = MyGlobal.gConnStrConf
        l.CaricaDati()
        If l.Tipi.Count = 0 Then
            pFooter.Visible = False
            Return
        Else
            pFooter.Visible = True
        End If
        Dim i As Integer = 0
        For Each link As cLink In l.Tipi.Values
            Dim newLink As New HyperLink
            pLinks.Controls.Add(newLink)
            newLink.Font.Name = "Verdana"
            newLink.Font.Size = New FontUnit(0.7, UnitType.Em)
            newLink.ForeColor = Drawing.Color.Black
            newLink.Text = link.Nome.Trim()
            newLink.NavigateUrl = link.Link.Trim()
            newLink.Target = "_blank"
            newLink.ToolTip = link.Descrizione.Trim()
            newLink.Style.Add("padding-right", "10px")
            newLink.Style.Add("padding-left", "10px")
            ' The test i < Count - 1 leaves out the separator after the last link.
            If i < l.Tipi.Count - 1 Then
                Dim newLabel As New Label
                pLinks.Controls.Add(newLabel)
                newLabel.Font.Name = "Verdana"
                newLabel.Font.Size = New FontUnit(0.7, UnitType.Em)
                newLabel.ForeColor = Drawing.Color.Black
                newLabel.Text = "|"
            End If
            i += 1
        Next
    End Sub

    ''' <summary>
    ''' Fixed items are matched by reference with Is, and dynamic children by their position under
    ''' fixed parents. The checks run in order: logout, trend pages, synoptics, the two fixed view
    ''' entries, then groups. Any other item has no effect here.
    ''' </summary>
    Protected Sub Menu1_MenuItemClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MenuEventArgs) Handles Menu1.MenuItemClick
        Dim found As Boolean = False
        Dim selected As New Web.UI.WebControls.MenuItem
        If e.Item Is Me.Menu1.Items(0) Then
            ' Clears and abandons the session and removes the forms authentication cookie before
            ' redirecting, so the next request starts unauthenticated.
            Session.Clear()
            Session.Abandon()
            FormsAuthentication.SignOut()
            Response.Redirect("Login.aspx", True)

        Else
            Dim Item As MenuItem
            found = False
            ' A trend page whose text is "Linea A" raises Command("ElfoPagLinea A"), so the item
            ' description doubles as the page identifier for handlers.
            For Each Item In Me.Menu1.Items(1).ChildItems(0).ChildItems
                If Item Is e.Item Then
                    found = True
                    RaiseEvent Command("ElfoPag" & Item.Text)
                    Exit Sub
                End If
            Next
            found = False
            For Each Item In Me.Menu1.Items(1).ChildItems(1).ChildItems
                If Item Is e.Item Then
                    found = True
                    RaiseEvent Command("ElfoSin" & Item.Text)
                    Exit Sub
                End If
            Next
            ' The third and fourth children of the view menu send fixed keys instead of text-based
            ' ones.
            If e.Item Is Me.Menu1.Items(1).ChildItems(2) Then
                RaiseEvent Command("RiepIngr")
            ElseIf e.Item Is Me.Menu1.Items(1).ChildItems(3) Then
                RaiseEvent Command("AllAtt")
            ElseIf MyGlobal.gAbGruppi Then
                Dim gr As Web.UI.WebControls.MenuItem = Me.Menu1.Items(4)
                found = False
                For Each gruppo As Web.UI.WebControls.MenuItem In gr.ChildItems
                    If gruppo Is e.Item Then
                        found = True
                        selected = gruppo
                        Exit For
                    End If
                Next
                If found Then
                    ' Choosing mTutti clears the forced group only if one is set; the redirect to
                    ' the same URL reruns Page_Init with the new session state. If no group is
                    ' forced, nothing happens.
                    If selected.Text = mTutti Then
                        If MyGlobal.gUtente.ForzaGruppo Then
                            MyGlobal.ForzaGruppo(Session, False, "")
                            Response.Redirect(Request.Url.ToString)
                        End If
                    Else
                        ' When a group is already forced, the page reloads only if the chosen
                        ' group's ID differs from the current one, which avoids a needless
                        ' redirect.
                        If MyGlobal.gUtente.ForzaGruppo Then
                            If MyGlobal.ListaGruppi.Tipi.Count = 0 Then
                                MyGlobal.ListaGruppi.ConnectionString = MyGlobal.gConnStrConf
                                MyGlobal.ListaGruppi.CaricaDati()
                            End If
                            ' ListaGruppi.Tipi is indexed by group name, so the menu text must
                            ' equal cGruppo.Nome exactly.
                            Dim g As GestioneUtenti.cGruppo = CType(MyGlobal.ListaGruppi.Tipi(selected.Text), GestioneUtenti.cGruppo)
                            If MyGlobal.gUtente.GruppoForzato <> g.ID.ToString Then
                                MyGlobal.ForzaGruppo(Session, True, g.ID.ToString)
                                Response.Redirect(Request.Url.ToString)
                            End If
                        Else
                            ' When no group is forced yet, any group choice forces it and reloads
                            ' the page.
                            If MyGlobal.ListaGruppi.Tipi.Count = 0 Then
                                MyGlobal.ListaGruppi.ConnectionString = MyGlobal.gConnStrConf
                                MyGlobal.ListaGruppi.CaricaDati()
                            End If
                            Dim g As GestioneUtenti.cGruppo = CType(MyGlobal.ListaGruppi.Tipi(selected.Text), GestioneUtenti.cGruppo)
                            MyGlobal.ForzaGruppo(Session, True, g.ID.ToString)
                            Response.Redirect(Request.Url.ToString)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills Items(4) once and returns early if it already has children. A user whose Gruppi
    ''' contains "1" or "2" sees every active group, but group ID 1 appears only for members of "1".
    ''' Any other user sees only their own groups, looked up by ID and without the Attivo check.
    ''' Example: Gruppi {"2"} gives mTutti plus all active groups except ID 1; Gruppi {"5","7"}
    ''' gives mTutti and the names of 5 and 7.
    ''' </summary>
    Public Sub AggiornaMenu()
        If MyGlobal.gAbGruppi Then
            Menu1.Items(4).Enabled = True
            Dim gr As Web.UI.WebControls.MenuItem = Menu1.Items(4)
            If gr.ChildItems.Count > 0 Then Return
            MyGlobal.ListaGruppi.ConnectionString = MyGlobal.gConnStrConf
            MyGlobal.ListaGruppi.CaricaDati()
            gr.ChildItems.Clear()
            Dim g As New Web.UI.WebControls.MenuItem
            g.Text = mTutti
            gr.ChildItems.Add(g)
            ' Or evaluates both sides; the result is the same as OrElse because Contains has no
            ' side effects here.
            If MyGlobal.gUtente.Gruppi.Contains("1") Or MyGlobal.gUtente.Gruppi.Contains("2") Then
                For Each Gruppo As GestioneUtenti.cGruppo In MyGlobal.ListaGruppi.Tipi.Values
                    If Gruppo.Attivo Then
                        Dim Add As Boolean = True
                        If Gruppo.ID = 1 AndAlso Not MyGlobal.gUtente.Gruppi.Contains("1") Then Add = False
                        If Add Then
                            Dim gIn As New Web.UI.WebControls.MenuItem
                            gIn.Text = Gruppo.Nome
                            gr.ChildItems.Add(gIn)
                        End If
                    End If
                Next
            Else
                For Each id As String In MyGlobal.gUtente.Gruppi.Keys
                    Dim nome As String = MyGlobal.ListaGruppi.GruppoFromID(CShort(id))
                    Dim gIn As New Web.UI.WebControls.MenuItem
                    gIn.Text = nome
                    gr.ChildItems.Add(gIn)
                Next
            End If
        Else
            Menu1.Items(4).Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Reloads the inputs and their current values, then reports ON as soon as one enabled input
    ''' has a ComResult other than OK. Disabled inputs are ignored, and an empty list gives OFF.
    ''' </summary>
    Public Sub AggiornaAllarmeGenerale()
        mIngressi.ConnectionString = MyGlobal.gConnStrConf
        mIngressi.CaricaDati()
        mIngressi.CaricaActValues()
        Dim inAllarme As Boolean = False
        For Each ing As cMainIngresso In Me.mIngressi.Tipi.Values
            If ing.Abilitato AndAlso ing.ComResult <> ClassiBase.enumComResult.OK Then
                inAllarme = True
                Exit For
            End If
        Next
        If inAllarme Then
            pAllGen.BackColor = Drawing.Color.FromName("#ff5655")
            Me.lAllGen.Text = mGenAll & "ON"
        Else
            pAllGen.BackColor = Drawing.Color.FromName("#7ccd70")
            Me.lAllGen.Text = mGenAll & "OFF"
        End If
    End Sub

    ''' <summary>
    ''' Each entry is looked up in the "MasterPage" section with its current text as the fallback,
    ''' so missing keys keep the existing text. If SetSection fails, nothing changes.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        If Lang.SetSection("MasterPage") Then
            mUser = Lang.CercaVoce("User", mUser)
            mTutti = Lang.CercaVoce("Tutti", mTutti)
            mGruppo = Lang.CercaVoce("Gruppo", mGruppo)
            mGestUtDis = Lang.CercaVoce("GestUtDis", mGestUtDis)
            mGestGrDis = Lang.CercaVoce("GestGrDis", mGestGrDis)
            mGenAll = Lang.CercaVoce("GenAll", mGenAll)
            'Menu1
            Me.Menu1.Items(0).Text = Lang.CercaVoce("Logout", Me.Menu1.Items(0).Text)
            Me.Menu1.Items(1).Text = Lang.CercaVoce("Visualizza", Me.Menu1.Items(1).Text)
            Me.Menu1.Items(2).Text = Lang.CercaVoce("Storico", Me.Menu1.Items(2).Text)
            Me.Menu1.Items(3).Text = Lang.CercaVoce("Strumenti", Me.Menu1.Items(3).Text)
            Me.Menu1.Items(4).Text = Lang.CercaVoce("Gruppi", Me.Menu1.Items(4).Text)
            ' Child indexes assume the menu markup has these children; a missing one throws
            ' ArgumentOutOfRangeException.
            Me.Menu1.Items(1).ChildItems(0).Text = Lang.CercaVoce("PagTrend", Me.Menu1.Items(1).ChildItems(0).Text)
            Me.Menu1.Items(1).ChildItems(1).Text = Lang.CercaVoce("Sinottici", Me.Menu1.Items(1).ChildItems(1).Text)
            Me.Menu1.Items(1).ChildItems(2).Text = Lang.CercaVoce("RiepIngr", Me.Menu1.Items(1).ChildItems(2).Text)
            Me.Menu1.Items(1).ChildItems(3).Text = Lang.CercaVoce("AllAtt", Me.Menu1.Items(1).ChildItems(3).Text)
            Me.Menu1.Items(2).ChildItems(0).Text = Lang.CercaVoce("Ingr", Me.Menu1.Items(2).ChildItems(0).Text)
            Me.Menu1.Items(2).ChildItems(1).Text = Lang.CercaVoce("All", Me.Menu1.Items(2).ChildItems(1).Text)
            Me.Menu1.Items(2).ChildItems(2).Text = Lang.CercaVoce("Stat", Me.Menu1.Items(2).ChildItems(2).Text)
            Me.Menu1.Items(3).ChildItems(0).Text = Lang.CercaVoce("GestDB", Me.Menu1.Items(3).ChildItems(0).Text)
            Me.Menu1.Items(3).ChildItems(1).Text = Lang.CercaVoce("AzNonEs", Me.Menu1.Items(3).ChildItems(1).Text)
            Me.Menu1.Items(3).ChildItems(2).Text = Lang.CercaVoce("LogEv", Me.Menu1.Items(3).ChildItems(2).Text)
            Me.Menu1.Items(3).ChildItems(3).Text = Lang.CercaVoce("ManCal", Me.Menu1.Items(3).ChildItems(3).Text)
            Me.Menu1.Items(3).ChildItems(3).ChildItems(0).Text = Lang.CercaVoce("ScadenzeMan", Me.Menu1.Items(3).ChildItems(3).ChildItems(0).Text)
            Me.Menu1.Items(3).ChildItems(3).ChildItems(1).Text = Lang.CercaVoce("StatoMan", Me.Menu1.Items(3).ChildItems(3).ChildItems(1).Text)
            Me.Menu1.Items(3).ChildItems(3).ChildItems(2).Text = Lang.CercaVoce("InterventiMan", Me.Menu1.Items(3).ChildItems(3).ChildItems(2).Text)
            'altri
            Me.lTitLinks.Text = Lang.CercaVoce("lTitLinks", Me.lTitLinks.Text)
        End If
    End Sub

    ''' <summary>
    ''' Sets the header title when the header control loads.
    ''' </summary>
    Protected Sub HeaderControl1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeaderControl1.Load
        HeaderControl1.Label = MyGlobal.mTitle
    End Sub

    ''' <summary>
    ''' Passes the drop-down's sender and arguments unchanged to ModeChanged subscribers.
    ''' </summary>
    Protected Sub mSupportedModes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mSupportedModes.SelectedIndexChanged
        RaiseEvent ModeChanged(sender, e)
    End Sub


    ''' <summary>
    ''' Each tick is only forwarded; the content page decides what to refresh.
    ''' </summary>
    Protected Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        RaiseEvent TickTimer(sender, e)
    End Sub

    ''' <summary>
    ''' With groups enabled, a trend page is listed only when Appartiene returns a positive value
    ''' for the inputs and the current user; otherwise every page is listed. Items are appended and
    ''' never cleared, so this must run only once per menu lifetime.
    ''' </summary>
    Private Sub CaricaPagine()
        mListaPagine.ConnectionString = MyGlobal.gConnStrConf
        mListaPagine.CaricaDati()
        mIngressi.ConnectionString = MyGlobal.gConnStrConf
        mIngressi.CaricaDati()

        Dim count As Integer = 0
        Dim MenuP As Web.UI.WebControls.MenuItem = Me.Menu1.Items(1).ChildItems(0)
        For Each Pag As cPaginaTrend In mListaPagine.Tipi.Values
            Dim add As Boolean = False
            If MyGlobal.gAbGruppi Then
                If Pag.Appartiene(mIngressi, MyGlobal.gUtente) > 0 Then
                    add = True
                End If
            Else
                add = True
            End If
            If add Then
                Dim p As New Web.UI.WebControls.MenuItem
                p.Text = Pag.Descrizione

                MenuP.ChildItems.Add(p)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same filtering as CaricaPagine but for synoptics, under the second child of the view menu.
    ''' The item text is later used in the "ElfoSin" command key.
    ''' </summary>
    Private Sub CaricaSinottici()
        mListaSinottici.ConnectionString = MyGlobal.gConnStrConf
        mListaSinottici.CaricaDati()
        mIngressi.ConnectionString = MyGlobal.gConnStrConf
        mIngressi.CaricaDati()

        Dim count As Integer = 0
        Dim MenuP As Web.UI.WebControls.MenuItem = Me.Menu1.Items(1).ChildItems(1)
        For Each Syn As Modulo_Sinottici.cSinottico In mListaSinottici.Tipi.Values
            Dim add As Boolean = False
            If MyGlobal.gAbGruppi Then
                If Syn.Appartiene(mIngressi, MyGlobal.gUtente) > 0 Then
                    add = True
                End If
            Else
                add = True
            End If
            If add Then
                Dim p As New Web.UI.WebControls.MenuItem
                p.Text = Syn.Descrizione

                MenuP.ChildItems.Add(p)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Gives content pages read access to the trend-page submenu built by CaricaPagine.
    ''' </summary>
    Public ReadOnly Property MenuPagine() As Web.UI.WebControls.MenuItem
        Get
            Return Me.Menu1.Items(1).ChildItems(0)
        End Get
    End Property
    ''' <summary>
    ''' Gives content pages read access to the synoptic submenu built by CaricaSinottici.
    ''' </summary>
    Public ReadOnly Property MenuSinottici() As Web.UI.WebControls.MenuItem
        Get
            Return Me.Menu1.Items(1).ChildItems(1)
        End Get
    End Property

    ''' <summary>
    ''' Its signature matches Syn_ApriSinottico, so another control's event can be wired here and
    ''' re-raised to content pages with Chiudi and SynID unchanged.
    ''' </summary>
    Public Sub Syn_ApriSin(ByVal sender As Object, ByVal Chiudi As Boolean, ByVal SynID As String)
        RaiseEvent Syn_ApriSinottico(sender, Chiudi, SynID)
    End Sub

End Class
