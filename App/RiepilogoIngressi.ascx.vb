' Shows one digital display control for each input the current user may see, in a near-square grid
' table, and fills each one with that input's state colour, value, unit, image, procedure and
' webcam modes. On each Load the control gets the master page, applies the stored width and height
' to the table, and calls Configura. Configura loads the configuration, counts the visible inputs,
' builds the grid, then loads actual values and fills the controls in a second pass. Both passes
' use the same visibility test, so the running Count matches the controls created. The master's
' timer tick refreshes the update panel.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports WebClasses
Imports ClassiBase
Imports ConfigurazioneCanali

Partial Public Class RiepilogoIngressi
    Inherits UserControl
    Implements ILanguage
    Implements System.Web.UI.WebControls.WebParts.IWebPart


    ''' <summary>
    ''' Configura sets its connection string and reloads its data on every call, so the grid always
    ''' reflects the current configuration.
    ''' </summary>
    Private mIngressi As New cListaIngressi
    Private mRows As Integer
    Private mColumns As Integer
    Private mFirstTime As Boolean = True
    ''' <summary>
    ''' Sized in Configura to the number of visible inputs, filled in grid order and then indexed by
    ''' Count during the second pass.
    ''' </summary>
    Private mDigitalControl() As MyASP.MyControl.DigitalCtl
    Private NumCanali As Integer = 0
    Private WithEvents mMyMaster As MasterMain

    Private mHeight As System.Web.UI.WebControls.Unit
    Private mWidth As System.Web.UI.WebControls.Unit

    Private mTitle As String = "Riepilogo Ingressi"
    Public Sub Configura()


        ' The connection string must be set before CaricaDati reads the configuration.
        mIngressi.ConnectionString = mMyMaster.MyGlobal.gConnStrConf
        mIngressi.CaricaDati()

        Dim Visibile As Boolean
        Dim NCanaliVis As Integer = 0
        Dim NumCanali As Integer = 0

        ' When gAbGruppi is on, an input counts only if gUtente.AppartieneForza(Visual.Gruppi) is
        ' true; otherwise every input counts.
        For Each Visual As cMainIngresso In mIngressi.Tipi.Values
            If mMyMaster.MyGlobal.gAbGruppi Then
                If mMyMaster.MyGlobal.gUtente.AppartieneForza(Visual.Gruppi) Then
                    NCanaliVis += 1
                End If
            Else
                NCanaliVis += 1
            End If
        Next
        NumCanali = NCanaliVis

        Dim NumSottoscala As Double
        Dim NumObj0 As Integer

        ' Grid is the ceiling of the square root wide. For 5 inputs: sqrt 2.236, floor 2, so 3
        ' columns and 2 rows (6 cells). For 10: 4 columns, 3 rows. For 9: 3 by 3. With zero inputs
        ' nothing is rebuilt and the table keeps whatever it had.
        If NumCanali > 0 Then
            NumSottoscala = Math.Sqrt(NumCanali)
            NumObj0 = CInt(Math.Floor(NumSottoscala))
            If NumSottoscala = NumObj0 Then
                mColumns = NumObj0
            Else
                mColumns = NumObj0 + 1
            End If
            mRows = NumObj0
            If mColumns * mRows < NumCanali Then mRows += 1
            ' Configura runs on every Load, postbacks included, so the old rows and controls are
            ' cleared first to avoid stacking grids.
            MyTable.Rows.Clear()
            MyTable.Controls.Clear()
            ' Indices run from 0 to NumCanali - 1, one slot per visible input.
            ReDim mDigitalControl(NumCanali - 1)


            Dim index As Integer = 0
            For j As Integer = 1 To mRows
                Dim row As New TableRow
                MyTable.Rows.Add(row)
                For k As Integer = 1 To mColumns
                    Dim cell As New TableCell()
                    ' Cells after the last input stay empty but are still added, so every row
                    ' keeps the same number of columns.
                    If index < NumCanali Then

                        mDigitalControl(index) = New MyASP.MyControl.DigitalCtl()
                        mDigitalControl(index).UpdateLanguage(mMyMaster.MyGlobal.mLang)
                        mDigitalControl(index).PanelBorderColor = System.Drawing.Color.Black
                        mDigitalControl(index).PanelBorderStyle = WebControls.BorderStyle.Solid
                        mDigitalControl(index).PanelBorderWidth = Web.UI.WebControls.Unit.Pixel(1)
                        mDigitalControl(index).ContextMenuCssClass = "ContextMenuPanel"
                        mDigitalControl(index).ContextMenuItemCssClass = "ContextMenuItem"

                        cell.Controls.Add(mDigitalControl(index))
                        index += 1
                    End If
                    ' Integer division: 3 columns gives "33%" per cell.
                    cell.Style("width") = CStr(100 \ mColumns) & "%"
                    row.Cells.Add(cell)

                Next
            Next
            MyTable.BackColor = System.Drawing.Color.FromName("#7ccd70")

            ' Actual values are loaded into the same Tipi items after the grid exists, so the
            ' second pass reads current readings.
            mIngressi.CaricaActValues()
            Dim Count As Integer = 0
            ' This pass must repeat the exact visibility test of the first; a mismatch would
            ' misalign Count with mDigitalControl or run past its end.
            For Each Visual As cMainIngresso In mIngressi.Tipi.Values
                Visibile = False
                If mMyMaster.MyGlobal.gAbGruppi Then
                    If mMyMaster.MyGlobal.gUtente.AppartieneForza(Visual.Gruppi) Then
                        Visibile = True
                    End If
                Else
                    Visibile = True
                End If


                If Visibile Then
                    With mDigitalControl(Count)

                        ' Green when enabled and ComResult is OK, red when enabled with any other
                        ' result, light gray when disabled.
                        If Visual.Abilitato Then
                            If Visual.ComResult = ClassiBase.enumComResult.OK Then
                                .BackColor = System.Drawing.Color.FromName("#7ccd70")
                            Else
                                .BackColor = System.Drawing.Color.FromName("#ff5655")
                            End If
                        Else
                            .BackColor = System.Drawing.Color.LightGray
                        End If

                        .Descrizione = Visual.Descrizione
                        .Nome = Visual.ID
                        ' An empty or blank unit is shown as "--".
                        If Visual.UM.Trim() <> "" Then
                            .UM = Visual.UM
                        Else
                            .UM = "--"
                        End If
                        ' Precedence: disabled gives "Disab.", invalid gives blank, negative
                        ' ComResult gives "Err", -10000 gives blank, then a label lookup if labels
                        ' exist, else the number as text.
                        If Visual.Abilitato Then
                            If Visual.Valido Then
                                If Visual.ComResult < 0 Then
                                    .Valore = "Err"
                                ElseIf Visual.AnalogValue.ToString() = CStr(-10000) Then
                                    .Valore = ""
                                Else
                                    If Visual.ListaEtichette.Tipi.Count > 0 Then
                                        .Valore = Visual.ListaEtichette.Etichetta(Visual.AnalogValue)
                                    Else
                                        .Valore = Visual.AnalogValue.ToString()
                                    End If
                                End If
                            Else
                                .Valore = ""
                            End If
                        Else
                            .Valore = "Disab."
                        End If
                        .Localizzazione = Visual.Immagine
                        .Procedura = Visual.Procedura
                        .Varie = Visual.Varie
                        .Path = mMyMaster.MyGlobal.gImagesPath
                        .InputID = Visual.ID
                        ' Each of the two webcam slots maps to "No", "Local" or "Network"; any
                        ' other value leaves the property unchanged.
                        Select Case Visual.WebCamStato(0)
                            Case VariabiliGlobali.TIPO_WEBCAM.NO_WEBCAM
                                .WebCam1 = "No"
                            Case VariabiliGlobali.TIPO_WEBCAM.WEBCAM_LOCALE
                                .WebCam1 = "Local"
                            Case VariabiliGlobali.TIPO_WEBCAM.WEBCAM_NETWORK
                                .WebCam1 = "Network"
                        End Select
                        Select Case Visual.WebCamStato(1)
                            Case VariabiliGlobali.TIPO_WEBCAM.NO_WEBCAM
                                .WebCam2 = "No"
                            Case VariabiliGlobali.TIPO_WEBCAM.WEBCAM_LOCALE
                                .WebCam2 = "Local"
                            Case VariabiliGlobali.TIPO_WEBCAM.WEBCAM_NETWORK
                                .WebCam2 = "Network"
                        End Select
                    End With
                    Count += 1
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Localises the title during Init, before the web part framework reads Title, and only when
    ''' both the master and its language object exist.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        mMyMaster = CType(Page.Master, MasterMain)
        If Not mMyMaster Is Nothing Then
            If Not mMyMaster.MyGlobal.mLang Is Nothing Then
                UpdateLanguage(mMyMaster.MyGlobal.mLang)
            End If
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        mMyMaster = CType(Page.Master, MasterMain)
        If Not mMyMaster Is Nothing Then

            ' mWidth and mHeight come from the personalizable property setters and are reapplied
            ' because the table is a fresh instance on each request.
            MyTable.Width = mWidth
            MyTable.Height = mHeight


            Configura()
        End If
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        ' Updates the title only when the language has a "RiepilogoIngressi" section; the current
        ' title is passed as the fallback for a missing "Title" entry.
        If Lang.SetSection("RiepilogoIngressi") Then
            mTitle = Lang.CercaVoce("Title", mTitle)
            ' The Title setter discards its value, so this line has no effect; mTitle, already
            ' updated above, is what Title returns.
            Title = mTitle

        End If
    End Sub
#Region "IWebPart"
    ''' <summary>
    ''' These IWebPart members return empty strings, and their setters discard the value.
    ''' </summary>
    Property CatalogIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.CatalogIconImageUrl
        Get
            Return ""
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Property Description() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Description
        Get
            Return ""
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ReadOnly Property Subtitle() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Subtitle
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Title only changes through UpdateLanguage, since it reads mTitle.
    ''' </summary>
    Property Title() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Title
        Get
            Return mTitle
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Property TitleIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleIconImageUrl
        Get
            Return ""
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Property TitleUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleUrl
        Get
            Return ""
        End Get
        Set(ByVal Value As String)
        End Set
    End Property
    ''' <summary>
    ''' If reading the table width throws, the getter returns Nothing, which gives a default Unit.
    ''' </summary>
    <System.Web.UI.WebControls.WebParts.Personalizable(), System.Web.UI.WebControls.WebParts.WebBrowsable()> Property Width() As System.Web.UI.WebControls.Unit
        Get
            Try
                Return MyTable.Width
            Catch ex As System.Exception

            End Try
            Return Nothing
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.Unit)
            Try
                ' Pixel widths are kept at 80 pixels or more per column: with 3 columns, 200px
                ' becomes 240px. The setter uses mColumns from the latest Configura, which is 0
                ' before the first call, so no minimum applies then. Non-pixel units pass through
                ' unchanged.
                If Value.Value < 80 * mColumns And _
                    Value.Type = Web.UI.WebControls.UnitType.Pixel Then

                    mWidth = 80 * mColumns
                Else

                    mWidth = Value
                End If
                MyTable.Width = mWidth
            Catch ex As System.Exception

            End Try
        End Set
    End Property

    <System.Web.UI.WebControls.WebParts.Personalizable(), System.Web.UI.WebControls.WebParts.WebBrowsable()> Property Height() As System.Web.UI.WebControls.Unit
        Get
            Try
                Return MyTable.Height
            Catch ex As System.Exception

            End Try
            Return Nothing
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.Unit)
            Try
                ' Stored so Page_Load can reapply it, and also set on the table at once.
                mHeight = Value
                MyTable.Height = Value
            Catch ex As System.Exception

            End Try
        End Set
    End Property
#End Region

    Public Sub MyStop()
    End Sub
    Public Sub MyStart()

    End Sub

    ''' <summary>
    ''' Page_Load has already rebuilt the grid with fresh values by the time this tick event runs,
    ''' so marking UpdatePanel1 for update sends the refreshed grid in the partial postback.
    ''' </summary>
    Protected Sub mMyMaster_TickTimer(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMyMaster.TickTimer
        UpdatePanel1.Update()
    End Sub
End Class
