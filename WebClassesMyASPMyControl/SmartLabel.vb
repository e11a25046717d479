' A server control that shows a text label centred in a full-size, single-cell table inside a
' panel. When ShowContextMenu is set, it also shows a hidden, absolutely positioned panel of six
' menu labels for a client-side behaviour. Settings live in ViewState. CreateChildControls builds
' the child tree, and PrepareControlForRendering styles it just before output, finding children by
' their fixed positions in the Controls collections. GetScriptDescriptors passes the children's
' client IDs, the ViewState strings and the localized messages to the client. The script path
' needs a ScriptManager: OnPreRender registers the control, then Render registers its descriptors.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ClassiBase

Public Class SmartLabel
  Inherits CompositeControl
  Implements ILanguage, IScriptControl
  ''' <summary>
  ''' Set in OnPreRender and read in Render under the same ShowContextMenu and DesignMode test, so
  ''' Render uses the ScriptManager found during prerender.
  ''' </summary>
  Private sm As ScriptManager

#Region "Proprietà e Variabili controllo"

  ''' <summary>
  ''' Default menu texts and client messages, which UpdateLanguage may replace. They are plain
  ''' fields, not ViewState, so each request starts from these values.
  ''' </summary>
  Private mAlarmInfo As String = "Info Allarmi"
  Private mLocalizzazione As String = "Localizzazione"
  Private mProcedura As String = "Procedura"
  Private mVarie As String = "Varie"
  Private mLocNonConf As String = "Localizzazione non configurata"
  Private mProcNonConf As String = "Procedura non configurata"
  Private mVarieNonConf As String = "Varie non configurato"
  Private mWebCam1NonConf As String = "WebCam 1 non configurata"
  Private mWebCam2NonConf As String = "WebCam 2 non configurata"
  Private mWebCam1NonDisp As String = "WebCam 1 non disponibile"
  Private mWebCam2NonDisp As String = "WebCam 2 non disponibile"
  ''' <summary>
  ''' Like the properties below, it keeps its value in ViewState under its own name, so a set value
  ''' survives postbacks; unset, it reads as empty, 0 or False.
  ''' </summary>
  Public Property Text As String
    Get
      Dim s As Object = ViewState("Text")
      Return If(s Is Nothing, String.Empty, s.ToString())
    End Get
    Set(value As String)
      Me.ViewState("Text") = value
    End Set
  End Property
  Public Property TextFont As Font
    Get
      Dim s As Object = ViewState("TextFont")
      ' When no font has been set, the default is Verdana at size 0.8, rendered as 0.8em. Any value stored here
      ' must be a Font, or the cast fails.
      Return If(s Is Nothing, New Font("Verdana", 0.8F), DirectCast(s, Font))
    End Get
    Set(value As Font)
      Me.ViewState("TextFont") = value
    End Set
  End Property
  ''' <summary>
  ''' Applied to the menu panel here and to every menu label in the next property, during
  ''' PrepareControlForRendering.
  ''' </summary>
  Public Property ContextMenuCssClass As String
    Get
      Dim s As Object = ViewState("ContextMenuCssClass")
      Return If(s Is Nothing, String.Empty, s.ToString())
    End Get
    Set(value As String)
      Me.ViewState("ContextMenuCssClass") = value
    End Set
  End Property
  Public Property ContextMenuItemCssClass As String
    Get
      Dim s As Object = ViewState("ContextMenuItemCssClass")
      Return If(s Is Nothing, String.Empty, s.ToString())
    End Get
    Set(value As String)
      Me.ViewState("ContextMenuItemCssClass") = value
    End Set
  End Property
  ''' <summary>
  ''' This and the string properties down to Path are not used on the server beyond being copied
  ''' into the script descriptor.
  ''' </summary>
  Public Property Localizzazione As String
    Get
      Dim s As Object = ViewState("Localizzazione")
      Return If(s Is Nothing, String.Empty, s.ToString())
    End Get
    Set(value As String)
      Me.ViewState("Localizzazione") = value
    End Set
  End Property
  Public Property Procedura As String
    Get
      Dim s As Object = ViewState("Procedura")
      Return If(s Is Nothing, String.Empty, s.ToString())
    End Get
    Set(value As String)
      Me.ViewState("Procedura") = value
    End Set
  End Property
  Public Property Varie As String
    Get
      Dim s As Object = ViewState("Varie")
      Return If(s Is Nothing, String.Empty, s.ToString())
    End Get
    Set(value As String)
      Me.ViewState("Varie") = value
    End Set
  End Property
  Public Property InputID As String
    Get
      Dim s As Object = ViewState("InputID")
      Return If(s Is Nothing, String.Empty, s.ToString())
    End Get
    Set(value As String)
      Me.ViewState("InputID") = value
    End Set
  End Property
  Public Property WebCam1 As String
    Get
      Dim s As Object = ViewState("WebCam1")
      Return If(s Is Nothing, String.Empty, s.ToString())
    End Get
    Set(value As String)
      Me.ViewState("WebCam1") = value
    End Set
  End Property
  Public Property WebCam2 As String
    Get
      Dim s As Object = ViewState("WebCam2")
      Return If(s Is Nothing, String.Empty, s.ToString())
    End Get
    Set(value As String)
      Me.ViewState("WebCam2") = value
    End Set
  End Property
  Public Property Path As String
    Get
      Dim s As Object = ViewState("Path")
      Return If(s Is Nothing, String.Empty, s.ToString())
    End Get
    Set(value As String)
      Me.ViewState("Path") = value
    End Set
  End Property
  Public Property Left As Integer
    Get
      Dim s As Object = ViewState("Left")
      Return If(s Is Nothing, 0, CInt(s))
    End Get
    Set(value As Integer)
      Me.ViewState("Left") = value
    End Set
  End Property
  Public Property Top As Integer
    Get
      Dim s As Object = ViewState("Top")
      Return If(s Is Nothing, 0, CInt(s))
    End Get
    Set(value As Integer)
      Me.ViewState("Top") = value
    End Set
  End Property
  Public Property ShowContextMenu As Boolean
    Get
      Dim s As Object = ViewState("ShowContextMenu")
      Return If(s Is Nothing, False, CBool(s))
    End Get
    Set(value As Boolean)
      Me.ViewState("ShowContextMenu") = value
      ' Clearing the flag makes the children be built again when next needed, so the menu panel is
      ' added or dropped to match the new value.
      Me.ChildControlsCreated = False
    End Set
  End Property

