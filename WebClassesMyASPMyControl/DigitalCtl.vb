' Renders a single value as a three-row box (name, bold value, unit) with a hidden menu panel
' beside it, and passes the client-side behaviour "WebClasses.DigitalCtl" what it needs to drive
' that menu. Settings are kept in ViewState, while menu captions and "not configured/available"
' messages are instance fields that UpdateLanguage can replace. CreateChildControls builds the
' tree, PrepareControlForRendering styles it just before output, and GetScriptDescriptors reads it
' back by child position. OnPreRender must run before Render, because it stores the ScriptManager
' that Render uses to emit the descriptors.
Imports System.Drawing
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports ClassiBase
Public Class DigitalCtl : Inherits CompositeControl : Implements ILanguage, IScriptControl

#Region "Testo traducibile"
  ''' <summary>
  ''' These defaults are plain fields and are not kept in ViewState, so they reset on every request.
  ''' UpdateLanguage has to run again on each request for a translation to stay in effect. The four
  ''' menu captions are copied into labels when the child controls are created. The seven message
  ''' strings are read only when the script descriptors are built.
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
#End Region

  ''' <summary>
  ''' Set in OnPreRender and read in Render. In design mode it stays Nothing, which is why Render
  ''' skips it under the same DesignMode test.
  ''' </summary>
  Dim sm As ScriptManager

  ''' <summary>
  ''' Each ViewState-backed string property returns "" when unset, so callers never get Nothing.
  ''' Name, unit and description are copied into the labels when the children are created. A change
  ''' made after that point does not show unless the children are rebuilt.
  ''' </summary>
  Public Property Nome() As String
    Get
      Dim o As Object = ViewState("Name")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("Name") = value
    End Set
  End Property
  Public Property UM() As String
    Get
      Dim o As Object = ViewState("UM")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("UM") = value
    End Set
  End Property
  Public Property Descrizione() As String
    Get
      Dim o As Object = ViewState("Description")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("Description") = value
    End Set
  End Property
  ''' <summary>
  ''' Unlike Nome and UM, this is copied into the value label at render time. A change made at any
  ''' point before Render still shows up.
  ''' </summary>
  Public Property Valore() As String
    Get
      Dim o As Object = ViewState("Value")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("Value") = value
    End Set
  End Property
  ''' <summary>
  ''' Returns White when unset. The ViewState value must be a Color, or the CType cast fails.
  ''' </summary>
  Public Property Colore() As Color
    Get
      Dim o As Object = ViewState("Color")
      If o Is Nothing Then
        Return Color.White
      Else
        Return CType(o, Color)
      End If
    End Get
    Set(ByVal value As Color)
      ViewState("Color") = value
    End Set
  End Property
  ''' <summary>
  ''' Defaults to NotSet with a zero width. Together with PanelBorderColor, these settings are
  ''' applied to the outer panel in PrepareControlForRendering.
  ''' </summary>
  Public Property PanelBorderStyle() As BorderStyle
    Get
      Dim o As Object = ViewState("PanelBorderStyle")
      If o Is Nothing Then
        Return BorderStyle.NotSet
      Else
        Return CType(o, BorderStyle)
      End If
    End Get
    Set(ByVal Value As BorderStyle)
      ViewState("PanelBorderStyle") = Value
    End Set
  End Property
  Public Property PanelBorderWidth() As Unit
    Get
      Dim o As Object = ViewState("PanelBorderWidth")
      If o Is Nothing Then
        Return New Unit(0)
      Else
        Return CType(o, Unit)
      End If
    End Get
    Set(ByVal Value As Unit)
      ViewState("PanelBorderWidth") = Value
    End Set
  End Property
  Public Property PanelBorderColor() As Color
    Get
      Dim o As Object = ViewState("PanelBorderColor")
      If o Is Nothing Then
        Return Color.White
      Else
        Return CType(o, Color)
      End If
    End Get
    Set(ByVal Value As Color)
      ViewState("PanelBorderColor") = Value
    End Set
  End Property

  ''' <summary>
  ''' The first class goes on the menu panel and the second on each of its six items. Both are empty
  ''' by default.
  ''' </summary>
  Public Property ContextMenuCssClass() As String
    Get
      Dim o As Object = ViewState("ContextMenuCssClass")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("ContextMenuCssClass") = value
    End Set
  End Property
  Public Property ContextMenuItemCssClass() As String
    Get
      Dim o As Object = ViewState("ContextMenuItemCssClass")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("ContextMenuItemCssClass") = value
    End Set
  End Property

  ''' <summary>
  ''' Localizzazione, Procedura and Varie are not rendered on the server. They are only handed to
  ''' the client behaviour, where an empty value pairs with the matching "non configurato" message.
  ''' </summary>
  Public Property Localizzazione() As String
    Get
      Dim o As Object = ViewState("Localizzazione")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("Localizzazione") = value
    End Set
  End Property
  Public Property Procedura() As String
    Get
      Dim o As Object = ViewState("Procedura")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("Procedura") = value
    End Set
  End Property
  Public Property Varie() As String
    Get
      Dim o As Object = ViewState("Varie")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("Varie") = value
    End Set
  End Property

  ''' <summary>
  ''' InputID, WebCam1, WebCam2 and Path are sent to the client script unchanged. Nothing on the
  ''' server checks or uses them.
  ''' </summary>
  Public Property InputID() As String
    Get
      Dim o As Object = ViewState("InputID")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("InputID") = value
    End Set
  End Property
  Public Property WebCam1() As String
    Get
      Dim o As Object = ViewState("WebCam1")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("WebCam1") = value
    End Set
  End Property
  Public Property WebCam2() As String
    Get
      Dim o As Object = ViewState("WebCam2")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("WebCam2") = value
    End Set
  End Property
  Public Property Path() As String
    Get
      Dim o As Object = ViewState("Path")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("Path") = value
    End Set
  End Property


  Public Property ShowContextMenu() As Boolean
    Get
      Dim o As Object = ViewState("ShowContextMenu")
      If o Is Nothing Then
        Return False
      Else
        Return CBool(o)
      End If
    End Get
    Set(ByVal value As Boolean)
      ViewState("ShowContextMenu") = value
    End Set
  End Property

  ''' <summary>
  ''' Registers this control with the page's ScriptManager so that GetScriptReferences is called and
  ''' the script gets loaded. A page without a ScriptManager fails here, except in design mode.
  ''' </summary>
  Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
    If Not DesignMode Then
      ' Test for ScriptManager and register if it exists
      sm = ScriptManager.GetCurrent(Page)

      If sm Is Nothing Then
        Throw New HttpException("A ScriptManager control must exist on the current page.")
      End If

      ' Registration has to happen during PreRender. Render later calls RegisterScriptDescriptors
      ' on the same manager, and that call expects the control to be registered already.
      sm.RegisterScriptControl(Of DigitalCtl)(Me)
    End If

    MyBase.OnPreRender(e)
  End Sub

  ''' <summary>
  ''' Styles the child tree first, so the element IDs and values read by GetScriptDescriptors match
  ''' what is written.
  ''' </summary>
  Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
    PrepareControlForRendering()

    ' Register the control to allow for script discovery
    If Not DesignMode Then
      ' The descriptors are emitted before the markup. They only reference client IDs, so this
      ' order does not depend on the elements already existing.
      sm.RegisterScriptDescriptors(Me)
    End If

    MyBase.Render(writer)
  End Sub

  ''' <summary>
  ''' Clearing first means a repeated call rebuilds the tree and does not duplicate children.
  ''' ClearChildViewState then discards any saved state for the new children, so their content comes
  ''' only from this control's properties.
  ''' </summary>
  Protected Overrides Sub CreateChildControls()
    Controls.Clear()
    CreateControlHierarchy()
    ClearChildViewState()
  End Sub
  ''' <summary>
  ''' The order of children here is a contract. PrepareControlForRendering and GetScriptDescriptors
  ''' cast Controls(0) to the value panel, its Controls(0) to the table, and
  ''' pDropDown.Controls(0..5) to the six menu labels. Inserting or reordering a child breaks those
  ''' casts.
  ''' </summary>
  Protected Sub CreateControlHierarchy()
    Dim panMaster As New Panel
    panMaster.ID = "pDigital"

    Dim tbl As New Table
    panMaster.Controls.Add(tbl)

    Dim tr As TableRow
    tr = New TableRow
    tbl.Rows.Add(tr)
    Dim tc As TableCell
    tc = New TableCell
    tr.Cells.Add(tc)
    Dim lID As Label
    lID = New Label
    lID.ID = "lID"
    tc.Controls.Add(lID)
    ' Row 0 holds the name, row 1 the value and row 2 the unit. The description is repeated as
    ' tooltip on each label and on the panel, so hovering anywhere shows it.
    lID.Text = Nome
    lID.ToolTip = Descrizione

    tr = New TableRow
    tbl.Rows.Add(tr)
    Dim tcVal As TableCell
    tcVal = New TableCell
    tr.Cells.Add(tcVal)
    Dim lVal As Label
    lVal = New Label
    lVal.ID = "lVal"
    tcVal.Controls.Add(lVal)
    ' The value label's text is left empty here and filled in from Valore during
    ' PrepareControlForRendering.
    lVal.ToolTip = Descrizione

    tr = New TableRow
    tbl.Rows.Add(tr)
    tc = New TableCell
    tr.Cells.Add(tc)
    Dim lUM As Label
    lUM = New Label
    lUM.ID = "lUM"
    tc.Controls.Add(lUM)
    lUM.Text = UM
    lUM.ToolTip = Descrizione

    panMaster.ToolTip = Descrizione

    ' The value panel becomes Controls(0) of this control. The menu panel added next becomes
    ' Controls(1).
    Controls.Add(panMaster)


    ' This menu panel starts hidden. Its item order (alarm info, localisation, procedure, misc,
    ' webcam 1, webcam 2) is the order the later code indexes it by.
    Dim pDropDown As Panel = New Panel()
    pDropDown.ID = "DropDownPanel"
    Controls.Add(pDropDown)

    Dim lAll As Label = New Label()
    lAll.ID = "All"
    pDropDown.Controls.Add(lAll)
    ' Takes whatever caption UpdateLanguage has set by this point. A translation applied after the
    ' children exist does not reach the menu.
    lAll.Text = mAlarmInfo

    Dim lLoc As Label = New Label()
    lLoc.ID = "Loc"
    pDropDown.Controls.Add(lLoc)
    lLoc.Text = mLocalizzazione

    Dim lProc As Label = New Label()
    lProc.ID = "Proc"
    pDropDown.Controls.Add(lProc)
    lProc.Text = mProcedura

    Dim lVar As Label = New Label()
    lVar.ID = "Varie"
    pDropDown.Controls.Add(lVar)
    lVar.Text = mVarie

    Dim lWC1 As Label = New Label()
    lWC1.ID = "WC1"
    pDropDown.Controls.Add(lWC1)
    ' The two webcam captions are fixed text and are not drawn from the translatable fields.
    lWC1.Text = "WebCam 1"

    Dim lWC2 As Label = New Label()
    lWC2.ID = "WC2"
    pDropDown.Controls.Add(lWC2)
    lWC2.Text = "WebCam 2"
  End Sub

  ''' <summary>
  ''' Applies layout and fonts at render time rather than at creation, so changes to the border,
  ''' colour and CSS properties made late in the page cycle still appear.
  ''' </summary>
  Private Sub PrepareControlForRendering()
    ' Reading Controls on a CompositeControl ensures the children are created first. The count
    ' test only skips styling if no tree exists at all.
    If Controls.Count < 1 Then Exit Sub
    Dim PanelMaster As Panel = CType(Controls(0), Panel)
    Dim tbl As Table = CType(PanelMaster.Controls(0), Table)
    ' Copies this control's attributes onto the inner panel, so attributes set on the control end
    ' up on the visible box.
    PanelMaster.CopyBaseAttributes(Me)
    tbl.Width = New Unit(100, UnitType.Percentage)
    tbl.Height = New Unit(100, UnitType.Percentage)
    PanelMaster.BorderColor = PanelBorderColor
    PanelMaster.BorderStyle = PanelBorderStyle
    PanelMaster.BorderWidth = PanelBorderWidth

    ' The three rows take 25%, 50% and 25% of the table height, which adds up to 100%. The value
    ' row in the middle gets the most space and is centred, while the name and unit rows are
    ' left-aligned in a smaller 0.6em font.
    tbl.Rows(0).Cells(0).Height = New Unit(25, UnitType.Percentage)
    tbl.Rows(0).Cells(0).Width = New Unit(98, UnitType.Percentage)
    tbl.Rows(0).Cells(0).HorizontalAlign = HorizontalAlign.Left
    Dim lID As Label = CType(tbl.Rows(0).Cells(0).Controls(0), Label)
    lID.Font.Size = New FontUnit(0.6, UnitType.Em)
    lID.Font.Name = "Verdana"

    tbl.Rows(1).Cells(0).Height = New Unit(50, UnitType.Percentage)
    tbl.Rows(1).Cells(0).Width = New Unit(98, UnitType.Percentage)
    tbl.Rows(1).Cells(0).HorizontalAlign = HorizontalAlign.Center
    Dim lVals As Label = CType(tbl.Rows(1).Cells(0).Controls(0), Label)
    lVals.Font.Size = New FontUnit(FontSize.Medium)
    lVals.Font.Name = "Verdana"
    lVals.Font.Bold = True
    ' This is where Valore reaches the page, as the value's current text on each render.
    lVals.Text = Valore

    tbl.Rows(2).Cells(0).Height = New Unit(25, UnitType.Percentage)
    tbl.Rows(2).Cells(0).Width = New Unit(98, UnitType.Percentage)
    tbl.Rows(2).Cells(0).HorizontalAlign = HorizontalAlign.Left
    Dim lUM As Label = CType(tbl.Rows(2).Cells(0).Controls(0), Label)
    lUM.Font.Size = New FontUnit(0.6, UnitType.Em)
    lUM.Font.Name = "Verdana"
    ' The control's BackColor is pushed onto the panel, the table and all three labels, so no
    ' inner element shows a different background.
    PanelMaster.BackColor = Me.BackColor
    tbl.BackColor = Me.BackColor
    lID.BackColor = Me.BackColor
    lVals.BackColor = Me.BackColor
    lUM.BackColor = Me.BackColor

    ' Assumes the menu panel is the second child, as built in CreateControlHierarchy.
    Dim pDropDown As Panel = CType(Controls(1), Panel)
    pDropDown.CssClass = ContextMenuCssClass

    ' The menu is hidden, removed from the layout and absolutely positioned. It is left to the
    ' client behaviour to show it and place it.
    pDropDown.Style.Add("display", "none")
    pDropDown.Style.Add("visibility", "hidden")
    pDropDown.Style.Add("position", "absolute")

    Dim lAll As Label = CType(pDropDown.Controls(0), Label)
    lAll.Font.Name = "Verdana"
    lAll.Font.Size = New FontUnit(0.8, UnitType.Em)
    lAll.CssClass = ContextMenuItemCssClass

    Dim lLoc As Label = CType(pDropDown.Controls(1), Label)
    lLoc.Font.Name = "Verdana"
    lLoc.Font.Size = New FontUnit(0.8, UnitType.Em)
    lLoc.CssClass = ContextMenuItemCssClass

    Dim lProc As Label = CType(pDropDown.Controls(2), Label)
    lProc.Font.Name = "Verdana"
    lProc.Font.Size = New FontUnit(0.8, UnitType.Em)
    lProc.CssClass = ContextMenuItemCssClass

    Dim lVar As Label = CType(pDropDown.Controls(3), Label)
    lVar.Font.Name = "Verdana"
    lVar.Font.Size = New FontUnit(0.8, UnitType.Em)
    lVar.CssClass = ContextMenuItemCssClass

    Dim lWC1 As Label = CType(pDropDown.Controls(4), Label)
    lWC1.Font.Name = "Verdana"
    lWC1.Font.Size = New FontUnit(0.8, UnitType.Em)
    lWC1.CssClass = ContextMenuItemCssClass

    Dim lWC2 As Label = CType(pDropDown.Controls(5), Label)
    lWC2.Font.Name = "Verdana"
    lWC2.Font.Size = New FontUnit(0.8, UnitType.Em)
    lWC2.CssClass = ContextMenuItemCssClass

    ' The pointer cursor marks the value box as clickable. Any click handling is left to the
    ' client script.
    PanelMaster.Style.Add("cursor", "pointer")
  End Sub

  ''' <summary>
  ''' Does nothing unless the "DigitalCtl" section can be selected. Each lookup passes a key
  ''' together with the field's current value, and stores whatever comes back in that field.
  ''' </summary>
  Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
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
  ''' <summary>
  ''' Builds one behaviour descriptor for "WebClasses.DigitalCtl", bound to this control's client
  ''' ID. It passes the rendered client IDs of the panels and menu items, the configuration strings
  ''' and the current message texts.
  ''' </summary>
  Public Function GetScriptDescriptors() As System.Collections.Generic.IEnumerable(Of System.Web.UI.ScriptDescriptor) Implements System.Web.UI.IScriptControl.GetScriptDescriptors
    ' add script descriptor for ClientBehavior
    Dim descriptor As ScriptBehaviorDescriptor = New ScriptBehaviorDescriptor("WebClasses.DigitalCtl", Me.ClientID)

    ' Uses the same fixed child positions as CreateControlHierarchy. Render has already created
    ' and styled the tree by the time this runs.
    Dim PanelMaster As Panel = CType(Controls(0), Panel)
    Dim pDropDown As Panel = CType(Controls(1), Panel)
    Dim lAll As Label = CType(pDropDown.Controls(0), Label)
    Dim lLoc As Label = CType(pDropDown.Controls(1), Label)
    Dim lProc As Label = CType(pDropDown.Controls(2), Label)
    Dim lVar As Label = CType(pDropDown.Controls(3), Label)
    Dim lWC1 As Label = CType(pDropDown.Controls(4), Label)
    Dim lWC2 As Label = CType(pDropDown.Controls(5), Label)

    ' Client IDs are passed rather than server IDs. In a naming container the rendered id
    ' attribute carries the container's prefix, and the script has to match that.
    descriptor.AddProperty("PanelID", PanelMaster.ClientID)


    descriptor.AddProperty("DropID", pDropDown.ClientID)
    descriptor.AddProperty("LocID", lLoc.ClientID)
    descriptor.AddProperty("ProcID", lProc.ClientID)
    descriptor.AddProperty("VarieID", lVar.ClientID)
    descriptor.AddProperty("AlarmInfoID", lAll.ClientID)
    descriptor.AddProperty("WebCam1ID", lWC1.ClientID)
    descriptor.AddProperty("WebCam2ID", lWC2.ClientID)

    ' Localizzazione, Procedura and Varie are sent as they are, including as "" when unset.
    descriptor.AddProperty("Localizzazione", Localizzazione)
    descriptor.AddProperty("Procedura", Procedura)
    descriptor.AddProperty("Varie", Varie)

    descriptor.AddProperty("InputID", InputID)
    descriptor.AddProperty("WebCam1", WebCam1)
    descriptor.AddProperty("WebCam2", WebCam2)
    descriptor.AddProperty("Path", Me.Path)

    ' These messages are resolved on the server at this moment, so the current language reaches
    ' the client without the script needing any lookup.
    descriptor.AddProperty("LocNonConf", mLocNonConf)
    descriptor.AddProperty("ProcNonConf", mProcNonConf)
    descriptor.AddProperty("VarieNonConf", mVarieNonConf)
    descriptor.AddProperty("WebCam1NonConf", mWebCam1NonConf)
    descriptor.AddProperty("WebCam2NonConf", mWebCam2NonConf)
    descriptor.AddProperty("WebCam1NonDisp", mWebCam1NonDisp)
    descriptor.AddProperty("WebCam2NonDisp", mWebCam2NonDisp)

    ' The interface expects a sequence, so the single descriptor is wrapped in a one-element
    ' array.
    Return New ScriptDescriptor() {descriptor}
  End Function
  ''' <summary>
  ''' Tells the ScriptManager, after registration in OnPreRender, which script to load for this
  ''' behaviour.
  ''' </summary>
  Public Function GetScriptReferences() As System.Collections.Generic.IEnumerable(Of System.Web.UI.ScriptReference) Implements System.Web.UI.IScriptControl.GetScriptReferences
    ' add a ScriptReference for the ClientBehavior library
    Dim reference As ScriptReference = New ScriptReference()
    ' The resource URL is resolved against this control's assembly. The script must be embedded
    ' there as a web resource under exactly this name.
    reference.Path = Page.ClientScript.GetWebResourceUrl(Me.GetType(), "WebClasses.DigitalCtl.js")

    Return New ScriptReference() {reference}
  End Function
End Class
