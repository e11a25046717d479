''' <summary>
''' A synoptic panel of the dashboard (MainView opens it as "~\Syn.ascx"): the synoptic's background
''' image with the current value of each input placed on it, and links that open the synoptics it
''' names through MasterMain.Syn_ApriSin.
''' </summary>
Partial Public Class Syn
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Holds the background and every element placed on the synoptic. Configura empties it and
    ''' fills it again each time it runs.
    ''' </summary>
    Protected WithEvents pSyn As Global.System.Web.UI.WebControls.Panel

    Private mMyMaster As MasterMain
    Private mSinottico As String = ""

    ''' <summary>
    ''' Personalizable lets the web-part framework store the synoptic name for each user, so the
    ''' panel reopens on the same synoptic.
    ''' </summary>
    <Personalizable()> _
    Public Property Sinottico() As String
        Get
            Return mSinottico
        End Get
        Set(ByVal value As String)
            mSinottico = value
        End Set
    End Property

    ''' <summary>
    ''' Configura runs on every load, postbacks included, so the LinkButtons and their Click
    ''' handlers exist again before ASP.NET raises the postback event.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Configura()
    End Sub

    Public Sub Configura()
        mMyMaster = CType(Page.Master, MasterMain)
        Dim Lista As New Modulo_Sinottici.cListaSinottici
        Lista.ConnectionString = mMyMaster.MyGlobal.gConnStrConf
        Lista.CaricaDati()
        ' Clearing first keeps a second call from adding every element twice.
        pSyn.Controls.Clear()
        ' A name missing from the configuration leaves the panel empty rather than failing.
        If Not Lista.Tipi.Contains(mSinottico) Then Exit Sub
        Dim S As Modulo_Sinottici.cSinottico = CType(Lista.Tipi(mSinottico), Modulo_Sinottici.cSinottico)
        Dim Ingressi As New ConfigurazioneCanali.cListaIngressi
        Ingressi.ConnectionString = mMyMaster.MyGlobal.gConnStrConf
        Ingressi.CaricaDati()
        Ingressi.CaricaActValues()
        ' Relative positioning makes the absolute left/top of each element count from the panel's
        ' corner.
        pSyn.Style("position") = "relative"
        If S.Immagine <> "" Then
            pSyn.Style("background-image") = "url('" & ResolveUrl("~/Handlers/ImageHandler.ashx?Type=Image&Image=" & HttpUtility.UrlEncode(S.Immagine)) & "')"
        End If
        ' n counts every element, including skipped ones, so each control's ID depends only on the
        ' element's position in S.Elementi and stays stable across postbacks.
        Dim n As Integer = 0
        For Each el As Modulo_Sinottici.cElementoSinottico In S.Elementi
            Dim c As WebControl = Nothing
            Select Case el.Tipo
                Case Modulo_Sinottici.cElementoSinottico.TIPO_ELEMENTO.INGRESSO
                    If Ingressi.Tipi.Contains(el.ID) Then
                        Dim I As ConfigurazioneCanali.cMainIngresso = CType(Ingressi.Tipi(el.ID), ConfigurazioneCanali.cMainIngresso)
                        ' When group checks are off, every input is shown. Otherwise only inputs
                        ' whose groups include the current user are shown.
                        If Not mMyMaster.MyGlobal.gAbGruppi OrElse mMyMaster.MyGlobal.gUtente.AppartieneForza(I.Gruppi) Then
                            ' Text chosen by state: a disabled input shows "Disab.", an invalid
                            ' one shows nothing, a negative ComResult shows "Err", an input with
                            ' labels shows the label for its value, and any other input shows the
                            ' value and unit. For example, 12.5 with unit "bar" gives "12.5 bar".
                            Dim Valore As String = "Disab."
                            If I.Abilitato Then
                                If Not I.Valido Then
                                    Valore = ""
                                ElseIf I.ComResult < 0 Then
                                    Valore = "Err"
                                ElseIf I.ListaEtichette.Tipi.Count > 0 Then
                                    Valore = I.ListaEtichette.Etichetta(I.AnalogValue)
                                Else
                                    Valore = I.AnalogValue.ToString() & " " & I.UM
                                End If
                            End If
                            c = New Label With {.Text = HttpUtility.HtmlEncode(I.Descrizione & ": " & Valore), .ToolTip = I.ID}
                            ' Green only when the input is enabled and its communication result is
                            ' OK. Any other state gives red.
                            c.BackColor = If(I.Abilitato AndAlso I.ComResult = ClassiBase.enumComResult.OK, System.Drawing.Color.FromName("#7ccd70"), System.Drawing.Color.FromName("#ff5655"))
                        End If
                    End If
                Case Modulo_Sinottici.cElementoSinottico.TIPO_ELEMENTO.SINOTTICO
                    ' The visible text is HTML-encoded. CommandArgument keeps the raw ID so the
                    ' click handler gets the exact synoptic name.
                    Dim lb As New LinkButton With {.Text = HttpUtility.HtmlEncode(el.ID), .CommandArgument = el.ID, .CausesValidation = False}
                    AddHandler lb.Click, AddressOf Link_Click
                    c = lb
            End Select
            If c IsNot Nothing Then
                c.ID = "el" & n
                c.Style("position") = "absolute"
                c.Style("left") = el.X & "px"
                c.Style("top") = el.Y & "px"
                pSyn.Controls.Add(c)
            End If
            n += 1
        Next
    End Sub

    Private Sub Link_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' mMyMaster was set by Configura during this request's Load, which runs before the click
        ' event.
        mMyMaster.Syn_ApriSin(Me, True, CType(sender, LinkButton).CommandArgument)
    End Sub
End Class
