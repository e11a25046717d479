Imports ConfigurazioneCanali
Imports ModuloAllarmi

''' <summary>
''' Visualizza > Riepilogo: every enabled input the user may see (all of them with groups off)
''' with its value, unit, state and alarm, refreshed every second from Ingressi and Allarmi. A
''' row's menu raises the Apri* events the main window serves.
''' </summary>
Public Class fRiepilogo
    Implements ClassiBase.ILanguage

    ''' <summary>
    ''' Each Apri* event is raised from the row menu with the ID in column 0 of the selected row;
    ''' the handler decides what to open.
    ''' </summary>
    Public Event ApriAllarmi(ByVal ID As String)
    Public Event ApriImmagine(ByVal ID As String)
    Public Event ApriRealTime(ByVal ID As String)
    Public Event ApriStorico(ByVal ID As String)
    Public Event ApriProcedura(ByVal ID As String)
    Public Event ApriVarie(ByVal ID As String)
    Public Event ApriWebCam1(ByVal ID As String)
    Public Event ApriWebCam2(ByVal ID As String)
    Public Event ApriDeviceWindow(ByVal ID As String)

    Private mIngressi As cListaIngressi
    Private mAllarmi As cGestioneAllarmi
    ''' <summary>
    ''' AbilitaGruppi and Utente are read only by Configura, so setting them afterwards changes
    ''' nothing until Configura runs again.
    ''' </summary>
    Private mAbilitaGruppi As Boolean
    Private mUtente As GestioneUtenti.cUtente

    ''' <summary>
    ''' Default status texts written by Aggiorna; UpdateLanguage may replace them, and the new text
    ''' shows from the next Aggiorna onward.
    ''' </summary>
    Private mOk As String = "OK"
    Private mNonValido As String = "Non valido"
    Private mErrCom As String = "Errore comunicazione"
    Private mInAllarme As String = "ALLARME"

    Public Property Ingressi() As cListaIngressi
        Get
            Return mIngressi
        End Get
        Set(ByVal value As cListaIngressi)
            mIngressi = value
        End Set
    End Property
    Public Property Allarmi() As cGestioneAllarmi
        Get
            Return mAllarmi
        End Get
        Set(ByVal value As cGestioneAllarmi)
            mAllarmi = value
        End Set
    End Property
    Public Property AbilitaGruppi() As Boolean
        Get
            Return mAbilitaGruppi
        End Get
        Set(ByVal value As Boolean)
            mAbilitaGruppi = value
        End Set
    End Property
    Public Property Utente() As GestioneUtenti.cUtente
        Get
            Return mUtente
        End Get
        Set(ByVal value As GestioneUtenti.cUtente)
            mUtente = value
        End Set
    End Property

    ''' <summary>
    ''' Builds one row per input shown, then starts the refresh.
    ''' </summary>
    Public Sub Configura()
        ' Clearing first lets Configura run again without duplicating rows. Ingressi must be set
        ' before this call.
        dgwRiepilogo.Rows.Clear()
        For Each ing As cMainIngresso In mIngressi.Tipi.Values
            If Not ing.Abilitato Then Continue For
            ' The group filter applies only when AbilitaGruppi is on and a user is set; with
            ' Utente left as Nothing every enabled input is shown.
            If mAbilitaGruppi AndAlso mUtente IsNot Nothing AndAlso Not mUtente.AppartieneForza(ing.Gruppi) Then Continue For
            ' Column 0 holds the ID, which Aggiorna and the menu use as the key into Ingressi.
            ' Columns 2, 4 and 5 start empty for Aggiorna to fill.
            dgwRiepilogo.Rows.Add(ing.ID, ing.Descrizione, "", ing.UM, "", "")
        Next
        ' Filling the rows at once avoids showing blank values until the first timer tick.
        Aggiorna()
        tAggiorna.Enabled = True
    End Sub

    Private Sub Aggiorna()
        For Each r As DataGridViewRow In dgwRiepilogo.Rows
            Dim ing As cMainIngresso = mIngressi.Tipi(r.Cells(0).Value)
            ' With no alarm manager set, no row is ever marked as in alarm.
            Dim allarme As Boolean = mAllarmi IsNot Nothing AndAlso mAllarmi.IsAllarm(ing.ID)
            ' An invalid input is checked before a communication error, so an input that is both
            ' shows only the invalid state. On a communication error the value cell is not cleared
            ' and keeps the last value shown.
            If Not ing.Valido Then
                r.Cells(2).Value = ""
                r.Cells(4).Value = mNonValido
            ElseIf ing.ComResult <> 0 Then
                r.Cells(4).Value = mErrCom
            Else
                If ing.TipoIngresso = cIngresso.TIPO_INGRESSO.DIGITALE Then
                    r.Cells(2).Value = ing.ListaEtichette.Etichetta(ing.DigitalValue)
                Else
                    ' The decimals count builds the format string. For example, Decimali = 2 gives
                    ' "F2", and 3.14159 is shown as "3.14".
                    r.Cells(2).Value = ing.AnalogValue.ToString("F" & ing.Decimali)
                End If
                r.Cells(4).Value = mOk
            End If
            r.Cells(5).Value = If(allarme, mInAllarme, "")
            ' An alarm turns the row red whatever its state. Otherwise the row is white only when
            ' the input is valid and ComResult is 0, and light gray in every other case.
            r.DefaultCellStyle.BackColor = If(allarme, Color.Red, If(ing.Valido AndAlso ing.ComResult = 0, Color.White, Color.LightGray))
        Next
    End Sub

    Private Sub tAggiorna_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tAggiorna.Tick
        Aggiorna()
    End Sub

    Private Sub fRiepilogo_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Stopping the timer keeps Aggiorna from running once the form is closed.
        tAggiorna.Enabled = False
    End Sub

    ''' <summary>
    ''' A right click selects the row under the mouse before its menu opens.
    ''' </summary>
    Private Sub dgwRiepilogo_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgwRiepilogo.CellMouseDown
        ' RowIndex is -1 on the header row, so a right click there selects nothing.
        If e.Button = MouseButtons.Right AndAlso e.RowIndex >= 0 Then dgwRiepilogo.Rows(e.RowIndex).Selected = True
    End Sub

    Private Sub cmsIngresso_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles cmsIngresso.ItemClicked
        If dgwRiepilogo.SelectedRows.Count = 0 Then Exit Sub
        Dim ID As String = dgwRiepilogo.SelectedRows(0).Cells(0).Value.ToString
        ' Items are matched by their Name, so renaming a menu item breaks its entry here. A name
        ' not listed raises no event.
        Select Case e.ClickedItem.Name
            Case "tsmImmagine" : RaiseEvent ApriImmagine(ID)
            Case "tsmProcedura" : RaiseEvent ApriProcedura(ID)
            Case "tsmVarie" : RaiseEvent ApriVarie(ID)
            Case "tsmWebCam1" : RaiseEvent ApriWebCam1(ID)
            Case "tsmWebCam2" : RaiseEvent ApriWebCam2(ID)
            Case "tsmRealTime" : RaiseEvent ApriRealTime(ID)
            Case "tsmStorico" : RaiseEvent ApriStorico(ID)
            Case "tsmDispositivo" : RaiseEvent ApriDeviceWindow(ID)
            Case "tsmAllarmi" : RaiseEvent ApriAllarmi(ID)
        End Select
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        ' When the section is not found, the titles and status texts stay as they are. Columns and
        ' menu items are looked up by their Name.
        If Lang.SetSection("fRiepilogo") Then
            Text = Lang.CercaVoce("Title", Text)
            For Each col As DataGridViewColumn In dgwRiepilogo.Columns
                col.HeaderText = Lang.CercaVoce(col.Name, col.HeaderText)
            Next
            For Each it As ToolStripItem In cmsIngresso.Items
                it.Text = Lang.CercaVoce(it.Name, it.Text)
            Next
            mOk = Lang.CercaVoce("Ok", mOk)
            mNonValido = Lang.CercaVoce("NonValido", mNonValido)
            mErrCom = Lang.CercaVoce("ErrCom", mErrCom)
            mInAllarme = Lang.CercaVoce("InAllarme", mInAllarme)
        End If
    End Sub

End Class
