' Code-behind for a dashboard page that lets users open, move and close web parts (input
' summaries, active alarms, graph pages and synoptics) in response to commands raised by the
' MasterMain master page. Page_PreInit points the membership and personalization providers at the
' master's connection string. Page_Load then applies the current language and fills the master's
' display-mode list. Command handlers route to ApriWebPart, which reuses a part found by title or
' creates one. WebPartClosing deletes parts, also matched by title, so the localized title fields
' are the shared key between opening and closing.
Imports System.Web.Configuration.WebConfigurationManager
Imports System.Web.UI
Imports System.Web.UI.WebControls.WebParts
Imports ClassiBase

Public Class MainView
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    Implements ILanguage

    Dim wpm As WebClasses.MyASP.MyControl.MyPartManager
    Private WithEvents MyMaster As MasterMain
    Dim uc As UserControl
    Dim ri As RiepilogoIngressi
    Dim mAllAtt As AllarmiAttivi
    Dim tp As RTGraphCtl
    Dim Sy As Syn
    ''' <summary>
    ''' These defaults are replaced by UpdateLanguage. They serve both as visible part titles and as
    ''' the keys used to find and delete parts, so opening and closing must see the same values.
    ''' </summary>
    Dim mRiepTitle As String = "Riepilogo Ingressi"
    Dim mAllAttTitle As String = "Allarmi Attivi"
    Dim mPagina As String = "Pagina"
    Dim mSinottico As String = "Sinottico"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Set first because every other handler goes through this manager.
        wpm = System.Web.UI.WebControls.WebParts.WebPartManager.GetCurrentWebPartManager(Me.Page)
        'Aggiornamento alla lingua prevalente
        MyMaster = CType(Master, MasterMain)
        'Cerca la lingua corrente a aggiorna la pagine
        If Not MyMaster.MyGlobal.mLang Is Nothing Then UpdateLanguage(MyMaster.MyGlobal.mLang)
        ' The list is filled only on the first request, so postbacks do not add duplicate mode
        ' names.
        If Not IsPostBack Then
            Dim dm As System.Web.UI.WebControls.WebParts.WebPartDisplayMode
            For Each dm In wpm.SupportedDisplayModes
                If dm.IsEnabled(wpm) Then
                    MyMaster.SupportedModes.Items.Add(dm.Name)
                End If
            Next
        End If
    End Sub

    Private Sub ApriWebPart(Of T As UserControl)(ByVal iTitle As String, ByVal StringControl As String, ByVal Pag As String)
        'Inserisce nella ZoneS con menoo webparts
        Dim wpz(3) As WebPartZone
        wpz(0) = Zone1
        wpz(1) = Zone2
        wpz(2) = Zone3
        wpz(3) = Zone4
        ' Picks the zone holding the fewest parts and appends at its end, since the index equals
        ' its current count.
        Dim MinZone As WebPartZone = MinWebPartZone(wpz)
        ApriWebPart(Of T)(iTitle, StringControl, Pag, MinZone, MinZone.WebParts.Count, False)
    End Sub

    Private Sub ApriWebPart(Of T As UserControl)(ByVal iTitle As String, ByVal StringControl As String, ByVal Pag As String, ByVal iZone As WebPartZone, ByVal iZoneIndex As Integer, ByVal Muovi As Boolean)
        ' A part already on the page is found by exact title, so opening the same item twice
        ' reuses it instead of duplicating it.
        Dim Trovato As Boolean = False
        Dim wp1 As WebPart
        'cerca se esiste già il pannello
        For Each wp0 As WebPart In wpm.WebParts
            If (wp0.Title = iTitle) Then
                wp1 = wp0
                Trovato = True
                Exit For
            End If
        Next
        If Trovato Then
            ' An existing part is repositioned only when asked; otherwise it stays where it is and
            ' is not reconfigured.
            If Muovi Then
                'Muove libera il pannello 
                wpm.MoveWebPart(wp1, iZone, iZoneIndex)
            End If
        Else
            'lo crea e lo istanzia
            uc = CType(Me.LoadControl(StringControl), T)
            ' The ID is the title, which may contain a space and the page or synoptic identifier.
            uc.ID = iTitle
            Dim gwp As GenericWebPart
            ' CreateWebPart wraps the user control in a GenericWebPart, so the loaded control ends
            ' up as Controls(0) of the returned part.
            gwp = wpm.CreateWebPart(uc)
            wp1 = wpm.AddWebPart(gwp, iZone, iZoneIndex)
            wp1.Title = iTitle
            'Lo inizializza 
            If TypeOf uc Is RTGraphCtl Then
                'Lo configura
                Dim gr As RTGraphCtl
                ' Graph pages need their page set before CaricaPagina and Visualizza run, in that
                ' order.
                gr = CType(wp1.Controls(0), RTGraphCtl)
                gr.Pagina = Pag

                gr.CaricaPagina()
                gr.Visualizza()
            ElseIf TypeOf uc Is Syn Then
                'lo configura
                Dim sy1 As Syn
                sy1 = CType(wp1.Controls(0), Syn)
                ' Synoptics get their identifier before Configura is called.
                sy1.Sinottico = Pag
                sy1.Configura()
            End If
        End If
    End Sub

    Private Function MinWebPartZone(ByRef wpz() As WebPartZone) As WebPartZone
        'Restituisce il minimo
        Dim MinWebPart As WebPartZone = wpz(0)
        ' Scans from index 1 using strict less-than, so ties go to the earliest zone: counts
        ' 2,1,1,3 give Zone2.
        If wpz.Length > 1 Then
            For i = 1 To wpz.Length - 1
                If wpz(i).WebParts.Count < MinWebPart.WebParts.Count Then
                    MinWebPart = wpz(i)
                End If
            Next
        End If
        Return MinWebPart
    End Function

    Protected Sub MyMaster_Command(ByVal Comm As String) Handles MyMaster.Command
        Select Case Comm
            Case "RiepIngr"
                ApriWebPart(Of RiepilogoIngressi)(mRiepTitle, "~\RiepilogoIngressi.ascx", "")
            Case "AllAtt"
                ApriWebPart(Of AllarmiAttivi)(mAllAttTitle, "~\AllarmiAttivi.ascx", "")
            Case Else
                ' Other commands carry a seven-character prefix followed by an identifier. For
                ' example, "ElfoPag12" opens a part titled "Pagina 12" with page "12", while
                ' "ElfoSin3" opens "Sinottico 3".
                If Comm.Substring(0, 7) = "ElfoPag" Then
                    ApriWebPart(Of RTGraphCtl)(mPagina & " " & Comm.Substring(7, Comm.Length - 7), "~\RTGraphCtl.ascx", Comm.Substring(7, Comm.Length - 7))
                ElseIf Comm.Substring(0, 7) = "ElfoSin" Then
                    ApriWebPart(Of Syn)(mSinottico & " " & Comm.Substring(7, Comm.Length - 7), "~\Syn.ascx", Comm.Substring(7, Comm.Length - 7))
                End If
        End Select
    End Sub

    Protected Sub SupportedModes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyMaster.ModeChanged
        'Vedi se è cambiato il menu
        Dim Stringa As String = MyMaster.SupportedModes.SelectedValue
        Dim dm As System.Web.UI.WebControls.WebParts.WebPartDisplayMode
        ' Looks the selected name up in the supported modes; when nothing is found, the current
        ' display mode is left unchanged.
        dm = wpm.SupportedDisplayModes.Item(Stringa)
        If dm IsNot Nothing Then
            wpm.DisplayMode = dm
        End If
    End Sub

    Protected Sub WebPartManager1_ConnectionsActivating(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebPartManager1.ConnectionsActivating
        'Per la connessione tra componenti WebParts
    End Sub

    Protected Sub WebPartManager1_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebPartManager1.Init
    End Sub

    Protected Sub WebPartManager1_WebPartClosing(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.WebParts.WebPartCancelEventArgs) Handles WebPartManager1.WebPartClosing
        'Elimina l'oggetto associato
        Select Case e.WebPart.Title
            ' Fixed titles are compared exactly; graph pages and synoptics are recognised by their
            ' localized title prefix.
            Case mRiepTitle
                ri = CType(e.WebPart.Controls(0), RiepilogoIngressi)
                ' The part is deleted from the manager instead of only closed, then disposed.
                wpm.DeleteWebPart(e.WebPart)
                e.WebPart.Dispose()
                ri = Nothing
            Case mAllAttTitle
                mAllAtt = CType(e.WebPart.Controls(0), AllarmiAttivi)
                wpm.DeleteWebPart(e.WebPart)
                e.WebPart.Dispose()
                mAllAtt = Nothing
            Case Else
                If e.WebPart.Title.StartsWith(mPagina) Then
                    tp = CType(e.WebPart.Controls(0), RTGraphCtl)
                    wpm.DeleteWebPart(e.WebPart)
                    e.WebPart.Dispose()
                    tp = Nothing
                ElseIf e.WebPart.Title.StartsWith(mSinottico) Then
                    Sy = CType(e.WebPart.Controls(0), Syn)
                    wpm.DeleteWebPart(e.WebPart)
                    e.WebPart.Dispose()
                    Sy = Nothing
                End If
        End Select
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        ' Each section is optional. The current text is passed as the second argument to
        ' CercaVoce, and a section that cannot be set leaves its defaults untouched.
        If Lang.SetSection("RiepilogoIngressi") Then
            mRiepTitle = Lang.CercaVoce("Title", mRiepTitle)
        End If
        If Lang.SetSection("AllarmiAttivi") Then
            mAllAttTitle = Lang.CercaVoce("Title", mAllAttTitle)
        End If
        If Lang.SetSection("MainView") Then
            Me.Title = Lang.CercaVoce("Title", Me.Title)
            mPagina = Lang.CercaVoce("Pagina", mPagina)
            mSinottico = Lang.CercaVoce("Sinottico", mSinottico)
        End If
    End Sub

    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreInit
        Dim f As System.Reflection.FieldInfo
        Dim ConfigProvider As System.Web.Security.MembershipProvider
        Dim ProviderTipo As Type

        MyMaster = CType(Master, MasterMain)
        ConfigProvider = System.Web.Security.Membership.Provider
        ProviderTipo = ConfigProvider.GetType()
        ' Uses reflection to overwrite the non-public connection string field of the configured
        ' membership provider with the master's connection string, before the page's controls
        ' load.
        f = ProviderTipo.GetField("_sqlConnectionString", Reflection.BindingFlags.Instance _
            Or Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.NonPublic)

        f.SetValue(ConfigProvider, MyMaster.MyGlobal.gConnStrConf)

        'For personalization
        Dim provider As System.Web.UI.WebControls.WebParts.PersonalizationProvider
        ' The personalization provider is redirected the same way, so stored web part layouts use
        ' the same connection.
        provider = System.Web.UI.WebControls.WebParts.PersonalizationAdministration.Provider
        Dim _type As Type = provider.GetType()
        Dim _flds As System.Reflection.FieldInfo = _type.GetField("_connectionString", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.NonPublic)
        _flds.SetValue(provider, MyMaster.MyGlobal.gConnStrConf)
    End Sub

    Protected Sub WebPartManager1_WebPartsConnecting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.WebParts.WebPartConnectionsCancelEventArgs) Handles WebPartManager1.WebPartsConnecting
    End Sub

    Protected Sub MyMaster_Syn_ApriSinottico(ByVal sender As Object, ByVal Chiudi As Boolean, ByVal SynID As String) Handles MyMaster.Syn_ApriSinottico
        'gestisce Apertura da menu di sinottici, In base all'opzione (chiudi)
        Dim Syn1 As Syn = CType(sender, Syn)
        Dim wp As WebPart = Nothing

        For Each wp1 As WebPart In wpm.WebParts
            ' Finds the web part that hosts the synoptic which raised the event by comparing the
            ' wrapped control reference.
            If wp1.Controls(0) Is Syn1 Then
                wp = wp1
                Exit For
            End If
        Next
        ' When the sender is not hosted in any part, the requested synoptic opens in the
        ' least-loaded zone.
        If wp Is Nothing Then
            ApriWebPart(Of Syn)(mSinottico & " " & SynID, "~\Syn.ascx", SynID)
        Else
            If Chiudi Then
                ' Closing mode places the new synoptic at the old part's zone and index, moving it
                ' there if already open, and then closes the old part. The effect is a replacement
                ' in place.
                ApriWebPart(Of Syn)(mSinottico & " " & SynID, "~\Syn.ascx", SynID, CType(wp, GenericWebPart).Zone, wp.ZoneIndex, True)
                wpm.CloseWebPart(wp)
            Else
                ' Without Chiudi, the requested synoptic is opened or reused next to the current
                ' one.
                ApriWebPart(Of Syn)(mSinottico & " " & SynID, "~\Syn.ascx", SynID)

            End If
        End If

        ' Reloads the page with endResponse False, so the current request finishes normally
        ' instead of being aborted.
        Response.Redirect("~/MainView.aspx", False)
    End Sub

End Class
