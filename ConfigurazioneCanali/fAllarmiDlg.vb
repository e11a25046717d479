Imports ClassiBase

''' <summary>
''' Shows the alarms configured on one input (opened from the summary window): for each slot in
''' use its type, set point, delay, criticality and actions. Criticality names are read from
''' ConnectionString when Ingresso is set.
''' </summary>
Public Class fAllarmiDlg
    Implements ILanguage

    Private mConnStr As String
    Private mIngresso As cIngresso
    Private mTitolo As String = "Allarmi ingresso "

    Public Property ConnectionString() As String
        Get
            Return mConnStr
        End Get
        Set(ByVal value As String)
            mConnStr = value
        End Set
    End Property

    Public Property Ingresso() As cIngresso
        Get
            Return mIngresso
        End Get
        Set(ByVal value As cIngresso)
            mIngresso = value
            Riempi()
        End Set
    End Property

    ''' <summary>
    ''' Digital inputs use slots 1 and 2; slot 5, the communication alarm, is always listed.
    ''' </summary>
    Private Sub Riempi()
        Dim Crit As New cListaCriticita
        Crit.ConnectionString = mConnStr
        Crit.CaricaDati()
        Text = mTitolo & mIngresso.ID
        dgwAllarmi.Rows.Clear()
        For i As Integer = 0 To cIngresso.NUM_ALLARMI - 1
            If i < 4 AndAlso (mIngresso.Allarme(i) = cIngresso.TIPO_ALLARME.NONE Or (mIngresso.TipoIngresso = cIngresso.TIPO_INGRESSO.DIGITALE And i > 1)) Then Continue For
            Dim c As Criticita = Crit.GetByID(mIngresso.Criticita(i))
            dgwAllarmi.Rows.Add(i + 1, StringaTipoAllarme(mIngresso.Allarme(i)), If(i < 4, mIngresso.SetPoint(i).ToString, ""), mIngresso.Ritardo(i), _
                                If(c Is Nothing, mIngresso.Criticita(i).ToString, c.Nome), StringaTipoAttività(mIngresso.Attivita1(i)), mIngresso.Uscita1(i), _
                                StringaTipoAttività(mIngresso.Attivita2(i)), mIngresso.Uscita2(i))
        Next
    End Sub

    Private Sub bChiudi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bChiudi.Click
        Close()
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        If Lang.SetSection("fAllarmiDlg") Then
            mTitolo = Lang.CercaVoce("Titolo", mTitolo)
            bChiudi.Text = Lang.CercaVoce("bChiudi", bChiudi.Text)
            For Each col As DataGridViewColumn In dgwAllarmi.Columns
                col.HeaderText = Lang.CercaVoce(col.Name, col.HeaderText)
            Next
        End If
        If mIngresso IsNot Nothing Then Text = mTitolo & mIngresso.ID
    End Sub

End Class
