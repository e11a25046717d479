' Client proxy for a SOAP web service with three operations, each sending a password string, an
' integer blog identifier and an array of measurement records or alarm records, and getting back a
' string. Each operation has a blocking form that calls Invoke and reads the first result. It also
' has an asynchronous form that calls InvokeAsync with a cached callback, and that callback raises
' a public Completed event carrying a typed event-args object. The shadowed Url and
' UseDefaultCredentials properties share one flag. Default credentials, switched on automatically
' only for a localhost endpoint, are switched off again when the address moves away, unless the
' caller set them. cRecord and cAllarme are the XML-serializable shapes carried in the arrays.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ServizioBlog
    
    ''' <summary>
    ''' Proxy bound to the ServiceSoap binding; DebuggerStepThrough makes the debugger step over its
    ''' members rather than into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://www.blogservice.example/IBlogService")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Callback handed to InvokeAsync for InserisciRecord; it stays Nothing until the first
        ''' asynchronous call creates it, and every later call reuses the same delegate.
        ''' </summary>
        Private InserisciRecordOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Same lazily created callback, for InserisciAllarme.
        ''' </summary>
        Private InserisciAllarmeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Same lazily created callback, for UpdateAllarme.
        ''' </summary>
        Private UpdateAllarmeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True when UseDefaultCredentials reflects a caller's choice (or the endpoint was not
        ''' local at construction); False only while the constructor's automatic localhost setting
        ''' is in force, which is the one case the Url setter may undo.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The endpoint comes from application settings, and the assignment runs through the
            ' shadowed Url setter below, not straight into the base class.
            Me.Url = My.MySettings.Default.Ralravik_Telecontrollo_ServizioBlog_Service
            ' A localhost endpoint on port 1024 or higher gets the current Windows credentials
            ' automatically.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must follow the previous line: the shadowed UseDefaultCredentials setter has
                ' just set the flag to True, and resetting it marks the credentials as automatic
                ' so a later Url change can switch them off.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the flag is True, so later Url changes never touch the
                ' credential setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that moving the proxy from a local endpoint to a remote one also
        ''' drops the automatically enabled credentials.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so that the explicit flag is not set to
                    ' True by the shadowed setter.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed so that any assignment by a caller, True or False, is recorded as explicit and
        ''' is then left alone by the Url setter.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event InserisciRecordCompleted As InserisciRecordCompletedEventHandler
        
        '''<remarks/>
        Public Event InserisciAllarmeCompleted As InserisciAllarmeCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateAllarmeCompleted As UpdateAllarmeCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blogservice.example/IBlogService/InserisciRecord", RequestNamespace:="http://www.blogservice.example/IBlogService", ResponseNamespace:="http://www.blogservice.example/IBlogService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function InserisciRecord(ByVal Pass As String, ByVal IDBlog As Integer, ByVal Rec() As cRecord) As String
            ' Blocking SOAP call. The argument array order must match the parameter order of the
            ' web method, and exceptions from the transport or a SOAP fault reach the caller
            ' unchanged.
            Dim results() As Object = Me.Invoke("InserisciRecord", New Object() {Pass, IDBlog, Rec})
            ' With the wrapped parameter style, results(0) is the single return value of the
            ' method.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub InserisciRecordAsync(ByVal Pass As String, ByVal IDBlog As Integer, ByVal Rec() As cRecord)
            ' Convenience overload: runs the call with no user state.
            Me.InserisciRecordAsync(Pass, IDBlog, Rec, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub InserisciRecordAsync(ByVal Pass As String, ByVal IDBlog As Integer, ByVal Rec() As cRecord, ByVal userState As Object)
            ' The delegate is created only once; building a new one on each call would also work
            ' but is not needed.
            If (Me.InserisciRecordOperationCompleted Is Nothing) Then
                Me.InserisciRecordOperationCompleted = AddressOf Me.OnInserisciRecordOperationCompleted
            End If
            ' Returns at once. The completion runs OnInserisciRecordOperationCompleted, and
            ' userState comes back in the event args and is the key CancelAsync uses.
            Me.InvokeAsync("InserisciRecord", New Object() {Pass, IDBlog, Rec}, Me.InserisciRecordOperationCompleted, userState)
        End Sub
        
        Private Sub OnInserisciRecordOperationCompleted(ByVal arg As Object)
            ' InserisciRecordCompletedEvent is the hidden field Visual Basic creates for the
            ' event. When no handler is attached, the result and any error are dropped silently.
            If (Not (Me.InserisciRecordCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The error is not thrown here; it is stored in the args and thrown only when a
                ' handler reads Result.
                RaiseEvent InserisciRecordCompleted(Me, New InserisciRecordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blogservice.example/IBlogService/InserisciAllarme", RequestNamespace:="http://www.blogservice.example/IBlogService", ResponseNamespace:="http://www.blogservice.example/IBlogService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function InserisciAllarme(ByVal Pass As String, ByVal IDBlog As Integer, ByVal All() As cAllarme) As String
            ' Same pattern as InserisciRecord, sending an array of alarm records; results(0) is
            ' the returned string.
            Dim results() As Object = Me.Invoke("InserisciAllarme", New Object() {Pass, IDBlog, All})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub InserisciAllarmeAsync(ByVal Pass As String, ByVal IDBlog As Integer, ByVal All() As cAllarme)
            ' Overload without user state.
            Me.InserisciAllarmeAsync(Pass, IDBlog, All, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub InserisciAllarmeAsync(ByVal Pass As String, ByVal IDBlog As Integer, ByVal All() As cAllarme, ByVal userState As Object)
            If (Me.InserisciAllarmeOperationCompleted Is Nothing) Then
                Me.InserisciAllarmeOperationCompleted = AddressOf Me.OnInserisciAllarmeOperationCompleted
            End If
            ' Completion goes to OnInserisciAllarmeOperationCompleted.
            Me.InvokeAsync("InserisciAllarme", New Object() {Pass, IDBlog, All}, Me.InserisciAllarmeOperationCompleted, userState)
        End Sub
        
        Private Sub OnInserisciAllarmeOperationCompleted(ByVal arg As Object)
            ' Raises the event only when at least one handler is attached.
            If (Not (Me.InserisciAllarmeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent InserisciAllarmeCompleted(Me, New InserisciAllarmeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.blogservice.example/IBlogService/UpdateAllarme", RequestNamespace:="http://www.blogservice.example/IBlogService", ResponseNamespace:="http://www.blogservice.example/IBlogService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateAllarme(ByVal Pass As String, ByVal IDBlog As Integer, ByVal All() As cAllarme) As String
            ' Same call shape as InserisciAllarme but targets the UpdateAllarme method.
            Dim results() As Object = Me.Invoke("UpdateAllarme", New Object() {Pass, IDBlog, All})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateAllarmeAsync(ByVal Pass As String, ByVal IDBlog As Integer, ByVal All() As cAllarme)
            ' Overload without user state.
            Me.UpdateAllarmeAsync(Pass, IDBlog, All, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateAllarmeAsync(ByVal Pass As String, ByVal IDBlog As Integer, ByVal All() As cAllarme, ByVal userState As Object)
            If (Me.UpdateAllarmeOperationCompleted Is Nothing) Then
                Me.UpdateAllarmeOperationCompleted = AddressOf Me.OnUpdateAllarmeOperationCompleted
            End If
            ' Completion goes to OnUpdateAllarmeOperationCompleted.
            Me.InvokeAsync("UpdateAllarme", New Object() {Pass, IDBlog, All}, Me.UpdateAllarmeOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateAllarmeOperationCompleted(ByVal arg As Object)
            ' Raises the event only when at least one handler is attached; otherwise the outcome
            ' is discarded.
            If (Not (Me.UpdateAllarmeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateAllarmeCompleted(Me, New UpdateAllarmeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending asynchronous call started with the same userState; its Completed
            ' event then reports Cancelled.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an address counts as a local development endpoint, which controls
        ''' automatic use of default credentials.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' No address means not local, so the constructor and setter take the non-local
                ' path.
                Return false
            End If
            ' New Uri throws UriFormatException for relative or malformed text, so a bad setting
            ' value makes the constructor fail.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blogservice.example/IBlogService")>  _
    Public Class cRecord
        
        ''' <summary>
        ''' XmlSerializer maps each public property below to an element in the service namespace;
        ''' these private fields only hold the values.
        ''' </summary>
        Private fullAddressField As String
        
        Private umField As String
        
        Private descrField As String
        
        Private valueField As Single
        
        ''' <summary>
        ''' If never set, this holds the default value of Date and is still serialized.
        ''' </summary>
        Private valueDateField As Date
        
        ''' <summary>
        ''' Flag that goes with MaxValue, MaxValueDelay and MaxValueDescr, sent together as one
        ''' upper-limit group.
        ''' </summary>
        Private maxValueEnabledField As Boolean
        
        Private maxValueField As Single
        
        Private maxValueDelayField As Integer
        
        Private maxValueDescrField As String
        
        ''' <summary>
        ''' Flag that goes with MinValue, MinValueDelay and MinValueDescr, sent together as the
        ''' matching lower-limit group.
        ''' </summary>
        Private minValueEnabledField As Boolean
        
        Private minValueField As Single
        
        Private minValueDelayField As Integer
        
        Private minValueDescrField As String
        
        ''' <summary>
        ''' Sent with every record; its effect is decided by the service.
        ''' </summary>
        Private publishToWebField As Boolean
        
        '''<remarks/>
        Public Property FullAddress() As String
            Get
                Return Me.fullAddressField
            End Get
            Set
                Me.fullAddressField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UM() As String
            Get
                Return Me.umField
            End Get
            Set
                Me.umField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Descr() As String
            Get
                Return Me.descrField
            End Get
            Set
                Me.descrField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Value() As Single
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ValueDate() As Date
            Get
                Return Me.valueDateField
            End Get
            Set
                Me.valueDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MaxValueEnabled() As Boolean
            Get
                Return Me.maxValueEnabledField
            End Get
            Set
                Me.maxValueEnabledField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MaxValue() As Single
            Get
                Return Me.maxValueField
            End Get
            Set
                Me.maxValueField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MaxValueDelay() As Integer
            Get
                Return Me.maxValueDelayField
            End Get
            Set
                Me.maxValueDelayField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MaxValueDescr() As String
            Get
                Return Me.maxValueDescrField
            End Get
            Set
                Me.maxValueDescrField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MinValueEnabled() As Boolean
            Get
                Return Me.minValueEnabledField
            End Get
            Set
                Me.minValueEnabledField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MinValue() As Single
            Get
                Return Me.minValueField
            End Get
            Set
                Me.minValueField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MinValueDelay() As Integer
            Get
                Return Me.minValueDelayField
            End Get
            Set
                Me.minValueDelayField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MinValueDescr() As String
            Get
                Return Me.minValueDescrField
            End Get
            Set
                Me.minValueDescrField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PublishToWeb() As Boolean
            Get
                Return Me.publishToWebField
            End Get
            Set
                Me.publishToWebField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.blogservice.example/IBlogService")>  _
    Public Class cAllarme
        
        ''' <summary>
        ''' Serialized the same way as cRecord; FullAddress is the field both types share.
        ''' </summary>
        Private fullAddressField As String
        
        Private alDescrField As String
        
        ''' <summary>
        ''' Start date and value pair with the end date and value further down; unset dates
        ''' serialize as the default value of Date.
        ''' </summary>
        Private alStartDateField As Date
        
        Private alStartValueField As Single
        
        Private alEndDateField As Date
        
        Private alEndValueField As Single
        
        '''<remarks/>
        Public Property FullAddress() As String
            Get
                Return Me.fullAddressField
            End Get
            Set
                Me.fullAddressField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property AlDescr() As String
            Get
                Return Me.alDescrField
            End Get
            Set
                Me.alDescrField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property AlStartDate() As Date
            Get
                Return Me.alStartDateField
            End Get
            Set
                Me.alStartDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property AlStartValue() As Single
            Get
                Return Me.alStartValueField
            End Get
            Set
                Me.alStartValueField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property AlEndDate() As Date
            Get
                Return Me.alEndDateField
            End Get
            Set
                Me.alEndDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property AlEndValue() As Single
            Get
                Return Me.alEndValueField
            End Get
            Set
                Me.alEndValueField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class InserisciRecordCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw SOAP results; element 0 is the string returned by InserisciRecord.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only the proxy in this assembly builds these args, from the
        ''' InvokeCompletedEventArgs of the finished call.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws if the call failed or was cancelled (a TargetInvocationException wrapping
                ' Error, or InvalidOperationException), so handlers should check Error and
                ' Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                ' Safe to index only after the check above, because a failed call may carry no
                ' results.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class InserisciAllarmeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results of the InserisciAllarme call; element 0 is the returned string.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Same guard as for InserisciRecord: throws when Error is set or the call was
                ' cancelled.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace
