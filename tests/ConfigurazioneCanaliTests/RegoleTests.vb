Imports ConfigurazioneCanali
Imports GestioneUtenti
Imports Xunit

Public Class RegoleTests

    ''' <summary>
    ''' Each group name is added keyed by its own Short value, so a group name that is not numeric
    ''' throws in CShort.
    ''' </summary>
    Private Shared Function Ingresso(ByVal id As String, ByVal ParamArray gruppi() As String) As cMainIngresso
        Dim i As New cMainIngresso With {.ID = id}
        For Each g As String In gruppi
            i.Gruppi.Add(g, CShort(g))
        Next
        Return i
    End Function

    <Fact>
    Public Sub PaginaTrend_ContaGliIngressiDeiGruppiUtente()
        Dim lista As New cConfCanali
        lista.Inserisci(Ingresso("T1", "3"))
        lista.Inserisci(Ingresso("T2", "4"))
        Dim pag As New cPaginaTrend With {.Descrizione = "Celle"}
        ' Slot 0 holds T1 (group 3), slot 1 holds T2 (group 4), and slot 2 holds an ID that is not
        ' in the list. A user in group 3 gives a count of 1. Emptying slot 0 drops the count to 0,
        ' and forcing group 4 makes T2 count, giving 1 again.
        pag.IDIngresso(0) = "T1" : pag.IDIngresso(1) = "T2" : pag.IDIngresso(2) = "ASSENTE"
        Dim u As New cUtente With {.Nome = "op"}
        u.Gruppi.Add("3", CShort(3))
        Assert.Equal(1, pag.Appartiene(lista, u))
        pag.IDIngresso(0) = ""
        Assert.Equal(0, pag.Appartiene(lista, u))
        u.ForzaGruppo = True : u.GruppoForzato = "4"
        Assert.Equal(1, pag.Appartiene(lista, u))
    End Sub

    <Fact>
    Public Sub Soglie_AnalogicoCoerenteEIncoerente()
        Dim i As New cIngresso With {.TipoIngresso = cIngresso.TIPO_INGRESSO.ANALOGICO}
        ' HI 8, Hi_Pre 6 and LO -2 are expected to be consistent (-1). Raising Hi_Pre to 9, above
        ' HI, gives 1. Turning Hi_Pre off and moving LO to 8, equal to HI, gives 0.
        i.Allarme(0) = cIngresso.TIPO_ALLARME.HI : i.SetPoint(0) = 8
        i.Allarme(1) = cIngresso.TIPO_ALLARME.Hi_Pre : i.SetPoint(1) = 6
        i.Allarme(2) = cIngresso.TIPO_ALLARME.LO : i.SetPoint(2) = -2
        Assert.Equal(-1, i.VerificaSoglie())
        i.SetPoint(1) = 9
        Assert.Equal(1, i.VerificaSoglie())
        i.Allarme(1) = cIngresso.TIPO_ALLARME.NONE : i.SetPoint(2) = 8
        Assert.Equal(0, i.VerificaSoglie())
    End Sub

    <Fact>
    Public Sub Soglie_DigitaleSoloHiLoNeiPrimiDue()
        Dim i As New cIngresso With {.TipoIngresso = cIngresso.TIPO_INGRESSO.DIGITALE}
        ' For a digital input, LO in slot 1 alone is accepted (-1). Hi_Pre in slot 0 is rejected
        ' with 0, and HI in slot 2 is rejected with 2.
        i.Allarme(1) = cIngresso.TIPO_ALLARME.LO
        Assert.Equal(-1, i.VerificaSoglie())
        i.Allarme(0) = cIngresso.TIPO_ALLARME.Hi_Pre
        Assert.Equal(0, i.VerificaSoglie())
        i.Allarme(0) = cIngresso.TIPO_ALLARME.HI : i.Allarme(2) = cIngresso.TIPO_ALLARME.HI
        Assert.Equal(2, i.VerificaSoglie())
    End Sub

    <Fact>
    Public Sub TipoAllarme_StringaERitornoEntranoInCinqueCaratteri()
        ' Each alarm type must map to text of at most five characters and back to the same value.
        ' Text that matches no type maps to NONE.
        For Each a As cIngresso.TIPO_ALLARME In [Enum].GetValues(GetType(cIngresso.TIPO_ALLARME))
            Assert.True(StringaTipoAllarme(a).Length <= 5)
            Assert.Equal(a, StringToAllarm(StringaTipoAllarme(a)))
        Next
        Assert.Equal(cIngresso.TIPO_ALLARME.NONE, StringToAllarm("XYZ"))
        Assert.Equal(cIngresso.TIPO_ALLARME.Errore_Com, New cIngresso().Allarme(4))
    End Sub

    <Fact>
    Public Sub Formula_ValutataSuiValoriDegliIngressi()
        Dim lista As New cListaIngressi
        Dim a As cMainIngresso = Ingresso("TA") : a.AnalogValue = 4.5F
        Dim b As cMainIngresso = Ingresso("TB") : b.AnalogValue = -1.5F
        lista.Inserisci(a) : lista.Inserisci(b)
        ' Each input ID is replaced by its value text, giving (4.5+-1.5)*2^2/ABS(-1.5) = 3*4/1.5 =
        ' 8. The second formula, -2^3+1, gives -7.
        Dim f As String = "(TA+TB)*2^2/ABS(TB)"
        For Each i As cMainIngresso In lista.Tipi.Values
            f = f.Replace(i.ID, i.AnalogValue.ToString())
        Next
        Assert.Equal(8.0, New FormulasEditor.cFormula().Evaluate(f), 6)
        Assert.Equal(-7.0, New FormulasEditor.cFormula().Evaluate("-2^3+1"), 6)
    End Sub

    <Fact>
    Public Sub Formula_ErroriSegnalati()
        Dim f As New FormulasEditor.cFormula()
        ' Division by zero raises DivideByZeroException. An unknown function name and an unclosed
        ' parenthesis both raise FormatException.
        Assert.Throws(Of DivideByZeroException)(Function() f.Evaluate("1/(2-2)"))
        Assert.Throws(Of FormatException)(Function() f.Evaluate("RADICE(4)"))
        Assert.Throws(Of FormatException)(Function() f.Evaluate("(1+2"))
    End Sub

    <Fact>
    Public Sub MaxIngressi_LimitaGliIngressiAbilitati()
        ' With a limit of 2, A and B fill it, so enabling a new input ("") is refused. B, already
        ' counted, may be enabled. Disabling B frees one place.
        Dim lista As New cConfCanali With {.MaxIngressi = 2}
        lista.Inserisci(Ingresso("A")) : lista.Inserisci(Ingresso("B"))
        Assert.False(lista.PuoAbilitare(""))
        Assert.True(lista.PuoAbilitare("B"))
        CType(lista.Tipi("B"), cIngresso).Abilitato = False
        Assert.True(lista.PuoAbilitare(""))
    End Sub

End Class
