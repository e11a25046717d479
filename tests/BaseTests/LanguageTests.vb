Imports System.IO
Imports ClassiBase
Imports Xunit

Public Class LanguageTests
    ''' <summary>
    ''' Writes the XML to a temp file and asserts the load, so every lookup afterwards runs on
    ''' loaded data.
    ''' </summary>
    Private Function Carica(ByVal xml As String) As cLanguage
        Dim f As String = Path.GetTempFileName()
        File.WriteAllText(f, xml)
        Dim l As New cLanguage
        Assert.True(l.ReadLangFromXml(f), l.ExMessage)
        Return l
    End Function

    <Fact>
    Public Sub LooksUpTheSectionThenGeneraliThenTheDefault()
        Dim l As cLanguage = Carica("<root><language name=""English"" culture=""en-GB""/>" &
            "<Component name=""fLog""><e name=""Dal"" text=""From ""/></Component>" &
            "<Component name=""Generali""><e name=""MsgBoxCap"" text=""Warning""/></Component></root>")
        Assert.Equal("en-GB", l.Culture)
        Assert.True(l.SetSection("fLog"))
        ' Lookup order: the current section, then Generali, then the default passed in.
        Assert.Equal("From ", l.CercaVoce("Dal", "Dal "))
        Assert.Equal("Warning", l.CercaVoce("MsgBoxCap", "Attenzione"))
        Assert.Equal("Errore", l.CercaVoce("ErrCar", "Errore"))
        ' After a failed SetSection the fLog entry is no longer found, so Dal falls back to its
        ' default.
        Assert.False(l.SetSection("fManca"))
        Assert.Equal("Dal ", l.CercaVoce("Dal", "Dal "))
    End Sub

    <Fact>
    Public Sub EntryWithoutTextFailsTheLoad()
        Dim f As String = Path.GetTempFileName()
        ' The e element has no text attribute, which makes ReadLangFromXml return False with a
        ' message.
        File.WriteAllText(f, "<root><language name=""X"" culture=""it-IT""/><Component name=""a""><e name=""b""/></Component></root>")
        Dim l As New cLanguage
        Assert.False(l.ReadLangFromXml(f))
        Assert.NotEmpty(l.ExMessage)
    End Sub
End Class
