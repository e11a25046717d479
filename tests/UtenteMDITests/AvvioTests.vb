Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports ConfigurazioneCanali
Imports UtenteMDI
Imports Xunit

''' <summary>
''' The desktop program as it starts (Load: Inizializzazioni, then Inizio) on a fresh database in
''' demo mode, and as it closes (Fine).
''' </summary>
Public Class AvvioTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own freshly installed
    ''' databases and global connection strings.
    ''' </summary>
    Private ReadOnly mDb As New Db
    ''' <summary>
    ''' CreateSubKey opens the key for writing, creating it if it is absent; writing under
    ''' LocalMachine needs the rights to do so.
    ''' </summary>
    Private ReadOnly mChiave As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Ralravik\Telecontrollo")
    ''' <summary>
    ''' Field initializers run before the constructor body, so these are the values from before the
    ''' test overwrote them, kept for Dispose.
    ''' </summary>
    Private ReadOnly mPrima As Object() = {mChiave.GetValue("Language"), mChiave.GetValue("Data Source")}

    Public Sub New()
        ' No language file: the test host's StartupPath has no Lang folder. The connection
        ' strings (Db) hold no "sqlexpress" for the data source to replace.
        mChiave.SetValue("Language", "")
        mChiave.SetValue("Data Source", "STANDIN")
        ' The flag is a shared global and stays True for every later test in the same process.
        UtenteMDI.VariabiliGlobali.DemoApp = True
    End Sub

    ''' <summary>
    ''' Returns a non-public instance property if one exists, otherwise the field of that name. A
    ''' name that is neither makes GetField return Nothing, and the call then throws.
    ''' </summary>
    Private Shared Function Membro(ByVal f As MainForm, ByVal Nome As String) As Object
        Dim p As PropertyInfo = GetType(MainForm).GetProperty(Nome, BindingFlags.NonPublic Or BindingFlags.Instance)
        If p IsNot Nothing Then Return p.GetValue(f)
        Return GetType(MainForm).GetField(Nome, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    ''' <summary>The form with the culture a language file would give.</summary>
    Private Shared Function Finestra() As MainForm
        Dim f As New MainForm
        ' Sets the private culture directly, since no language file is loaded.
        GetType(MainForm).GetField("mCulture", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, "it-IT")
        ' The child windows reach the program's window as My.Forms.MainForm.
        Dim frm As Object = GetType(MainForm).Assembly.GetType("UtenteMDI.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        ' Filling the default-instance field makes My.Forms.MainForm return this form rather than
        ' create another.
        frm.GetType().GetField("m_MainForm", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, f)
        Return f
    End Function

    Private Function Conta(ByVal Cnn As String, ByVal Sql As String) As Integer
        Return CInt(mDb.Valore(Cnn, Sql))
    End Function

    ''' <summary>
    ''' Polls for up to 30 seconds while pumping messages, so UI-thread work keeps running during
    ''' the wait. On timeout it just returns, and the assertions that follow report the failure.
    ''' </summary>
    Private Shared Sub Attendi(ByVal Fino As Func(Of Boolean))
        Dim limite As Date = Now.AddSeconds(30)
        While Not Fino() AndAlso Now < limite
            Application.DoEvents()
            Thread.Sleep(50)
        End While
    End Sub

    <Fact>
    Public Sub Avvio_IngressoDemoSalvatoEInAllarme_FineFermaIThread()
        Dim l As New cListaIngressi With {.ConnectionString = mDb.Conf, .MaxIngressi = 10}
        Dim i As New cMainIngresso With {.ID = "T1", .Descrizione = "Cella", .TipoIngresso = cIngresso.TIPO_INGRESSO.ANALOGICO, .TempoCampionamento = 1, .UM = "C"}
        ' The simulated sine stays within +-15, always above this HI set point.
        i.Allarme(0) = cIngresso.TIPO_ALLARME.HI
        ' The alarm condition is met on every sample, so an alarm row is certain to appear.
        i.SetPoint(0) = -20
        l.Inserisci(i)
        Assert.True(l.SalvaDati(), l.ExMessage)

        Dim f As MainForm = Finestra()
        f.Show()
        ' Both worker threads are private and read by reflection. Show runs Load, which must have
        ' started them.
        Dim tIng As Thread = CType(Membro(f, "mMainThread"), Thread)
        Dim tAz As Thread = CType(Membro(f, "mThreadAzioni"), Thread)
        Assert.True(tIng.IsAlive And tAz.IsAlive)
        ' The test waits for both the alarm row and at least two measurement rows before checking
        ' the exact counts.
        Attendi(Function() Conta(mDb.Conf, "SELECT COUNT(*) FROM AllarmiAttivi WHERE AA_IDIngresso = 'T1'") > 0 AndAlso Conta(UtenteMDI.VariabiliGlobali.ConnStr, "SELECT COUNT(*) FROM Misure") > 1)
        Assert.Equal(1, Conta(mDb.Conf, "SELECT COUNT(*) FROM AllarmiAttivi WHERE AA_IDIngresso = 'T1'"))
        Assert.True(Conta(UtenteMDI.VariabiliGlobali.ConnStr, "SELECT COUNT(*) FROM Misure") > 1)
        ' However many samples were stored, T1 has a single row in Blocchi.
        Assert.Equal(1, Conta(UtenteMDI.VariabiliGlobali.ConnStr, "SELECT COUNT(*) FROM Blocchi WHERE IDCanale = 'T1'"))

        f.Close()
        ' Close must leave both threads finished, clear mMainThread and reset both stop flags to
        ' False.
        Assert.False(tIng.IsAlive Or tAz.IsAlive)
        Assert.Null(Membro(f, "mMainThread"))
        Assert.False(UtenteMDI.VariabiliGlobali.gStopIngThr Or UtenteMDI.VariabiliGlobali.gStopAzThr)
    End Sub

    <Fact>
    Public Sub Avvio_MenuDaPagineTrendESinottici_ApronoLeFinestre()
        Dim p As New cConfTrend With {.ConnectionString = mDb.Conf}
        p.Inserisci(New cPaginaTrend With {.Descrizione = "Celle"})
        p.Inserisci(New cPaginaTrend With {.Descrizione = "Banchi"})
        ' The pages are saved as Celle then Banchi. The menu lists them as Banchi, Celle, so item
        ' 1 is Celle.
        Assert.True(p.SalvaDati(), p.ExMessage)
        Dim s As New Modulo_Sinottici.cListaSinottici With {.ConnectionString = mDb.Conf}
        s.Inserisci(New Modulo_Sinottici.cSinottico With {.Descrizione = "Impianto"})
        Assert.True(s.SalvaDati(), s.ExMessage)

        Dim f As MainForm = Finestra()
        f.Show()
        Dim pag As ToolStripMenuItem = CType(Membro(f, "AnalogToolStripMenuItem"), ToolStripMenuItem)
        Dim sin As ToolStripMenuItem = CType(Membro(f, "SinotticiMenuItem"), ToolStripMenuItem)
        Assert.Equal({"Banchi", "Celle"}, pag.DropDownItems.Cast(Of ToolStripItem).Select(Function(x) x.Text))
        Assert.Equal({"Impianto"}, sin.DropDownItems.Cast(Of ToolStripItem).Select(Function(x) x.Text))

        pag.DropDownItems(1).PerformClick()
        sin.DropDownItems(0).PerformClick()
        Assert.Equal("Celle", f.MdiChildren.OfType(Of fTrend).Single.Pagina.Descrizione)
        Assert.Single(f.MdiChildren.OfType(Of Modulo_Sinottici.fSinottico))
        ' A second click unchecks the item and closes the page.
        pag.DropDownItems(1).PerformClick()
        ' Lets the closing of the page finish before the MDI children are checked.
        Application.DoEvents()
        Assert.Empty(f.MdiChildren.OfType(Of fTrend))
        f.Close()
    End Sub

    <Fact>
    Public Sub CreaNodi_IngressoDelDispositivoConfigurato_LettoTramiteNodes()
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up the parent folders from the test binaries until it finds the stub script.
        ' Trimming the trailing slash makes GetDirectoryName drop a whole folder.
        While Not IO.File.Exists(IO.Path.Combine(dir, "stubs/ModbusDevice/modbus_device.py"))
            dir = IO.Path.GetDirectoryName(dir.TrimEnd("/"c))
        End While
        Dim psi As New ProcessStartInfo("python3", """" & IO.Path.Combine(dir, "stubs/ModbusDevice/modbus_device.py") & """ vr18 127.0.0.7") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim dev As Process = Process.Start(psi)
        Try
            ' The first output line says the stub is ready, so the devices are configured only
            ' once it listens.
            Assert.StartsWith("listening", dev.StandardOutput.ReadLine())
            Dim d As New cListaDispositivi With {.ConnectionString = mDb.Conf}
            d.Inserisci(New cDispositivo With {.Nome = "VR", .Modello = "DM_VR18", .Porta = "127.0.0.7:502", .Indirizzo = "1"})
            ' Two devices share one host and port and differ only by Indirizzo: 1 and 3.
            d.Inserisci(New cDispositivo With {.Nome = "VR3", .Modello = "DM_VR18", .Porta = "127.0.0.7:502", .Indirizzo = "3"})
            Assert.True(d.SalvaDati(), d.ExMessage)
            Dim l As New cListaIngressi With {.ConnectionString = mDb.Conf, .MaxIngressi = 10}
            ' The fields of the address are separated by "à". The test swaps the "à1à" segment for
            ' 2 or 3 to point at those Indirizzo values, and 2 has no configured device.
            Dim ind As String = "VR18WrapperLib.dll3à127.0.0.7:502àDM_VR18à1àVAR_ANALOGINPUT_2"
            l.Inserisci(New cMainIngresso With {.ID = "A2", .TipoIngresso = cIngresso.TIPO_INGRESSO.ANALOGICO, .TempoCampionamento = 1, .Dispositivo = "DM_VR18", .FullAddress = ind})
            ' An address on a device that is not configured gets no variable.
            l.Inserisci(New cMainIngresso With {.ID = "A3", .TipoIngresso = cIngresso.TIPO_INGRESSO.ANALOGICO, .TempoCampionamento = 1, .FullAddress = ind.Replace("à1à", "à2à")})
            Assert.True(l.SalvaDati(), l.ExMessage)
            UtenteMDI.VariabiliGlobali.ListaIngressi.ConnectionString = mDb.Conf
            ' CreaNodi is run with these global input and output lists loaded from the test
            ' database.
            Assert.True(UtenteMDI.VariabiliGlobali.ListaIngressi.CaricaDati())
            ' An output gets its variable too, also on a device with no input.
            Dim usc As String = ind.Replace("à1à", "à3à").Replace("VAR_ANALOGINPUT_2", "VAR_DIGITALOUTPUT_1")
            Dim u As New cConfUscite With {.ConnectionString = mDb.Conf}
            u.Inserisci(New cUscita With {.ID = "U1", .Dispositivo = "DM_VR18", .FullAddress = usc})
            Assert.True(u.SalvaDati(), u.ExMessage)
            UtenteMDI.VariabiliGlobali.ListaUscite.ConnectionString = mDb.Conf
            Assert.True(UtenteMDI.VariabiliGlobali.ListaUscite.CaricaDati())

            Dim f As MainForm = Finestra()
            ' CreaNodi is invoked directly on a form that is never shown, so Load and its threads
            ' do not run here.
            GetType(MainForm).GetMethod("CreaNodi", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
            Dim nodi As CALRAVEL.Nodes.Nodes = CType(Membro(f, "_nodes"), CALRAVEL.Nodes.Nodes)
            Assert.False(nodi.Vars.Contains(ind.Replace("à1à", "à2à")))
            Assert.True(nodi.Vars.Contains(usc))
            Dim v As CALRAVEL.Nodes.Vars.Var = nodi.Vars(ind)
            ' Waits until the variable has either a valid value or an error. The error text, if
            ' any, becomes the failure message.
            Attendi(Function() v.ValueIsValid OrElse v.Exception IsNot Nothing)
            Assert.True(v.ValueIsValid, If(v.Exception Is Nothing, "", v.Exception.Message))
            Assert.InRange(CDbl(v.Value), 105.0, 115.0)
            ' Fine must release the nodes and set _nodes back to Nothing.
            GetType(MainForm).GetMethod("Fine", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
            Assert.Null(Membro(f, "_nodes"))
        Finally
            ' Killing the stub in Finally keeps it from outliving a failed test.
            dev.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub Menu_OgniVoceApreLaSuaFinestra()
        Dim f As MainForm = Finestra()
        f.Show()
        ' Toggles, run-time submenus and the disabled items aside; message boxes (Database asks
        ' first, Sms warns of a missing port) are closed as they come.
        Dim salta As String() = {"ToolBarToolStripMenuItem", "StatusBarToolStripMenuItem", "AnalogToolStripMenuItem", "SinotticiMenuItem", "GestioneMagazzinoToolStripMenuItem", "CALRAVELToolStripMenuItem", "ManutenzioneToolStripMenuItem"}
        ' Enabled starts it at once. Every 300 ms it closes any modal form.
        Dim chiudi As New Windows.Forms.Timer With {.Interval = 300, .Enabled = True}
        AddHandler chiudi.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList.ForEach(Sub(x) x.Close())
        Dim voci As New List(Of ToolStripMenuItem)
        For Each m As String In {"ConfiguraToolStripMenuItem", "ViewMenu", "ToolStripMenuItem2", "ToolStripMenuItem3", "ManutenzioneToolStripMenuItem"}
            ' ManutenzioneToolStripMenuItem is in salta, so it is not clicked as an item of its
            ' parent, yet its own items are gathered here.
            voci.AddRange(CType(Membro(f, m), ToolStripMenuItem).DropDownItems.OfType(Of ToolStripMenuItem).Where(Function(v) Not salta.Contains(v.Name)))
        Next
        For Each v As ToolStripMenuItem In voci
            ' Opened forms are found by comparing against the snapshot taken before each click.
            ' The item name is the failure message.
            Dim prima As Form() = Application.OpenForms.Cast(Of Form).ToArray
            v.PerformClick()
            Application.DoEvents()
            Assert.True(Application.OpenForms.Cast(Of Form).Except(prima).Any, v.Name)
        Next
        ' Only the summary and active-alarm windows open inside the main window; the rest are top-level.
        Assert.Equal({"fAllarmiAttivi", "fRiepilogo"}, f.MdiChildren.Select(Function(x) x.GetType.Name).OrderBy(Function(x) x))
        ' The timer is disposed before the main form closes, so it stops closing forms.
        chiudi.Dispose()
        f.Close()
    End Sub

    <Fact>
    Public Sub ComponiTestoStato_IngressoFormula_DaIlSuoValore()
        UtenteMDI.VariabiliGlobali.ListaIngressi = New cListaIngressi
        ' A formula input with a valid value of 25 and a zero communication result.
        UtenteMDI.VariabiliGlobali.ListaIngressi.Inserisci(New cMainIngresso With {.ID = "F1", .TipoIngresso = cIngresso.TIPO_INGRESSO.FORMULA, .Valido = True, .ComResult = 0, .AnalogValue = 25})
        Dim f As MainForm = Finestra()
        ' ModuloAllarmi is set first through its private property, because the form is never
        ' loaded.
        GetType(MainForm).GetProperty("ModuloAllarmi", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, New ModuloAllarmi.cGestioneAllarmi)
        ' Invoke copies ByRef results back into this array, so the fourth slot holds the composed
        ' lines afterwards. With the template "%i %v", F1 becomes "F1 25".
        Dim args As Object() = {"", "%i %v", "", New String() {}, New SortedList() {}}
        GetType(MainForm).GetMethod("ComponiTestoStato", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, args)
        Assert.Equal({"F1 25"}, CType(args(3), String()))
    End Sub

    <Fact>
    Public Sub Scadenze_SenzaGestioneUtenti_SiPossonoModificare()
        Dim f As MainForm = Finestra()
        f.Show()
        GetType(MainForm).GetMethod("ApriScadenzeManutenzione", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
        Dim s As Form = CType(Membro(f, "MyScadenzeManutenzioneForm"), Form)
        ' With no user management, the channel configuration bar in the deadlines window must be
        ' enabled.
        Assert.True(s.Controls.Find("tsConfCanali", True)(0).Enabled)
        f.Close()
    End Sub

    <Fact>
    Public Sub MenuGruppi_UtenteDiEveryoneConVisAdminInattivo_ElencaGliAltriGruppi()
        Dim g As New GestioneUtenti.cListaGruppi With {.ConnectionString = mDb.Conf, .AbilitaGruppi = True}
        g.Inserisci(New GestioneUtenti.cGruppo With {.ID = 1, .Nome = "VisAdmin", .Attivo = False})
        g.Inserisci(New GestioneUtenti.cGruppo With {.ID = 2, .Nome = "Everyone"})
        g.Inserisci(New GestioneUtenti.cGruppo With {.ID = 3, .Nome = "Turno"})
        Assert.True(g.SalvaDati(), g.ExMessage)
        Dim f As MainForm = Finestra()
        f.Show()
        Dim u As New GestioneUtenti.cUtente With {.ID = 5, .Nome = "Mario"}
        u.Gruppi.Add("2", "Everyone")
        ' The user goes straight into the private field, so no login is involved.
        GetType(MainForm).GetField("mUtente", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, u)
        GetType(MainForm).GetMethod("CaricaMenuGruppi", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
        Dim menu As ToolStripMenuItem = CType(Membro(f, "GruppiToolStripMenuItem"), ToolStripMenuItem)
        ' The first entry is "all"; the inactive VisAdmin is left out.
        Assert.Equal({"Everyone", "Turno"}, menu.DropDownItems.Cast(Of ToolStripItem).Skip(1).Select(Function(x) x.Text))
        f.Close()
    End Sub

    <Fact>
    Public Sub Visualizzazione_SenzaGestioneUtentiConVisPersonali_RicaricataComeSalvata()
        Dim gen As New ClassiGen.cGen With {.ConnectionString = mDb.Conf}
        ' Turns on personal views in the configuration store before the form loads.
        Assert.True(gen.ScriviProprieta("AbilitaVisPers", "Si"), gen.ExMessage)
        Dim f As MainForm = Finestra()
        f.Show()
        Dim barra As ToolStripMenuItem = CType(Membro(f, "ToolBarToolStripMenuItem"), ToolStripMenuItem)
        Assert.False(barra.Checked)
        barra.Checked = True
        ' Save, then load: had the load restored the default, the toolbar item would be unchecked
        ' again.
        CType(Membro(f, "SalvaVisualizzazioneToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        CType(Membro(f, "CaricaToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        Assert.True(barra.Checked)
        f.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only values that existed before are written back; a value that was absent stays as the
        ' constructor set it.
        If mPrima(0) IsNot Nothing Then mChiave.SetValue("Language", mPrima(0))
        If mPrima(1) IsNot Nothing Then mChiave.SetValue("Data Source", mPrima(1))
        mDb.Dispose()
    End Sub
End Class
