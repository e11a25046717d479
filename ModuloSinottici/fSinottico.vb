Imports ConfigurazioneCanali
Imports ModuloAllarmi

''' <summary>
''' Shows a synoptic page: the background image with the live value and alarm state of each
''' placed input (refreshed every second from Ingressi and Allarmi), links to other pages and
''' output commands. An input's menu raises the Apri* events the main window serves.
''' </summary>
Public Class fSinottico
    Implements ClassiBase.ILanguage

    ''' <summary>
    ''' Each of the nine Apri events carries the ID of the input whose label opened cmsIngresso, as
    ''' read by IngressoMenu.
    ''' </summary>
    Public Event ApriImmagine(ByVal ID As String)
    Public Event ApriProcedura(ByVal ID As String)
    Public Event ApriVarie(ByVal ID As String)
    Public Event ApriWebCam1(ByVal ID As String)
    Public Event ApriWebCam2(ByVal ID As String)
    Public Event ApriRealTime(ByVal ID As String)
    Public Event ApriStorico(ByVal ID As String)
    Public Event ApriDispositivo(ByVal ID As String)
    Public Event ApriAllarmi(ByVal ID As String)
    ''' <summary>
    ''' Chiudi asks to close this page once SynID is open (a plain click); Ctrl+click keeps it.
    ''' </summary>
    Public Event ApriSinottico(ByVal sender As Object, ByVal Chiudi As Boolean, ByVal SynID As String)
    ''' <summary>
    ''' Raised only after the user confirms in Comando_Click.
    ''' </summary>
    Public Event EseguiAzione(ByVal sender As Object, ByVal Az As cEventoAzione)

    ''' <summary>
    ''' Setting Sinottico changes nothing on screen until CaricaSinottico is called again.
    ''' </summary>
    Private mSinottico As New cSinottico
    Private mUtente As GestioneUtenti.cUtente
    Private mAbilitaGruppi As Boolean
    Private mPath As String = ""
    ''' <summary>
    ''' Ingressi and Uscite may stay Nothing; CaricaSinottico then skips every input or command
    ''' element.
    ''' </summary>
    Private mIngressi As cListaIngressi
    Private mUscite As cConfUscite
    Private mSinottici As cListaSinottici
    Private mAllarmi As cGestioneAllarmi
    Private mExportDir As String = ""
    ''' <summary>
    ''' The input labels on the page, keyed by input ID.
    ''' </summary>
    Private mEtichette As New Dictionary(Of String, Label)

    ''' <summary>
    ''' Shown after the input ID when there is no valid reading; UpdateLanguage may translate it.
    ''' </summary>
    Private mNonValido As String = "---"
    Private mConferma As String = "Eseguire il comando?"
    Private mMsgBoxTitle As String = "Messaggio"
    Private mErrImmagine As String = "Immagine non trovata: "

    Public Property Sinottico() As cSinottico
        Get
            Return mSinottico
        End Get
        Set(ByVal value As cSinottico)
            mSinottico = value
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
    ''' With groups on, only the inputs and outputs of the user's groups are shown.
    ''' </summary>
    Public Property AbilitaGruppi() As Boolean
        Get
            Return mAbilitaGruppi
        End Get
        Set(ByVal value As Boolean)
            mAbilitaGruppi = value
        End Set
    End Property
    ''' <summary>
    ''' Folder of the background images.
    ''' </summary>
    Public Property Path() As String
        Get
            Return mPath
        End Get
        Set(ByVal value As String)
            mPath = value
        End Set
    End Property
    Public Property Ingressi() As cListaIngressi
        Get
            Return mIngressi
        End Get
        Set(ByVal value As cListaIngressi)
            mIngressi = value
        End Set
    End Property
    Public Property Uscite() As cConfUscite
        Get
            Return mUscite
        End Get
        Set(ByVal value As cConfUscite)
            mUscite = value
        End Set
    End Property
    Public Property Sinottici() As cListaSinottici
        Get
            Return mSinottici
        End Get
        Set(ByVal value As cListaSinottici)
            mSinottici = value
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
    ''' <summary>
    ''' Folder first offered when the page is exported as an image.
    ''' </summary>
    Public Property ExportDir() As String
        Get
            Return mExportDir
        End Get
        Set(ByVal value As String)
            mExportDir = value
        End Set
    End Property

    ''' <summary>
    ''' The checks are in order: with groups off, every element is visible whatever the user. With
    ''' groups on but no user, every element is also visible. Only with both set does
    ''' AppartieneForza decide.
    ''' </summary>
    Private Function Visibile(ByVal iGruppi As SortedList) As Boolean
        Return Not mAbilitaGruppi OrElse mUtente Is Nothing OrElse mUtente.AppartieneForza(iGruppi)
    End Function

    ''' <summary>
    ''' Builds the page from Sinottico: the image, then one control per element the user may see.
    ''' </summary>
    Public Sub CaricaSinottico()
        Text = mSinottico.Descrizione
        ' Old controls and labels are cleared first, so calling this again rebuilds the page with
        ' no leftovers from a previous one.
        pbSfondo.Controls.Clear()
        mEtichette.Clear()
        If mSinottico.Immagine <> "" Then
            Dim nome As String = IO.Path.Combine(mPath, mSinottico.Immagine)
            Try
                ' ReadAllBytes reads the file and closes it, and the image is built from memory,
                ' so the file is not held open while the page is shown.
                pbSfondo.Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(nome)))
            Catch ex As Exception
                ' A missing or unreadable image only warns; the elements are still placed on an
                ' empty background.
                MsgBox(mErrImmagine & nome, MsgBoxStyle.Exclamation, mMsgBoxTitle)
            End Try
        End If
        For Each el As cElementoSinottico In mSinottico.Elementi
            Dim c As Control = Nothing
            Select Case el.Tipo
                Case cElementoSinottico.TIPO_ELEMENTO.INGRESSO
                    ' An element whose input no longer exists in Ingressi is skipped without
                    ' notice.
                    If mIngressi Is Nothing OrElse Not mIngressi.Tipi.Contains(el.ID) Then Continue For
                    Dim ing As cMainIngresso = mIngressi.Tipi(el.ID)
                    If Not ing.Abilitato OrElse Not Visibile(ing.Gruppi) Then Continue For
                    ' Mono sizes a bordered label's height without room for a GDI text line, and then draws none.
                    Dim l As New Label With {.AutoSize = True, .BorderStyle = BorderStyle.FixedSingle, .UseCompatibleTextRendering = True, .Tag = el.ID, .ContextMenuStrip = cmsIngresso}
                    tip.SetToolTip(l, ing.Descrizione)
                    ' The indexer is used rather than Add, so placing the same input twice does
                    ' not throw. The later label replaces the earlier one in the dictionary.
                    mEtichette(el.ID) = l
                    c = l
                Case cElementoSinottico.TIPO_ELEMENTO.SINOTTICO
                    ' Both the text and the Tag are the target page's description, which
                    ' Link_Click passes on as SynID.
                    Dim l As New LinkLabel With {.AutoSize = True, .Text = el.ID, .Tag = el.ID, .BackColor = Color.Transparent}
                    AddHandler l.LinkClicked, AddressOf Link_Click
                    c = l
                Case cElementoSinottico.TIPO_ELEMENTO.COMANDO
                    If mUscite Is Nothing OrElse Not mUscite.Tipi.Contains(el.ID) Then Continue For
                    Dim usc As cUscita = mUscite.Tipi(el.ID)
                    If Not usc.Abilitato OrElse Not Visibile(usc.Gruppi) Then Continue For
                    ' Tag holds the whole element, so Comando_Click can read both the output ID
                    ' and the action.
                    Dim b As New Button With {.AutoSize = True, .Text = StringaTipoAttività(el.Azione) & " " & usc.Descrizione, .Tag = el}
                    AddHandler b.Click, AddressOf Comando_Click
                    c = b
            End Select
            ' These are the pixel coordinates the editor recorded from a click on its picture box.
            c.Location = New Point(el.X, el.Y)
            pbSfondo.Controls.Add(c)
        Next
        ' One refresh runs now, so values appear before the timer's first tick.
        Aggiorna()
        tAggiorna.Enabled = True
    End Sub

    ''' <summary>
    ''' Value and unit of each input; red in alarm, grey without a valid reading.
    ''' </summary>
    Private Sub Aggiorna()
        For Each kv As KeyValuePair(Of String, Label) In mEtichette
            ' The input is looked up again on every refresh, so the label follows the current
            ' state of the shared Ingressi objects.
            Dim ing As cMainIngresso = mIngressi.Tipi(kv.Key)
            ' A reading counts as invalid if either the Valido flag is off or ComResult is
            ' nonzero. The alarm check is skipped for such readings, so a grey label is never
            ' turned red.
            If Not ing.Valido OrElse ing.ComResult <> 0 Then
                kv.Value.Text = ing.ID & ": " & mNonValido
                kv.Value.BackColor = Color.LightGray
            Else
                If ing.TipoIngresso = cIngresso.TIPO_INGRESSO.DIGITALE Then
                    kv.Value.Text = ing.ID & ": " & ing.ListaEtichette.Etichetta(ing.DigitalValue)
                Else
                    ' With ID "T1", Decimali 2, AnalogValue 3.14159 and UM "V", the text is "T1:
                    ' 3.14 V". The decimal separator follows the current culture.
                    kv.Value.Text = ing.ID & ": " & ing.AnalogValue.ToString("F" & ing.Decimali) & " " & ing.UM
                End If
                ' With no Allarmi set, every valid input shows green.
                kv.Value.BackColor = If(mAllarmi IsNot Nothing AndAlso mAllarmi.IsAllarm(ing.ID), Color.Red, Color.LightGreen)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The timer only starts once CaricaSinottico has built the labels.
    ''' </summary>
    Private Sub tAggiorna_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tAggiorna.Tick
        Aggiorna()
    End Sub

    Private Sub Link_Click(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
        ' ModifierKeys is read while the click is handled. If Ctrl is held, Chiudi is False.
        RaiseEvent ApriSinottico(Me, (ModifierKeys And Keys.Control) = 0, CType(sender, Control).Tag.ToString)
    End Sub

    Private Sub Comando_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim el As cElementoSinottico = CType(sender, Control).Tag
        ' Anything but Yes cancels, and no event is raised.
        If MsgBox(mConferma, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, mMsgBoxTitle) <> MsgBoxResult.Yes Then Exit Sub
        Dim Az As New cEventoAzione
        Az.IDUscita = el.ID
        Az.Azione = el.Azione
        ' The time recorded is when the user confirmed, after the dialog closed.
        Az.Tempo = Now
        RaiseEvent EseguiAzione(Me, Az)
    End Sub

    ''' <summary>
    ''' The input whose label opened the menu.
    ''' </summary>
    Private Function IngressoMenu() As String
        ' SourceControl is the label that was right-clicked; CaricaSinottico stored its input ID
        ' in Tag.
        Return cmsIngresso.SourceControl.Tag.ToString
    End Function

    Private Sub cmsIngresso_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles cmsIngresso.ItemClicked
        Dim ID As String = IngressoMenu()
        ' Items are matched by Name, so a renamed item raises nothing. Export is not in this list;
        ' tsmEsporta_Click handles it.
        Select Case e.ClickedItem.Name
            Case "tsmImmagine" : RaiseEvent ApriImmagine(ID)
            Case "tsmProcedura" : RaiseEvent ApriProcedura(ID)
            Case "tsmVarie" : RaiseEvent ApriVarie(ID)
            Case "tsmWebCam1" : RaiseEvent ApriWebCam1(ID)
            Case "tsmWebCam2" : RaiseEvent ApriWebCam2(ID)
            Case "tsmRealTime" : RaiseEvent ApriRealTime(ID)
            Case "tsmStorico" : RaiseEvent ApriStorico(ID)
            Case "tsmDispositivo" : RaiseEvent ApriDispositivo(ID)
            Case "tsmAllarmi" : RaiseEvent ApriAllarmi(ID)
        End Select
    End Sub

    Private Sub tsmEsporta_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmEsporta.Click
        ' The suggested file name is the page description followed by .png.
        Using dlg As New SaveFileDialog With {.InitialDirectory = mExportDir, .Filter = "PNG|*.png", .FileName = mSinottico.Descrizione & ".png"}
            If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
            ' The bitmap takes the picture box's current size, so the export is what is on screen
            ' at that size.
            Using bmp As New Bitmap(pbSfondo.Width, pbSfondo.Height)
                pbSfondo.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                bmp.Save(dlg.FileName, Imaging.ImageFormat.Png)
            End Using
        End Using
    End Sub

    Private Sub fSinottico_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Stops the timer so Aggiorna no longer runs once the page is closed.
        tAggiorna.Enabled = False
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        If Lang.SetSection("fSinottico") Then
            ' Each menu item is looked up by its Name; an item with no entry keeps its current
            ' text.
            For Each it As ToolStripItem In cmsIngresso.Items
                it.Text = Lang.CercaVoce(it.Name, it.Text)
            Next
            tsmEsporta.Text = Lang.CercaVoce(tsmEsporta.Name, tsmEsporta.Text)
            mNonValido = Lang.CercaVoce("NonValido", mNonValido)
            mConferma = Lang.CercaVoce("Conferma", mConferma)
            mErrImmagine = Lang.CercaVoce("ErrImmagine", mErrImmagine)
        End If
        ' The title comes from the shared Generali section, whether or not this form's own section
        ' was found.
        If Lang.SetSection("Generali") Then mMsgBoxTitle = Lang.CercaVoce("MsgBoxTitle", mMsgBoxTitle)
    End Sub

End Class
