Imports ClassiBase
Imports Xunit

Public Class EtichetteTests
    ''' <summary>
    ''' OL_NO as second operator leaves the range with a single bound, as in [10, +inf) below.
    ''' </summary>
    Private Function Label(ByVal id As Integer, ByVal op1 As cCustomLabel.OPERATORE_LABEL, ByVal l1 As Single,
                           ByVal op2 As cCustomLabel.OPERATORE_LABEL, ByVal l2 As Single) As cCustomLabel
        Dim l As New cCustomLabel
        l.ID = id : l.Nome = "L" & id
        l.PrimoOperatore = op1 : l.PrimoLimite = l1 : l.SecondoOperatore = op2 : l.SecondoLimite = l2
        Return l
    End Function

    <Fact>
    Public Sub ValueShowsTheLabelWhoseRangeHoldsIt()
        Dim lista As New cListaLabel
        lista.Inserisci(Label(1, cCustomLabel.OPERATORE_LABEL.OL_MAGGIORE_UGUALE, 0, cCustomLabel.OPERATORE_LABEL.OL_MINORE, 10))
        lista.Inserisci(Label(2, cCustomLabel.OPERATORE_LABEL.OL_MAGGIORE_UGUALE, 10, cCustomLabel.OPERATORE_LABEL.OL_NO, 0))
        ' L1 is [0, 10) and L2 is [10, +inf): 9.5 goes to L1, 10 to L2 because the bound belongs
        ' to the >= side, and -1 matches none so its own text comes back.
        Assert.Equal("L1", lista.Etichetta(9.5))
        Assert.Equal("L2", lista.Etichetta(10))
        Assert.Equal("-1", lista.Etichetta(-1))
    End Sub

    <Fact>
    Public Sub OverlapCountsOnlySharedValues()
        Dim lista As IListaLabel = New cListaLabel
        lista.Inserisci(Label(1, cCustomLabel.OPERATORE_LABEL.OL_MAGGIORE_UGUALE, 0, cCustomLabel.OPERATORE_LABEL.OL_MINORE, 10))
        ' [10, +inf) touches [0, 10) only at the open end
        Assert.False(lista.Sovrappone(Label(0, cCustomLabel.OPERATORE_LABEL.OL_MAGGIORE_UGUALE, 10, cCustomLabel.OPERATORE_LABEL.OL_NO, 0), 0))
        ' Equal-to 0 lies inside [0, 10), so it overlaps; the second argument is the ID left out
        ' of the comparison, and 0 matches no label.
        Assert.True(lista.Sovrappone(Label(0, cCustomLabel.OPERATORE_LABEL.OL_UGUALE, 0, cCustomLabel.OPERATORE_LABEL.OL_NO, 0), 0))
        ' the label being edited is not compared with itself
        Assert.False(lista.Sovrappone(Label(1, cCustomLabel.OPERATORE_LABEL.OL_UGUALE, 5, cCustomLabel.OPERATORE_LABEL.OL_NO, 0), 1))
    End Sub
End Class
