Imports System.Windows.Forms
Imports ConfigurazioneCanali
Imports GestioneUtenti
Imports ModuloAllarmi
Imports Xunit

''' <summary>
''' Each test gets a fresh Db and alarm manager. The constructor raises an HI alarm on T1 (delay 0,
''' reading 60 over setpoint 50), so every form starts with one active alarm and one queued action.
''' </summary>
Public Class FinestreTests
    Implements IDisposable

    Private ReadOnly mDb As New Db
    Private ReadOnly mGest As New cGestioneAllarmi

    Public Sub New()
        mDb.Ingresso("T1", cIngresso.TIPO_INGRESSO.ANALOGICO, cIngresso.TIPO_ALLARME.HI, 50, 0, 0, cIngresso.TIPO_ATTIVITA.ALLARME)
        mGest.ConnectionString = mDb.Conf
        Assert.True(mGest.CaricaDati(), mGest.ExMessage)
        ' The return value is not checked here. The control pass that follows is asserted instead.
        mGest.AggiornaValoreIngresso("T1", 60, 0, "", Now)
        Assert.True(mGest.ControlIngAll(), mGest.ExMessage)
    End Sub

    ''' <summary>
    ''' Find with True also searches nested containers. Index 0 throws if no control has that name,
    ''' which fails the test.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(ByVal f As Form, ByVal nome As String) As T
        Return CType(f.Controls.Find(nome, True)(0), T)
    End Function

    <Fact>
    Public Sub AllarmiAttivi_MostraEAccetta()
        Using f As New fAllarmiAttivi With {.ConnectionString = mDb.Conf, .GestioneAllarmi = mGest, .Utente = New cUtente With {.ID = 0}}
            f.Show()
            Dim g As DataGridView = Ctl(Of DataGridView)(f, "dgwAttivi")
            Assert.Equal(1, g.Rows.Count)
            ' Column 2 of the grid is expected to hold the input ID.
            Assert.Equal("T1", g.Rows(0).Cells(2).Value)
            g.Rows(0).Selected = True
            ' The acceptance is checked in the database after the form is disposed, through
            ' AA_DataOraAcc.
            Ctl(Of Button)(f, "bAccetta").PerformClick()
        End Using
        Assert.False(IsDBNull(mDb.Esegui(mDb.Conf, "SELECT AA_DataOraAcc FROM AllarmiAttivi").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub StoricoAllarmi_FiltraPerTipo()
        ' Brings T1 back under the setpoint and accepts it, so the alarm moves to history before
        ' the form loads.
        mGest.AggiornaValoreIngresso("T1", 40, 0, "", Now)
        mGest.ControlIngAll()
        Assert.True(mGest.AccettaAllarme("T1", Now, "H", mGest.Tipi("T1").IDAll(0), New cUtente With {.ID = 0}, ""))
        Using f As New fStoricoAllarmi With {.ConnectionString = mDb.Conf}
            f.Show()
            Dim g As DataGridView = Ctl(Of DataGridView)(f, "dgwStorico")
            Assert.Equal(1, g.Rows.Count)
            Dim ts As ToolStrip = Ctl(Of ToolStrip)(f, "ToolStrip1")
            ' The filter's codes (H, HH, L, LL, C) are the ones the alarm was written with.
            CType(ts.Items("cbAll"), ToolStripComboBox).SelectedIndex = 1
            CType(ts.Items("ApriToolStripButton1"), ToolStripButton).PerformClick()
            ' Filter index 1 keeps the HI alarm, while index 3 below hides it.
            Assert.Equal(1, g.Rows.Count)
            CType(ts.Items("cbAll"), ToolStripComboBox).SelectedIndex = 3
            CType(ts.Items("ApriToolStripButton1"), ToolStripButton).PerformClick()
            Assert.Equal(0, g.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Azioni_MostraEdElimina()
        ' Takes the start action queued by the constructor and stores it due in ten minutes, so
        ' the Azioni table holds exactly one row.
        Assert.True(mGest.InsertAzione(mGest.CodaAzioni.Dequeue, Now.AddMinutes(10)), mGest.ExMessage)
        Using f As New fAzioni(mDb.Conf, mGest, True)
            f.Show()
            Assert.True(f.CaricaDati())
            Dim g As DataGridView = Ctl(Of DataGridView)(f, "dgwAzioni")
            Assert.Equal(1, g.Rows.Count)
            g.Rows(0).Selected = True
            ' Deleting the selected row must empty both the grid and the Azioni table.
            Ctl(Of Button)(f, "bElimina").PerformClick()
            Assert.Equal(0, g.Rows.Count)
        End Using
        Assert.Equal(0, mDb.Esegui(mDb.Conf, "SELECT * FROM Azioni").Rows.Count)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mDb.Dispose()
    End Sub
End Class