#End Region

  ''' <summary>
  ''' Registration has to happen in prerender, before Render calls RegisterScriptDescriptors.
  ''' Without the menu, or in the designer, no script is involved and no ScriptManager is required.
  ''' </summary>
  Protected Overrides Sub OnPreRender(e As System.EventArgs)
    MyBase.OnPreRender(e)

    If ShowContextMenu AndAlso
       Not Me.DesignMode Then

      sm = ScriptManager.GetCurrent(Me.Page)

      If sm Is Nothing Then
        Throw New HttpException("A ScriptManager control must exist on the current page.")
      End If

      sm.RegisterScriptControl(Me)
    End If

  End Sub

  ''' <summary>
  ''' Styling is applied here, from the current properties, on every render, rather than being
  ''' stored on the children.
  ''' </summary>
  Protected Overrides Sub Render(writer As System.Web.UI.HtmlTextWriter)
    PrepareControlForRendering()

    If ShowContextMenu AndAlso
       Not Me.DesignMode Then
      ' Reads the children's client IDs, so it relies on the menu panel existing, which the same
      ' ShowContextMenu test guarantees.
      sm.RegisterScriptDescriptors(Me)
    End If

    MyBase.Render(writer)
  End Sub

  ''' <summary>
  ''' Clearing first keeps a rebuild, after ShowContextMenu changes, from adding a second set of
  ''' children. Dropping the children's saved state works because PrepareControlForRendering sets
  ''' their look again on each render.
  ''' </summary>
  Protected Overrides Sub CreateChildControls()
    Me.Controls.Clear()
    CreateControlHierarchy()
    Me.ClearChildViewState()
  End Sub

  ''' <summary>
  ''' Controls(0) is always the label panel and Controls(1), when present, the menu panel. The six
  ''' labels are added in the fixed order All, Loc, Proc, Varie, WC1, WC2, and the later methods
  ''' reach them by index 0 to 5, so that order must not change.
  ''' </summary>
  Protected Sub CreateControlHierarchy()
    Dim p As New Panel() 'crea il panel come figlio del controllo
    Dim t As New Table()
    Dim tr As New TableRow()
    t.Rows.Add(tr)
    Dim tc As New TableCell()
    tr.Cells.Add(tc)
    Dim l As New System.Web.UI.WebControls.Label()
    tc.Controls.Add(l)
    p.Controls.Add(t)
    ' The tooltip is copied only when the children are built.
    p.ToolTip = Me.ToolTip
    Me.Controls.Add(p)

    'DROPDOWN
    If ShowContextMenu Then

      Dim drp As New Panel() 'crea il panel per contenere le label del menu
      ' These fixed IDs are unique within the control, and the client IDs built from them are what
      ' GetScriptDescriptors sends to the script.
      drp.ID = "DropDownPanel"

      Me.Controls.Add(drp)
      Dim LblAll As New Label() 'Info All
      LblAll.ID = "All"
      drp.Controls.Add(LblAll)
      ' The label texts come from the fields at build time, so UpdateLanguage must run before the
      ' children are created for the menu to show translated text.
      LblAll.Text = mAlarmInfo
      Dim LblL As New Label() 'Localizzazione
      LblL.ID = "Loc"
      drp.Controls.Add(LblL)
      LblL.Text = mLocalizzazione
      Dim LblP As New Label() 'Procedura
      LblP.ID = "Proc"
      drp.Controls.Add(LblP)
      LblP.Text = mProcedura
      Dim LblV As New Label() 'Varie
      LblV.ID = "Varie"
      drp.Controls.Add(LblV)
      LblV.Text = mVarie
      Dim LblWC1 As New Label() 'webcam1
      LblWC1.ID = "WC1"
      drp.Controls.Add(LblWC1)
      LblWC1.Text = "WebCam 1"
      Dim LblWC2 As New Label() 'webcam2
      LblWC2.ID = "WC2"
      drp.Controls.Add(LblWC2)
      LblWC2.Text = "WebCam 2"
    End If

  End Sub

  Private Sub PrepareControlForRendering()

    ' A guard for when no children exist. Indexing below would fail.
    If Me.Controls.Count < 1 Then Return

    Dim p As Panel = CType(Me.Controls(0), Panel)
    Dim t As Table = CType(p.Controls(0), Table)
    t.HorizontalAlign = HorizontalAlign.Center
    t.Width = Unit.Percentage(100)
    t.Height = Unit.Percentage(100)
    t.CellPadding = 0
    t.CellSpacing = 0

    Dim r As TableRow = t.Rows(0)
    r.Width = Unit.Percentage(100)
    r.Height = Unit.Percentage(100)
    r.VerticalAlign = VerticalAlign.Middle

    Dim c As TableCell = r.Cells(0)
    c.Width = Unit.Percentage(100)
    c.Height = Unit.Percentage(100)

    Dim l As System.Web.UI.WebControls.Label = CType(c.Controls(0), System.Web.UI.WebControls.Label)
    Dim f As Font = Me.TextFont
    ' True when TextFont returned a fresh default Font rather than one stored in ViewState.
    ' Example: unset gives Verdana at 0.8em; a stored Arial of size 12 gives Arial at 12.
    Dim defaultFont As Boolean = ViewState("TextFont") Is Nothing
    l.Font.Bold = f.Bold
    l.Font.Italic = f.Italic
    l.Font.Name = f.Name
    ' A font that was set gives a point value. The default 0.8 gives 0.8em, as the menu items
    ' below use.
    If defaultFont Then
      l.Font.Size = New FontUnit(CDbl(f.Size), UnitType.Em)
    Else
      l.Font.Size = New FontUnit(CDbl(f.Size))
    End If
    l.Font.Strikeout = f.Strikeout
    l.Font.Underline = f.Underline
    ' Only the temporary default Font is disposed, after its values are copied. A stored font
    ' stays in ViewState.
    If defaultFont Then f.Dispose()
    l.ForeColor = Me.ForeColor
    l.Text = Me.Text

    c.HorizontalAlign = HorizontalAlign.Center
    c.VerticalAlign = VerticalAlign.Middle

    If Me.ShowContextMenu Then
      ' Controls(1) exists only if ShowContextMenu was True when the children were built; a
      ' change to the flag makes the children be built again.
      Dim drp As Panel = CType(Me.Controls(1), Panel)
      ' Clearing resets the style before the fixed entries are added. The panel starts hidden and
      ' out of the page flow.
      drp.Style.Clear()
      drp.CssClass = Me.ContextMenuCssClass
      drp.Style.Add("display", "none")
      drp.Style.Add("visibility", "hidden")
      drp.Style.Add("position", "absolute")
      'All
      Dim lall As Label = CType(drp.Controls(0), Label)
      lall.Style.Clear()
      lall.Font.Name = "Verdana"
      lall.Font.Size = New FontUnit(0.8, UnitType.Em)
      lall.CssClass = Me.ContextMenuItemCssClass
      ' Only the first, fifth and sixth items get a fixed 100-pixel width; the others take their
      ' width from the CSS class or content.
      lall.Width = New Unit(100, UnitType.Pixel)
      'Localizz
      Dim lloc As Label = CType(drp.Controls(1), Label)
      lloc.Style.Clear()
      lloc.Font.Name = "Verdana"
      lloc.Font.Size = New FontUnit(0.8, UnitType.Em)
      lloc.CssClass = Me.ContextMenuItemCssClass
      'Procedura
      Dim lproc As Label = CType(drp.Controls(2), Label)
      lproc.Style.Clear()
      lproc.Font.Name = "Verdana"
      lproc.Font.Size = New FontUnit(0.8, UnitType.Em)
      lproc.CssClass = Me.ContextMenuItemCssClass
      'Varie
      Dim lvarie As Label = CType(drp.Controls(3), Label)
      lvarie.Style.Clear()
      lvarie.Font.Name = "Verdana"
      lvarie.Font.Size = New FontUnit(0.8, UnitType.Em)
      lvarie.CssClass = Me.ContextMenuItemCssClass
      'Webcam1
      Dim lwc1 As Label = CType(drp.Controls(4), Label)
      lwc1.Style.Clear()
      lwc1.Font.Name = "Verdana"
      lwc1.Font.Size = New FontUnit(0.8, UnitType.Em)
      lwc1.CssClass = Me.ContextMenuItemCssClass
      lwc1.Width = New Unit(100, UnitType.Pixel)
      'Webcam2
      Dim lwc2 As Label = CType(drp.Controls(5), Label)
      lwc2.Style.Clear()
      lwc2.Font.Name = "Verdana"
      lwc2.Font.Size = New FontUnit(0.8, UnitType.Em)
      lwc2.CssClass = Me.ContextMenuItemCssClass
      lwc2.Width = New Unit(100, UnitType.Pixel)

      ' The pointer cursor on the label panel is set only when there is a menu.
      p.Style.Add("cursor", "pointer")
    End If
  End Sub

  ''' <summary>
  ''' Runs only when the language object accepts the "DigitalCtl" section. Each lookup passes its
  ''' key and the current text. The menu texts take effect only if this runs before the children are
  ''' built; the messages are read later, at render time, by GetScriptDescriptors.
  ''' </summary>
  Public Sub UpdateLanguage(Lang As cLanguage) Implements ILanguage.UpdateLanguage
    If Lang.SetSection("DigitalCtl") Then
      mLocNonConf = Lang.CercaVoce("LocNonConf", mLocNonConf)
      mProcNonConf = Lang.CercaVoce("ProcNonConf", mProcNonConf)
      mVarieNonConf = Lang.CercaVoce("VarieNonConf", mVarieNonConf)
      mWebCam1NonConf = Lang.CercaVoce("WebCam1NonConf", mWebCam1NonConf)
      mWebCam2NonConf = Lang.CercaVoce("WebCam2NonConf", mWebCam2NonConf)
      mWebCam1NonDisp = Lang.CercaVoce("WebCam1NonDisp", mWebCam1NonDisp)
      mWebCam2NonDisp = Lang.CercaVoce("WebCam2NonDisp", mWebCam2NonDisp)
      mAlarmInfo = Lang.CercaVoce("AlarmInfo", mAlarmInfo)
      mLocalizzazione = Lang.CercaVoce("Localizzazione", mLocalizzazione)
      mProcedura = Lang.CercaVoce("Procedura", mProcedura)
      mVarie = Lang.CercaVoce("Varie", mVarie)
    End If
  End Sub

#Region "IScriptControl"

  ''' <summary>
  ''' Called through RegisterScriptDescriptors in Render, only when ShowContextMenu is set. It
  ''' assumes the menu panel at Controls(1) and its six labels in build order.
  ''' </summary>
  Public Function GetScriptDescriptors() As System.Collections.Generic.IEnumerable(Of ScriptDescriptor) Implements IScriptControl.GetScriptDescriptors

    ' The behaviour type name must match the one the client script defines, and the behaviour is
    ' attached to this control's own client element.
    Dim descriptor As New ScriptBehaviorDescriptor("WebClasses.SmartLabel", Me.ClientID)
    Dim panel As Panel = CType(Me.Controls(0), Panel)
    Dim ddlPanel As Panel = CType(Me.Controls(1), Panel)
    Dim l1, l2, l3, l4, l5, l6 As Label
    l1 = CType(ddlPanel.Controls(0), Label)
    l2 = CType(ddlPanel.Controls(1), Label)
    l3 = CType(ddlPanel.Controls(2), Label)
    l4 = CType(ddlPanel.Controls(3), Label)
    l5 = CType(ddlPanel.Controls(4), Label)
    l6 = CType(ddlPanel.Controls(5), Label)

    descriptor.AddProperty("PanelID", panel.ClientID)
    descriptor.AddProperty("DropID", ddlPanel.ClientID)
    ' The indexes follow build order: l1 is All, l2 Loc, l3 Proc, l4 Varie, l5 WC1 and l6 WC2, so
    ' l1 is sent as AlarmInfoID.
    descriptor.AddProperty("LocID", l2.ClientID)
    descriptor.AddProperty("ProcID", l3.ClientID)
    descriptor.AddProperty("VarieID", l4.ClientID)
    descriptor.AddProperty("AlarmInfoID", l1.ClientID)
    descriptor.AddProperty("WebCam1ID", l5.ClientID)
    descriptor.AddProperty("WebCam2ID", l6.ClientID)
    descriptor.AddProperty("Localizzazione", Localizzazione)
    descriptor.AddProperty("Procedura", Procedura)
    descriptor.AddProperty("Varie", Varie)
    descriptor.AddProperty("InputID", InputID)
    descriptor.AddProperty("WebCam1", WebCam1)
    descriptor.AddProperty("WebCam2", WebCam2)
    descriptor.AddProperty("Path", Path)

    ' These messages come from the fields, so they carry whatever UpdateLanguage set during this
    ' request.
    descriptor.AddProperty("LocNonConf", mLocNonConf)
    descriptor.AddProperty("ProcNonConf", mProcNonConf)
    descriptor.AddProperty("VarieNonConf", mVarieNonConf)
    descriptor.AddProperty("WebCam1NonConf", mWebCam1NonConf)
    descriptor.AddProperty("WebCam2NonConf", mWebCam2NonConf)
    descriptor.AddProperty("WebCam1NonDisp", mWebCam1NonDisp)
    descriptor.AddProperty("WebCam2NonDisp", mWebCam2NonDisp)

    Return New ScriptDescriptor() {descriptor}
  End Function

  Public Function GetScriptReferences() As System.Collections.Generic.IEnumerable(Of ScriptReference) Implements IScriptControl.GetScriptReferences
    ' set the path to the JavaScript file
    Dim reference As New ScriptReference()
    ' The resource name must match a script embedded as a web resource in this assembly.
    ' GetWebResourceUrl turns it into a URL the browser can request.
    reference.Path = Page.ClientScript.GetWebResourceUrl(Me.GetType(), "WebClasses.SmartLabel.js")

    Return New ScriptReference() {reference}
  End Function

#End Region

End Class
