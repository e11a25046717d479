Imports GestioneOrario
Imports Xunit

' ucOrario is a Windows Forms control: run under xvfb-run -a.
Public Class GestioneOrarioTests
    ' 2024-01-01 is a Monday (DayOfWeek 1).
    Private ReadOnly mLunedi As New Date(2024, 1, 1)

    <Fact>
    Public Sub OnCallOnlyInTheHoursSetForThatDayOfTheWeek()
        Dim o As New cOrario
        ' GiornoOra takes a day of the week numbered as DayOfWeek (0 Sunday, 1 Monday) and an
        ' hour; here Monday 14:00 and Sunday 23:00 are set.
        o.GiornoOra(1, 14) = True
        o.GiornoOra(0, 23) = True
        ' The hour is the unit: 14:59 is on call, while 15:00, 13:00 and Tuesday 14:00 are not;
        ' AddDays(6) reaches Sunday.
        Assert.True(o.Reperibile(mLunedi.AddHours(14).AddMinutes(59)))
        Assert.False(o.Reperibile(mLunedi.AddHours(15)))
        Assert.False(o.Reperibile(mLunedi.AddHours(13)))
        Assert.False(o.Reperibile(mLunedi.AddDays(1).AddHours(14)))
        Assert.True(o.Reperibile(mLunedi.AddDays(6).AddHours(23)))
        ' Each day reads back as a bit mask with bit h for hour h, so Monday with only hour 14 is
        ' 1 << 14 = 16384.
        Assert.Equal(1 << 14, o(1))
    End Sub

    <Fact>
    Public Sub ScheduleEditedInTheGridAndUndoneComesBackThroughPrendiValori()
        Dim dato As New cOrario
        dato.GiornoOra(1, 8) = True
        Using f As New Form, uc As New ucOrario
            f.Controls.Add(uc)
            f.Show()
            uc.Orario = dato
            ' The control keeps its own copy, so hour 9 set on dato afterwards does not appear in
            ' uc.Orario.
            dato.GiornoOra(1, 9) = True
            Assert.False(uc.Orario.GiornoOra(1, 9))
            uc.AggiornaGrid()
            CType(uc.Controls.Find("bAttivaTutto", True)(0), Button).PerformClick()
            uc.PrendiValori()
            For g As Integer = 0 To 6
                ' &HFFFFFF has 24 bits set, one for each hour.
                Assert.Equal(&HFFFFFF, uc.Orario(g))
            Next
            ' bAnnulla is expected to restore the schedule last assigned: Monday 8 only, with
            ' Tuesday empty.
            CType(uc.Controls.Find("bAnnulla", True)(0), Button).PerformClick()
            uc.PrendiValori()
            Assert.True(uc.Orario.Reperibile(mLunedi.AddHours(8)))
            Assert.False(uc.Orario.Reperibile(mLunedi.AddHours(9)))
            Assert.Equal(0, uc.Orario(2))
        End Using
    End Sub
End Class
