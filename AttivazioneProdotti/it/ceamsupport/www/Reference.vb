' Acts as a SOAP client for a remote activation service, with two operations that each send five
' strings and return one string. Each operation can be called synchronously through Invoke, or
' asynchronously through InvokeAsync with a completion event. The endpoint comes from application
' settings at construction. The Url and UseDefaultCredentials properties share a flag so that
' default credentials are switched on automatically only for a localhost endpoint on port 1024 or
' higher, and switched off again when the Url moves elsewhere, unless a caller set them.
' Asynchronous results pass from a cached callback into typed event args, whose Result rethrows
' any failure.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace it.ceamsupport.www

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://www.Ceamsupport.it")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Created on the first asynchronous call and reused after that. InvokeAsync calls it when
        ''' the request finishes.
        ''' </summary>
        Private AttivaProdottoOperationCompleted As System.Threading.SendOrPostCallback

        Private AttivaProdottoLicenzaOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' While false, the Url setter may turn default credentials back off. Once true, it leaves
        ''' them alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            Me.Url = Global.AttivazioneProdotti.My.MySettings.Default.AttivazioneProdotti_it_ceamsupport_www_Service
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' MyBase.Url is tested before it is overwritten. For example, with the current Url
                ' on localhost:8080, the flag false, and a new Url on another host, default
                ' credentials are turned off. A move to localhost on port 80 also counts as
                ' leaving, because the port is below 1024.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property

        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment, even of the current value, fixes the credential mode for later
                ' Url changes.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        Public Event AttivaProdottoCompleted As AttivaProdottoCompletedEventHandler

        Public Event AttivaProdottoLicenzaCompleted As AttivaProdottoLicenzaCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.Ceamsupport.it/AttivaProdotto", RequestNamespace:="http://www.Ceamsupport.it", ResponseNamespace:="http://www.Ceamsupport.it", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AttivaProdotto(ByVal NumSerie As String, ByVal CodAtt As String, ByVal Nome As String, ByVal Azienda As String, ByVal Pass As String) As String
            ' The five arguments are sent in this order as the wrapped request elements. The
            ' reply's single return value is element 0, cast to String.
            Dim results() As Object = Me.Invoke("AttivaProdotto", New Object() {NumSerie, CodAtt, Nome, Azienda, Pass})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub AttivaProdottoAsync(ByVal NumSerie As String, ByVal CodAtt As String, ByVal Nome As String, ByVal Azienda As String, ByVal Pass As String)
            Me.AttivaProdottoAsync(NumSerie, CodAtt, Nome, Azienda, Pass, Nothing)
        End Sub

        Public Overloads Sub AttivaProdottoAsync(ByVal NumSerie As String, ByVal CodAtt As String, ByVal Nome As String, ByVal Azienda As String, ByVal Pass As String, ByVal userState As Object)
            ' The delegate is built only once, so repeated calls share one callback instance.
            If (Me.AttivaProdottoOperationCompleted Is Nothing) Then
                Me.AttivaProdottoOperationCompleted = AddressOf Me.OnAttivaProdottoOperationCompleted
            End If
            ' userState is passed back in the completion event and is also the key that
            ' CancelAsync uses to cancel this call.
            Me.InvokeAsync("AttivaProdotto", New Object() {NumSerie, CodAtt, Nome, Azienda, Pass}, Me.AttivaProdottoOperationCompleted, userState)
        End Sub

        Private Sub OnAttivaProdottoOperationCompleted(ByVal arg As Object)
            ' Tests the implicit backing field of the event. When no handler is attached, the
            ' completed result is silently dropped.
            If (Not (Me.AttivaProdottoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A failure or cancellation is not thrown here. It travels inside the event args
                ' and only surfaces when the handler reads Result.
                RaiseEvent AttivaProdottoCompleted(Me, New AttivaProdottoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.Ceamsupport.it/AttivaProdottoLicenza", RequestNamespace:="http://www.Ceamsupport.it", ResponseNamespace:="http://www.Ceamsupport.it", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AttivaProdottoLicenza(ByVal NumSerie As String, ByVal CodAtt As String, ByVal Nome As String, ByVal Azienda As String, ByVal Pass As String) As String
            ' Same request shape as AttivaProdotto, but under its own operation name and SOAP
            ' action.
            Dim results() As Object = Me.Invoke("AttivaProdottoLicenza", New Object() {NumSerie, CodAtt, Nome, Azienda, Pass})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub AttivaProdottoLicenzaAsync(ByVal NumSerie As String, ByVal CodAtt As String, ByVal Nome As String, ByVal Azienda As String, ByVal Pass As String)
            Me.AttivaProdottoLicenzaAsync(NumSerie, CodAtt, Nome, Azienda, Pass, Nothing)
        End Sub

        Public Overloads Sub AttivaProdottoLicenzaAsync(ByVal NumSerie As String, ByVal CodAtt As String, ByVal Nome As String, ByVal Azienda As String, ByVal Pass As String, ByVal userState As Object)
            If (Me.AttivaProdottoLicenzaOperationCompleted Is Nothing) Then
                Me.AttivaProdottoLicenzaOperationCompleted = AddressOf Me.OnAttivaProdottoLicenzaOperationCompleted
            End If
            Me.InvokeAsync("AttivaProdottoLicenza", New Object() {NumSerie, CodAtt, Nome, Azienda, Pass}, Me.AttivaProdottoLicenzaOperationCompleted, userState)
        End Sub

        Private Sub OnAttivaProdottoLicenzaOperationCompleted(ByVal arg As Object)
            ' As with the other operation, the event is raised only when a handler is attached.
            If (Not (Me.AttivaProdottoLicenzaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AttivaProdottoLicenzaCompleted(Me, New AttivaProdottoLicenzaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Cancels only the pending call whose userState matches the one given.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AttivaProdottoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the whole response array, of which only element 0 is read.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Throws if the call failed, wrapping its Error, or if it was cancelled. So
                ' reading Result in a handler must be guarded.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AttivaProdottoLicenzaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Mirrors the other args class: the base keeps the error, cancellation and userState, and
        ''' the raw results are kept here.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' As above, a failed or cancelled call throws here instead of returning a value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Handlers attached to AttivaProdottoCompleted must match this signature. The sender is the
    ''' client instance.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub AttivaProdottoCompletedEventHandler(ByVal sender As Object, ByVal e As AttivaProdottoCompletedEventArgs)

    ''' <summary>
    ''' Handlers attached to AttivaProdottoLicenzaCompleted must match this signature and receive
    ''' the typed args carrying the string result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub AttivaProdottoLicenzaCompletedEventHandler(ByVal sender As Object, ByVal e As AttivaProdottoLicenzaCompletedEventArgs)
End Namespace
