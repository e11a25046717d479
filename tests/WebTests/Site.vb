Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The SQL Server stand-in (answering the SQL Browser on udp 1434, so the site's ".\instance"
''' connection strings reach it) with the program's databases installed, users enabled and one
''' user, and the web site served on 127.0.0.1 by stubs/WebHost.
''' </summary>
Public Class Site
    Implements IDisposable

    Private mSql As Process
    Private mWeb As Process
    Private ReadOnly mDati As String = Path.Combine(Path.GetTempPath(), "webtest_" & Guid.NewGuid.ToString("N"))
    Public SqlPort As Integer
    Public ReadOnly Url As String

    Public Sub New()
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(dir, "stubs"))
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        ' The site reaches the database as ".\instance", through the SQL Browser port of this machine.
        Try
            Using u As New Net.Sockets.UdpClient(New IPEndPoint(IPAddress.Loopback, 1434))
            End Using
        Catch ex As Net.Sockets.SocketException
            Throw New InvalidOperationException("UDP 127.0.0.1:1434 (SQL Browser) is taken by another process; the web tests need it.", ex)
        End Try
        mSql = Avvia(Path.Combine(dir, "bin", "SqlServer", "SqlServer.exe"), "--data """ & mDati & """ --port 0 --browser-port 1434")
        SqlPort = CInt(mSql.StandardOutput.ReadLine().Split(":"c)(1).Split(","c)(0).Trim)
        Dim i As New ConfigurazioneDB.cInstallDB
        i.ConnectionString = ConnStr("CEAMTF")
        Assert.True(i.InstallaDatabase(), i.ExMessage)
        Dim g As New ClassiGen.cGen
        g.ConnectionString = ConnStr("CEAMTF_CONFIG")
        g.ScriviProprieta("AbilitaUtenti", "Si")
        ' Passwords are stored as GestioneUtenti.cListaUtenti encrypts them.
        Dim pw As String = New ClassiBase.cCrypto("<CHIAVE_CRITTOGRAFIA>").EncryptData("pw1")
        Esegui("INSERT INTO Utenti (US_ID, US_Nome, US_Livello, US_Password, US_ModificaPrima, US_IntervalloScadenza, US_Abilitato, US_Modificato, US_Attivo) VALUES (7, 'mario', 3, '" & pw & "', 0, 0, 1, 1, 1)")
        Dim l As New Net.Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        ' The language file the site reads, as scripts/start.sh sets it in Mono's file registry.
        Dim reg As String = Path.Combine(mDati, "reg")
        Directory.CreateDirectory(Path.Combine(reg, "LocalMachine", "software", "ralravik", "telecontrollo"))
        File.WriteAllText(Path.Combine(reg, "LocalMachine", "software", "ralravik", "telecontrollo", "values.xml"), "<values><value name=""Language"" type=""string"">Ita.xml</value></values>")
        mWeb = Avvia(Path.Combine(dir, "bin", "WebHost", "WebHost.exe"), "--root """ & Path.Combine(dir, "web") & """ --address 127.0.0.1 --port " & port, reg)
        mWeb.StandardOutput.ReadLine()
        Url = "http://127.0.0.1:" & port & "/"
    End Sub

    Private Function Avvia(ByVal Exe As String, ByVal Args As String, Optional ByVal Registro As String = Nothing) As Process
        Dim psi As New ProcessStartInfo("mono", """" & Exe & """ " & Args)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        If Registro IsNot Nothing Then psi.EnvironmentVariables("MONO_REGISTRY_PATH") = Registro
        Return Process.Start(psi)
    End Function

    Public Function ConnStr(ByVal Db As String) As String
        Return "Data Source=127.0.0.1," & SqlPort & ";Initial Catalog=" & Db & ";User ID=RalravikTele;Password=x"
    End Function

    Public Function Esegui(ByVal Sql As String, Optional ByVal Db As String = "CEAMTF_CONFIG") As Object
        Using cnn As New SqlConnection(ConnStr(Db))
            cnn.Open()
            Return New SqlCommand(Sql, cnn).ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In {mWeb, mSql}
            If Not p.HasExited Then p.Kill()
            p.WaitForExit()
        Next
        Try
            Directory.Delete(mDati, True)
        Catch
        End Try
    End Sub
End Class

''' <summary>A browser session: cookies, and postbacks carrying the page's hidden fields.</summary>
Public Class Browser
    Friend ReadOnly Cookies As New CookieContainer
    Private ReadOnly mBase As String
    Public Html As String = ""
    Public Location As String = ""
    Public ContentType As String = ""

    Public Sub New(ByVal Base As String)
        mBase = Base
    End Sub

    Public Function [Get](ByVal Page As String) As String
        Return Invia(Page, Nothing)
    End Function

    ''' <summary>Posts the form of the last page read, with the given fields added.</summary>
    Public Function Post(ByVal Page As String, ByVal Campi As Dictionary(Of String, String)) As String
        Dim f As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            f(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        For Each kv In Campi
            f(kv.Key) = kv.Value
        Next
        Return Invia(Page, String.Join("&", f.Select(Function(kv) Uri.EscapeDataString(kv.Key) & "=" & Uri.EscapeDataString(kv.Value))))
    End Function

    Private Function Invia(ByVal Page As String, ByVal Body As String) As String
        Dim r As HttpWebRequest = CType(WebRequest.Create(mBase & Page), HttpWebRequest)
        r.CookieContainer = Cookies
        r.AllowAutoRedirect = False
        r.Timeout = 180000
        If Body IsNot Nothing Then
            r.Method = "POST"
            r.ContentType = "application/x-www-form-urlencoded"
            Dim b As Byte() = Text.Encoding.UTF8.GetBytes(Body)
            r.GetRequestStream().Write(b, 0, b.Length)
        End If
        Dim resp As HttpWebResponse
        Try
            resp = CType(r.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            resp = CType(ex.Response, HttpWebResponse)
        End Try
        Using sr As New StreamReader(resp.GetResponseStream())
            Location = If(resp.Headers("Location"), "")
            ContentType = resp.ContentType
            Html = sr.ReadToEnd()
        End Using
        resp.Close()
        Return Html
    End Function

    Public Sub Login(ByVal Nome As String, ByVal Password As String)
        [Get]("Login.aspx")
        Post("Login.aspx", New Dictionary(Of String, String) From {
            {"ctl00$ContentPlaceHolder2$Login1$UserName", Nome},
            {"ctl00$ContentPlaceHolder2$Login1$Password", Password},
            {"ctl00$ContentPlaceHolder2$Login1$LoginButton", "Log In"}})
    End Sub
End Class

<CollectionDefinition("Site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of Site)
End Class
