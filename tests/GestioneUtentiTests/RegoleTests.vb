Imports GestioneUtenti
Imports Xunit

' Password rule, rights from groups and the new-user dialog; none of them needs the database.
Public Class RegoleTests
    <Theory>
    <InlineData("Segreto#42", "Mario", True)>
    <InlineData("segreto42", "Mario", False)>
    <InlineData("Sg#4", "Mario", False)>
    <InlineData("XMARio#42z", "Mario", False)>
    <InlineData("Passw0rd", "Al", True)>
    Public Sub PasswordCriterion(pass As String, nome As String, atteso As Boolean)
        ' The cases expect refusal for "segreto42", for the four-character "Sg#4" and for a
        ' password containing the name in another letter case ("MARio"), while "Passw0rd" for Al
        ' is accepted.
        Assert.Equal(atteso, cListaUtenti.SoddisfaCriterio(pass, nome))
    End Sub

    Private Shared Function Gruppi(ParamArray chiavi() As String) As SortedList
        Dim l As New SortedList
        For Each k As String In chiavi
            ' CShort throws for a key that is not a number, so only numeric group keys can be
            ' built here.
            l.Add(k, CShort(k))
        Next
        Return l
    End Function

    <Fact>
    Public Sub RightsComeFromTheUsersGroups()
        Dim u As New cUtente With {.Nome = "Mario", .Gruppi = Gruppi("3")}
        Assert.True(u.AppartieneForza(Gruppi("3", "4")))
        Assert.False(u.AppartieneForza(Gruppi("4")))
        Assert.False(u.AppartieneForza(Gruppi("1")))
        ' A user in group 3 is expected to belong to an object of group 2, but not to one of group
        ' 1 or 4.
        Assert.True(u.AppartieneForza(Gruppi("2")))
        Assert.False(u.PuoModificare(Gruppi("4")))
        ' With ForzaGruppo on, GruppoForzato replaces the user's own groups: 4 now belongs and 3
        ' no longer does.
        u.ForzaGruppo = True
        u.GruppoForzato = "4"
        Assert.True(u.AppartieneForza(Gruppi("4")))
        Assert.False(u.AppartieneForza(Gruppi("3")))
        Dim admin As New cUtente With {.Gruppi = Gruppi("1")}
        Assert.True(admin.AppartieneForza(Gruppi("1")))
        Assert.True(admin.PuoEliminare(Gruppi("4")))
    End Sub

    <Fact>
    Public Sub CloneKeepsItsOwnGroups()
        Dim u As New cUtente With {.Nome = "Mario", .Gruppi = Gruppi("3")}
        Dim c As cUtente = u.Clone()
        ' The clone has its own Gruppi list, so a group added to it does not reach the original.
        c.Gruppi.Add("5", 5S)
        Assert.False(u.Gruppi.Contains("5"))
    End Sub

    <Fact>
    Public Sub NewUserDialogRefusesAPasswordFailingTheCriterion()
        Dim f As New fNuovoUtente With {.CritPass = True, .LenPass = 7, .ListaGruppi = New cListaGruppi, .Utente = New cUtente}
        f.Show()
        Ctl(Of TextBox)(f, "tNome").Text = "Mario"
        Ctl(Of TextBox)(f, "tPassword").Text = "segreto42"
        ' The weak password gives one message, the dialog stays open and the user gets no name.
        Assert.Equal(1, Messaggi(Sub() Ctl(Of Button)(f, "OK_Button").PerformClick()))
        Assert.True(f.Visible)
        Assert.Null(f.Utente.Nome)
        Ctl(Of TextBox)(f, "tPassword").Text = "Segreto#42"
        Assert.Equal(0, Messaggi(Sub() Ctl(Of Button)(f, "OK_Button").PerformClick()))
        Assert.Equal(DialogResult.OK, f.DialogResult)
        Assert.Equal("Segreto#42", f.Utente.Password)
        ' The accepted user is expected at the operator level, with an expiry about 30 days ahead.
        Assert.Equal(cUtente.LIVELLO_UTENTE.LU_OPERATORE, f.Utente.Livello)
        Assert.InRange(f.Utente.TempoScadenza, Now.AddDays(29.9), Now.AddDays(30))
    End Sub

    <Fact>
    Public Sub EditingAUserKeepsItsPasswordExpiry()
        Dim scadenza As Date = Now.AddDays(-1)
        Dim u As New cUtente With {.Nome = "Luca", .Password = "Vecchia#17", .IntervalloScadenza = 30, .TempoScadenza = scadenza}
        Dim f As New fNuovoUtente With {.ListaGruppi = New cListaGruppi, .Utente = u}
        f.Show()
        ' Clicking OK on an unchanged existing user keeps its past expiry exactly, without
        ' restarting the interval.
        Assert.Equal(0, Messaggi(Sub() Ctl(Of Button)(f, "OK_Button").PerformClick()))
        Assert.Equal(DialogResult.OK, f.DialogResult)
        Assert.Equal(scadenza, f.Utente.TempoScadenza)
    End Sub
End Class
