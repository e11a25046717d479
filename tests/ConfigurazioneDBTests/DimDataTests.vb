Imports ConfigurazioneDB
Imports Xunit

Public Class DimDataTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets its own StandIn,
    ''' which is released in Dispose.
    ''' </summary>
    Private ReadOnly mSrv As New StandIn

    ''' <summary>
    ''' Maps each lvDb item's text (the database name) to its second column, which holds a size or
    ''' "Non trovato". Duplicate names would make ToDictionary throw.
    ''' </summary>
    Private Function Righe(ByVal f As fDimData) As Dictionary(Of String, String)
        Dim lv As ListView = CType(f.Controls("lvDb"), ListView)
        Return lv.Items.Cast(Of ListViewItem).ToDictionary(Function(x) x.Text, Function(x) x.SubItems(1).Text)
    End Function

    <Fact>
    Public Sub CaricaDati_SenzaDatabaseOffreLInstallazione()
        ' With no database present, the install button is enabled. Clicking it must create both
        ' databases, show their sizes in KB, and disable both the install and archive buttons.
        Using f As New fDimData(False)
            f.ConnectionString = mSrv.ConnStr("CEAMTF")
            Assert.True(f.CaricaDati())
            Assert.Equal("Non trovato", Righe(f)("CEAMTF"))
            Assert.True(f.Controls("bInstalla").Enabled)
            f.Show()
            CType(f.Controls("bInstalla"), Button).PerformClick()
            Assert.True(f.Modificato)
            Dim r = Righe(f)
            Assert.EndsWith("KB", r("CEAMTF"))
            Assert.EndsWith("KB", r("CEAMTF_CONFIG"))
            Assert.False(f.Controls("bInstalla").Enabled)
            Assert.False(f.Controls("bArchivia").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CaricaDati_ElencaGliArchivi()
        Dim i As New cInstallDB
        i.ConnectionString = mSrv.ConnStr("CEAMTF")
        Assert.True(i.InstallaDatabase(), i.ExMessage)
        Dim nome As String = i.CreaArchivio()
        ' After an install and one archive, three rows are expected: CEAMTF, CEAMTF_CONFIG and the
        ' new archive. The archive button is enabled.
        Using f As New fDimData(True)
            f.ConnectionString = mSrv.ConnStr("CEAMTF")
            Assert.True(f.CaricaDati())
            Assert.Equal(3, Righe(f).Count)
            Assert.EndsWith("KB", Righe(f)(nome))
            Assert.True(f.Controls("bArchivia").Enabled)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mSrv.Dispose()
    End Sub
End Class
