' Outputs an empty composite element and sends a client-side behaviour "WebClasses.GraphCtl" the
' settings it needs, presumably to draw the graph in the browser. Every setting is a ViewState
' string that defaults to "" and is passed on unchanged. The only fixed values are a height of 400
' and a width of 900. OnPreRender stores the page's ScriptManager and registers the control, and
' Render then uses that manager to emit the descriptor, so that order is required.
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Public Class GraphCtl : Inherits CompositeControl : Implements IScriptControl

  ''' <summary>
  ''' Assigned in OnPreRender and used in Render. It stays Nothing in design mode, where Render
  ''' skips it.
  ''' </summary>
  Dim sm As ScriptManager

  ''' <summary>
  ''' The ID properties are passed to the script as given, without any ClientID translation. They
  ''' must already match the id attributes of elements present in the page.
  ''' </summary>
  Public Property PanelID() As String
    Get
      Dim o As Object = ViewState("PanelID")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("PanelID") = value
    End Set
  End Property

  Public Property Ch1Id() As String
    Get
      Dim o As Object = ViewState("Ch1Id")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("Ch1Id") = value
    End Set
  End Property

  Public Property Ch2Id() As String
    Get
      Dim o As Object = ViewState("Ch2Id")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("Ch2Id") = value
    End Set
  End Property
  Public Property Ch3Id() As String
    Get
      Dim o As Object = ViewState("Ch3Id")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("Ch3Id") = value
    End Set
  End Property


  ''' <summary>
  ''' The three channel value sets are opaque strings here. Any parsing or validation is left to the
  ''' client script.
  ''' </summary>
  Public Property Ch1Values() As String
    Get
      Dim o As Object = ViewState("Ch1Values")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("Ch1Values") = value
    End Set
  End Property

  Public Property Ch2Values() As String
    Get
      Dim o As Object = ViewState("Ch2Values")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("Ch2Values") = value
    End Set
  End Property
  Public Property Ch3Values() As String
    Get
      Dim o As Object = ViewState("Ch3Values")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("Ch3Values") = value
    End Set
  End Property

  Public Property LabDataId() As String
    Get
      Dim o As Object = ViewState("LabDataId")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("LabDataId") = value
    End Set
  End Property
  
  
  Public Property IndOrId() As String
    Get
      Dim o As Object = ViewState("IndOrId")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("IndOrId") = value
    End Set
  End Property
  Public Property IndVerId() As String
    Get
      Dim o As Object = ViewState("IndVerId")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("IndVerId") = value
    End Set
  End Property
 
  ''' <summary>
  ''' BackCol, Zoom, Inizio, Format and TimeSeparator are all strings. Their content is not checked
  ''' on the server and goes straight to the matching descriptor property.
  ''' </summary>
  Public Property BackCol() As String
    Get
      Dim o As Object = ViewState("BackCol")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("BackCol") = value
    End Set
  End Property
  Public Property Zoom() As String
    Get
      Dim o As Object = ViewState("Zoom")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("Zoom") = value
    End Set
  End Property
  Public Property Inizio() As String
    Get
      Dim o As Object = ViewState("Inizio")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("Inizio") = value
    End Set
  End Property
  Public Property Format() As String
    Get
      Dim o As Object = ViewState("Format")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("Format") = value
    End Set
  End Property
  Public Property TimeSeparator() As String
    Get
      Dim o As Object = ViewState("TimeSeparator")
      If o Is Nothing Then
        Return ""
      Else
        Return o.ToString
      End If
    End Get
    Set(ByVal value As String)
      ViewState("TimeSeparator") = value
    End Set
  End Property

  ''' <summary>
  ''' Registration must happen in PreRender so that the ScriptManager asks for GetScriptReferences
  ''' and later accepts the descriptors in Render. A page without a ScriptManager fails here.
  ''' </summary>
  Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
    If Not DesignMode Then
      ' Test for ScriptManager and register if it exists
      sm = ScriptManager.GetCurrent(Page)

      If sm Is Nothing Then
        Throw New HttpException("A ScriptManager control must exist on the current page.")
      End If

      sm.RegisterScriptControl(Of GraphCtl)(Me)
    End If

    MyBase.OnPreRender(e)
  End Sub

  ''' <summary>
  ''' The control creates no child controls, so the base render writes only this control's own
  ''' element. The client behaviour attaches to that element through its ClientID.
  ''' </summary>
  Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
    ' Register the control to allow for script discovery
    If Not DesignMode Then
      sm.RegisterScriptDescriptors(Me)
    End If

    MyBase.Render(writer)
  End Sub

  ''' <summary>
  ''' Creates a single descriptor bound to this control's ClientID. Several property names differ
  ''' from the server names: PanelID goes out as GraphID, IndOrId as IndOr, IndVerId as IndVer and
  ''' LabDataId as lData.
  ''' </summary>
  Public Function GetScriptDescriptors() As System.Collections.Generic.IEnumerable(Of System.Web.UI.ScriptDescriptor) Implements System.Web.UI.IScriptControl.GetScriptDescriptors
    ' add script descriptor for ClientBehavior
    Dim descriptor As ScriptBehaviorDescriptor = New ScriptBehaviorDescriptor("WebClasses.GraphCtl", Me.ClientID)

    descriptor.AddProperty("GraphID", PanelID)
    descriptor.AddProperty("Ch1Id", Ch1Id)
    descriptor.AddProperty("Ch2Id", Ch2Id)
    descriptor.AddProperty("Ch3Id", Ch3Id)
    descriptor.AddProperty("IndOr", IndOrId)
    descriptor.AddProperty("IndVer", IndVerId)

    descriptor.AddProperty("lData", LabDataId)

    ' Height and width are fixed at 400 and 900 for every instance, and no property can change
    ' them.
    descriptor.AddProperty("height", 400)
    descriptor.AddProperty("width", 900)

    descriptor.AddProperty("backcolor", BackCol)

    descriptor.AddProperty("Ch1Values", Ch1Values)
    descriptor.AddProperty("Ch2Values", Ch2Values)
    descriptor.AddProperty("Ch3Values", Ch3Values)

    descriptor.AddProperty("Zoom", Zoom)
    descriptor.AddProperty("Inizio", Inizio)
    descriptor.AddProperty("Format", Format)
    descriptor.AddProperty("TimeSeparator", TimeSeparator)

    Return New ScriptDescriptor() {descriptor}
  End Function

  ''' <summary>
  ''' Points the ScriptManager to the behaviour script. The script must be embedded as a web
  ''' resource named "WebClasses.GraphCtl.js" in the assembly of this control's type.
  ''' </summary>
  Public Function GetScriptReferences() As System.Collections.Generic.IEnumerable(Of System.Web.UI.ScriptReference) Implements System.Web.UI.IScriptControl.GetScriptReferences
    ' add a ScriptReference for the ClientBehavior library
    Dim reference As ScriptReference = New ScriptReference()
    reference.Path = Page.ClientScript.GetWebResourceUrl(Me.GetType(), "WebClasses.GraphCtl.js")

    Return New ScriptReference() {reference}
  End Function
End Class
