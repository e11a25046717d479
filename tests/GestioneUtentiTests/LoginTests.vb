Imports ClassiGen
Imports GestioneUtenti
Imports Xunit

' Login and password change on the SQL Server stand-in. Users are written by cListaUtenti itself:
' Mario (strong password, group 3), Luca (password expired yesterday), Anna (password failing the
' criterion, which is on), Piero (to be deleted in the user manager). Needs xvfb-run -a.
Public Class LoginTests
    Implements IClassFixture(Of DbFixture)

    Private ReadOnly mConn As String

    ''' <summary>
    ''' xUnit builds this class once per test while the fixture's database is shared, so the users
    ''' are written only when Mario is not there yet.
    ''' </summary>
    Public Sub New(db As DbFixture)
        mConn = db.ConnStr
        Dim l As New cListaUtenti With {.ConnectionString = mConn}
        If Not l.CaricaDati() Then Throw New Exception(l.ExMessage)
        If l.Tipi.Contains("Mario") Then Return
        ' Tipi is cleared before the four users are added, so loaded entries, such as the built-in
        ' Administrator that an empty table gives, are not saved with them.
        l.Tipi.Clear()
        l.AbilitaUtenti = True
        l.CritPass = True
        l.Inserisci(Utente(1, "Mario", "Segreto#42", 0, Now, "3"))
        ' Luca's password expires every 30 days and its expiry is set to yesterday, so his next
        ' login finds it expired.
        l.Inserisci(Utente(2, "Luca", "Vecchia#17", 30, Now.AddDays(-1), "4"))
        l.Inserisci(Utente(3, "Anna", "abc", 0, Now, "4"))
        l.Inserisci(Utente(4, "Piero", "Piero#Pass1", 0, Now, "4"))
        If Not l.SalvaDati() Then Throw New Exception(l.ExMessage)
    End Sub

    Private Shared Function Utente(id As Short, nome As String, pass As String, giorni As Integer, scadenza As Date, gruppo As String) As cUtente
        Dim u As New cUtente With {.ID = id, .Nome = nome, .Password = pass, .Abilitato = True, .Modificato = True, .IntervalloScadenza = giorni, .TempoScadenza = scadenza}
        ' Each group is keyed by its number as text, with the same number as a Short for the
        ' value.
        u.Gruppi.Add(gruppo, CShort(gruppo))
        Return u
    End Function

    Private Function ApriLogin(nome As String) As fLogin
        Dim f As New fLogin(mConn, False)
        f.Show()
        Dim cb As ComboBox = Ctl(Of ComboBox)(f, "cbNome")
        ' The user is chosen by selecting the index of the name in the combo box.
        cb.SelectedIndex = cb.Items.IndexOf(nome)
        Return f
    End Function

    ''' <summary>
    ''' Fills the password and, when nuova is given, both the new-password and confirmation boxes,
    ''' then clicks OK and returns how many message boxes that showed.
    ''' </summary>
    Private Shared Function Ok(f As fLogin, pass As String, Optional nuova As String = Nothing) As Integer
        Ctl(Of TextBox)(f, "tPassword").Text = pass
        If nuova IsNot Nothing Then Ctl(Of TextBox)(f, "tNuovaP").Text = nuova : Ctl(Of TextBox)(f, "tNuovaPC").Text = nuova
        Return Messaggi(Sub() Ctl(Of Button)(f, "OK_Button").PerformClick())
    End Function

    Private Function Ricarica() As cListaUtenti
        Dim l As New cListaUtenti With {.ConnectionString = mConn}
        Assert.True(l.CaricaDati(), l.ExMessage)
        Return l
    End Function

    <Fact>
    Public Sub LoginWithWrongThenRightPassword()
        Dim f As fLogin = ApriLogin("Mario")
        ' Letter case counts: the lowercase variant is refused with one message, no user is set
        ' and the password box is cleared.
        Assert.Equal(1, Ok(f, "segreto#42"))
        Assert.Null(f.Utente)
        Assert.Equal("", Ctl(Of TextBox)(f, "tPassword").Text)
        Assert.Equal(0, Ok(f, "Segreto#42"))
        Assert.Equal(DialogResult.OK, f.DialogResult)
        Assert.Equal("Mario", f.Utente.Nome)
        Dim ultimo As String = ""
        ' LeggiProprieta is expected to return 0 and to give back the name of the last user who
        ' logged in.
        Assert.Equal(0, New cGen With {.ConnectionString = mConn}.LeggiProprieta("UltimoUtente", ultimo))
        Assert.Equal("Mario", ultimo)
    End Sub

    <Fact>
    Public Sub ExpiredPasswordForcesAChange()
        Dim f As fLogin = ApriLogin("Luca")
        ' The right but expired password is answered with one message, and the new-password box is
        ' shown instead of a login.
        Assert.Equal(1, Ok(f, "Vecchia#17"))
        Assert.Null(f.Utente)
        Assert.True(Ctl(Of TextBox)(f, "tNuovaP").Visible)
        Assert.Equal(1, Ok(f, "Vecchia#17", "Nuova#2026"))
        Assert.Equal(DialogResult.OK, f.DialogResult)
        Dim luca As cUtente = Ricarica().Tipi("Luca")
        Assert.Equal("Nuova#2026", luca.Password)
        ' The new expiry is about 30 days ahead, Luca's interval; the 0.1-day margin covers the
        ' time spent in the test.
        Assert.InRange(luca.TempoScadenza, Now.AddDays(29.9), Now.AddDays(30))
    End Sub

    <Fact>
    Public Sub PasswordFailingTheCriterionMustBeChangedToAStrongOne()
        Dim f As fLogin = ApriLogin("Anna")
        Assert.Equal(1, Ok(f, "abc"))
        Assert.True(Ctl(Of TextBox)(f, "tNuovaP").Visible)
        ' "abcdefgh" fails the criterion, so the dialog stays open and the stored password is
        ' still "abc".
        Assert.Equal(1, Ok(f, "abc", "abcdefgh"))
        Assert.NotEqual(DialogResult.OK, f.DialogResult)
        Assert.Equal("abc", Ricarica().Tipi("Anna").Password)
    End Sub

    <Fact>
    Public Sub NewPasswordIsCheckedAsItIsStored()
        ' "zxcvbn12 " meets the criterion only through its trailing space, which is not stored.
        Dim f As fLogin = ApriLogin("Anna")
        Assert.Equal(1, Ok(f, "abc"))
        Assert.Equal(1, Ok(f, "abc", "zxcvbn12 "))
        Assert.NotEqual(DialogResult.OK, f.DialogResult)
        Assert.Equal("abc", Ricarica().Tipi("Anna").Password)
    End Sub

    <Fact>
    Public Sub OnlyAnEmptyUsersTableOffersTheBuiltInAdministrator()
        ' A new DbFixture is a separate database with an empty Utenti table, where loading offers
        ' the built-in Administrator.
        Using db As New DbFixture
            Dim l As New cListaUtenti With {.ConnectionString = db.ConnStr}
            Assert.True(l.CaricaDati(), l.ExMessage)
            Assert.True(l.Tipi.Contains("Administrator"))
            db.Esegui("DROP TABLE Utenti")
            l = New cListaUtenti With {.ConnectionString = db.ConnStr}
            ' Without the table, loading fails and no user at all is offered.
            Assert.False(l.CaricaDati())
            Assert.Equal(0, l.Tipi.Count)
        End Using
    End Sub

    <Fact>
    Public Sub RightsComeFromTheGroupsStoredForTheUser()
        Dim mario As cUtente = Ricarica().Tipi("Mario")
        Assert.Equal(New Object() {"3"}, mario.Gruppi.Keys.Cast(Of Object).ToArray())
        Dim oggetto As New SortedList From {{"3", 3S}, {"5", 5S}}
        ' Rights depend on sharing a group with the object: once "3" is removed only "5" is left,
        ' and Mario shares none.
        Assert.True(mario.AppartieneForza(oggetto))
        oggetto.Remove("3")
        Assert.False(mario.AppartieneForza(oggetto))
        Assert.False(mario.PuoModificare(oggetto))
    End Sub

    <Fact>
    Public Sub DeletingAUserInTheManagerOnlyDeactivatesIt()
        Dim f As New fUtenti With {.ConnectionString = mConn}
        f.Show()
        Assert.True(f.CaricaDati())
        Dim g As DataGridView = Ctl(Of DataGridView)(f, "dgwUtenti")
        g.ClearSelection()
        ' Piero's row is found by the name in its first cell and selected alone.
        g.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "Piero").Selected = True
        Dim barra As ToolStrip = Ctl(Of ToolStrip)(f, "ToolStrip1")
        ' Deleting asks one question, answered Yes, and saving then shows no message.
        Assert.Equal(1, Messaggi(Sub() barra.Items("EliminaToolStripButton").PerformClick(), DialogResult.Yes))
        Assert.Equal(0, Messaggi(Sub() barra.Items("SalvaToolStripButton").PerformClick()))
        Assert.DoesNotContain(g.Rows.Cast(Of DataGridViewRow)(), Function(r) CStr(r.Cells(0).Value) = "Piero")
        Dim piero As cUtente = Ricarica().Tipi("Piero")
        ' The row leaves the grid, but the user is still stored, now inactive and with ID 4.
        Assert.False(piero.Attivo)
        Assert.Equal(4S, piero.ID)
        Assert.True(f.Modificato)
        ' Closing with changes pending asks whether to apply them; answering No leaves Applica
        ' False.
        Assert.Equal(1, Messaggi(Sub() f.Close(), DialogResult.No)) ' "apply the changes?"
        Assert.False(f.Applica)
    End Sub
End Class
