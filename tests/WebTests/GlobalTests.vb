Imports System.Web
Imports System.Web.SessionState
Imports Xunit

<Collection("Site")>
Public Class GlobalTests
    Private ReadOnly mSite As Site

    Public Sub New(ByVal s As Site)
        mSite = s
    End Sub

    Private Shared Function NuovaSessione() As HttpSessionState
        Dim c As New HttpSessionStateContainer(Guid.NewGuid.ToString("N"), New SessionStateItemCollection(), New HttpStaticObjectsCollection(), 20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False)
        Return CType(Activator.CreateInstance(GetType(HttpSessionState), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, New Object() {c}, Nothing), HttpSessionState)
    End Function

    <Fact>
    Public Sub ControllaOpzioni_SenzaLicenzaLaManutenzioneRestaSpenta()
        Dim g As New cGlobal
        Dim s As HttpSessionState = NuovaSessione()
        g.ControllaOpzioni(s)
        Assert.False(g.gManutenzione)
        Assert.Null(s("gManutenzione"))
    End Sub

    <Fact>
    Public Sub ControllaOpzioni_PrendeLaManutenzioneDallaSessione()
        Dim g As New cGlobal
        Dim s As HttpSessionState = NuovaSessione()
        s("gManutenzione") = True
        g.ControllaOpzioni(s)
        Assert.True(g.gManutenzione)
    End Sub

    <Fact>
    Public Sub CaricaImpostazioniUtenti_LeggeUnaVoltaPerSessione()
        Dim s As HttpSessionState = NuovaSessione()
        Dim g As New cGlobal
        g.CaricaImpostazioniUtenti(s)
        Assert.True(g.gAbUtenti)
        Assert.Equal(10, g.gTempoLogout)
        Assert.Equal(True, s("AbilitaUtenti"))
        Dim gen As New ClassiGen.cGen
        gen.ConnectionString = mSite.ConnStr("CEAMTF_CONFIG")
        gen.ScriviProprieta("TempoLogout", "25")
        Try
            Dim g2 As New cGlobal
            g2.CaricaImpostazioniUtenti(s)
            Assert.Equal(10, g2.gTempoLogout)
            Dim g3 As New cGlobal
            g3.CaricaImpostazioniUtenti(NuovaSessione())
            Assert.Equal(25, g3.gTempoLogout)
        Finally
            gen.ScriviProprieta("TempoLogout", "")
        End Try
    End Sub

    <Fact>
    Public Sub CaricaImpostazioniUtenti_UtenteDellaSessione()
        Dim s As HttpSessionState = NuovaSessione()
        s("CurrentUser") = "mario"
        Dim g As New cGlobal
        g.CaricaImpostazioniUtenti(s)
        Assert.Equal("mario", g.gUtente.Nome)
    End Sub
End Class
