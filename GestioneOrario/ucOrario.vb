' A user control that edits a weekly on/off schedule as a grid of 7 day rows by 24 hour columns of
' checkbox cells. Orario stores a clone of the caller's cOrario. AggiornaGrid copies it into the
' grid, and PrendiValori copies the grid back, so grid edits reach mOrario only after
' PrendiValori. Before each bulk change or cell click, SalvaAnnulla snapshots the grid into
' mOrarioAnnulla, which bAnnulla restores once. UpdateLanguage relabels the controls and rebuilds
' the rows.
Imports ClassiBase

Public Class ucOrario
    Implements ILanguage

    Private mOrario As New cOrario
    Private mOrarioAnnulla As New cOrario
    ''' <summary>
    ''' Row header labels, indexed 0 to 6 in the same order as the grid rows and the first index of
    ''' GiornoOra; UpdateLanguage may overwrite them.
    ''' </summary>
    Private mGi() As String = {"Do", "Lu", "Ma", "Me", "Gi", "Ve", "Sa"}

    Public Property Orario() As cOrario
        Get
            ' The getter returns the internal object itself, so changes made through it act on the
            ' control's copy directly.
            Orario = mOrario
        End Get
        Set(ByVal value As cOrario)
            ' Cloning keeps the caller's object and the control's copy from changing each other.
            mOrario = value.Clone
        End Set
    End Property

    Private Sub ucOrario_Load( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
    ) Handles MyBase.Load
        Dim R As Integer

        dgwOrario.Rows.Clear()

        For R = 0 To 6
            ' Each row gets 24 False cells, one per hour, so the grid shows all off until
            ' AggiornaGrid runs.
            dgwOrario.Rows.Add( _
                New Object() {False, False, False, False, False, False, False, _
                              False, False, False, False, False, False, False, _
                              False, False, False, False, False, False, False, _
                              False, False, False})
            dgwOrario.Rows(R).HeaderCell.Value = mGi(R)
        Next
    End Sub

    Sub AggiornaGrid()
        Dim G, O As Integer

        For G = 0 To 6
            For O = 0 To 23
                ' Row G, column O mirrors GiornoOra(G, O); for example, row 1, column 9 shows
                ' GiornoOra(1, 9).
                dgwOrario.Rows(G).Cells(O).Value = mOrario.GiornoOra(G, O)
            Next
        Next
    End Sub

    Sub PrendiValori()
        Dim G, O As Integer

        For G = 0 To 6
            For O = 0 To 23
                mOrario.GiornoOra(G, O) = dgwOrario.Rows(G).Cells(O).Value
            Next
        Next
    End Sub

    Private Sub bAttivaTutto_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
    ) Handles bAttivaTutto.Click
        Dim G, O As Integer

        ' The snapshot is taken before the cells change, so undo brings back the state from before
        ' the click.
        SalvaAnnulla()

        For G = 0 To 6
            For O = 0 To 23
                dgwOrario.Rows(G).Cells(O).Value = True
            Next
        Next
    End Sub

    Private Sub bDisattivaTutto_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
    ) Handles bDisattivaTutto.Click
        Dim G, O As Integer

        SalvaAnnulla()

        For G = 0 To 6
            For O = 0 To 23
                dgwOrario.Rows(G).Cells(O).Value = False
            Next
        Next
    End Sub

    Private Sub bAttivaSel_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
    ) Handles bAttivaSel.Click
        Dim c As System.Windows.Forms.DataGridViewCell

        SalvaAnnulla()

        ' Only the selected cells change, and a selection may span several days and hours.
        For Each c In dgwOrario.SelectedCells()
            c.Value = True
        Next
    End Sub

    Private Sub bDisattivaSel_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
    ) Handles bDisattivaSel.Click
        Dim c As System.Windows.Forms.DataGridViewCell

        SalvaAnnulla()

        For Each c In dgwOrario.SelectedCells()
            c.Value = False
        Next
    End Sub

    Private Sub SalvaAnnulla()
        Dim G, O As Integer

        For G = 0 To 6
            For O = 0 To 23
                ' Only one undo level exists, because each call overwrites the previous snapshot.
                mOrarioAnnulla.GiornoOra(G, O) = dgwOrario.Rows(G).Cells(O).Value
            Next
        Next

        ' Undo stays available until CaricaAnnulla consumes the snapshot.
        bAnnulla.Enabled = True
    End Sub

    Private Sub CaricaAnnulla()
        Dim G, O As Integer

        For G = 0 To 6
            For O = 0 To 23
                dgwOrario.Rows(G).Cells(O).Value = mOrarioAnnulla.GiornoOra(G, O)
            Next
        Next

        bAnnulla.Enabled = False
    End Sub

    Private Sub bAnnulla_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
    ) Handles bAnnulla.Click
        CaricaAnnulla()
    End Sub

    Private Sub dgwOrario_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgwOrario.CellContentClick
        ' A click on a single checkbox also takes a snapshot, so undo can revert that click.
        SalvaAnnulla()
    End Sub

    Private Sub ucOrario_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        dgwOrario.ClearSelection()
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        Dim G As Integer

        If Lang.SetSection("ucOrario") Then
            For G = 0 To 6
                ' Keys Giorno1 to Giorno7 map to indices 0 to 6, and the current label serves as
                ' the fallback.
                mGi(G) = Lang.CercaVoce("Giorno" & (G + 1), mGi(G))
            Next

            GroupBox1.Text = Lang.CercaVoce("GroupBox1", GroupBox1.Text)
            bAttivaTutto.Text = Lang.CercaVoce("bAttivaTutto", bAttivaTutto.Text)
            bDisattivaTutto.Text = Lang.CercaVoce("bDisattivaTutto", bDisattivaTutto.Text)
            bAttivaSel.Text = Lang.CercaVoce("bAttivaSel", bAttivaSel.Text)
            bDisattivaSel.Text = Lang.CercaVoce("bDisattivaSel", bDisattivaSel.Text)
        End If

        If Lang.SetSection("Generali") Then
            bAnnulla.Text = Lang.CercaVoce("bAnnulla", bAnnulla.Text)
        End If

        ' Rebuilding the rows applies the translated headers but sets every cell back to False.
        ' Call AggiornaGrid afterwards to show mOrario again.
        dgwOrario.Rows.Clear()

        For G = 0 To 6
            dgwOrario.Rows.Add( _
                New Object() {False, False, False, False, False, False, False, _
                              False, False, False, False, False, False, False, _
                              False, False, False, False, False, False, False, _
                              False, False, False})
            dgwOrario.Rows(G).HeaderCell.Value = mGi(G)
        Next
    End Sub
End Class
