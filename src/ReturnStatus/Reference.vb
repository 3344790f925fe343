' Calls the income-tax return-status SOAP operation and maps its XML to typed objects.
' returnstatusService posts a getReturnStatusRequest, holding a LoginInfoType and a
' ReturnInputType, to the URL read from application settings and returns the deserialized
' getReturnStatusResponse. The call either blocks in getReturnStatus or goes through
' getReturnStatusAsync, which ends in the getReturnStatusCompleted event carrying
' getReturnStatusCompletedEventArgs. The constructor, the Url setter and the UseDefaultCredentials
' setter share one flag. With it, an endpoint on localhost gets default credentials automatically
' and loses them again when the URL moves elsewhere, unless a caller set them.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ReturnStatus
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.7905"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="returnstatusPortSoap11", [Namespace]:="http://incometaxindiaefiling.gov.in/ditws/ITRVStatus/v_1_0")>  _
    Partial Public Class returnstatusService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for getReturnStatusAsync; it is created on the first async call and
        ''' reused by every later one.
        ''' </summary>
        Private getReturnStatusOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials were switched on automatically for a local
        ''' endpoint; once it is True, the Url setter never touches the credentials again.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = Global.VALLEMEX.My.MySettings.Default.VALLEMEX_ReturnStatus_returnstatusService
            ' Example: a localhost URL on port 8080 has port 8080 and host localhost, so default
            ' credentials are turned on. The flag is then reset to False because the property
            ' setter on the next line has just set it True. Any other URL only sets the flag to
            ' True.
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
                ' Credentials are cleared only when all three conditions hold: the current URL is
                ' local, nobody set credentials explicitly, and the new URL is not local. For
                ' example, moving from localhost on port 8080 to a remote host clears them, while
                ' moving to localhost on port 9000 keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the explicit flag stays False.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The URL is stored only after the check, because the check reads the old value
                ' from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment, even False, counts as explicit and stops the Url setter from
                ' changing credentials later.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised only for calls started by getReturnStatusAsync, and only when a handler is
        ''' attached at completion time.
        ''' </summary>
        Public Event getReturnStatusCompleted As getReturnStatusCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function getReturnStatus(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://incometaxindiaefiling.gov.in/ditws/ITRVStatus/v_1_0")> ByVal getReturnStatusRequest As getReturnStatusRequest) As <System.Xml.Serialization.XmlElementAttribute("getReturnStatusResponse", [Namespace]:="http://incometaxindiaefiling.gov.in/ditws/ITRVStatus/v_1_0")> getReturnStatusResponse
            ' Invoke serializes the request as a bare, literal SOAP body and blocks until the
            ' reply arrives. It throws on a SOAP fault or transport error, and
            ' SystemTPTD.CheckPANWithITD relies on the fault text carried in that exception's
            ' message.
            Dim results() As Object = Me.Invoke("getReturnStatus", New Object() {getReturnStatusRequest})
            ' The array holds the single return value, the deserialized getReturnStatusResponse
            ' element.
            Return CType(results(0),getReturnStatusResponse)
        End Function
        
        Public Overloads Sub getReturnStatusAsync(ByVal getReturnStatusRequest As getReturnStatusRequest)
            Me.getReturnStatusAsync(getReturnStatusRequest, Nothing)
        End Sub
        
        Public Overloads Sub getReturnStatusAsync(ByVal getReturnStatusRequest As getReturnStatusRequest, ByVal userState As Object)
            If (Me.getReturnStatusOperationCompleted Is Nothing) Then
                Me.getReturnStatusOperationCompleted = AddressOf Me.OngetReturnStatusOperationCompleted
            End If
            ' userState is handed back in the event args and is also the key CancelAsync uses to
            ' find this call.
            Me.InvokeAsync("getReturnStatus", New Object() {getReturnStatusRequest}, Me.getReturnStatusOperationCompleted, userState)
        End Sub
        
        Private Sub OngetReturnStatusOperationCompleted(ByVal arg As Object)
            ' getReturnStatusCompletedEvent is the backing delegate VB creates for the event; when
            ' it is Nothing, no handler is listening and the result is dropped.
            If (Not (Me.getReturnStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Errors and cancellation are passed on rather than thrown here; they surface when
                ' a handler reads Result.
                RaiseEvent getReturnStatusCompleted(Me, New getReturnStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels only the pending call that was started with the same userState object.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats a URL as local only when its host is localhost, compared without regard to case,
        ''' and its port is 1024 or higher. Example: localhost on port 8080 gives True, localhost on
        ''' port 80 gives False, and Nothing gives False. A string the Uri constructor cannot parse
        ''' throws instead of returning.
        ''' </summary>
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.8009"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://incometaxindiaefiling.gov.in/ditws/ITRVStatus/v_1_0")>  _
    Partial Public Class getReturnStatusRequest
        
        ''' <summary>
        ''' Both child elements are written without a namespace prefix, while the enclosing request
        ''' element uses the service namespace.
        ''' </summary>
        Private loginInfoField As LoginInfoType
        
        Private returnInputField As ReturnInputType
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property LoginInfo() As LoginInfoType
            Get
                Return Me.loginInfoField
            End Get
            Set
                Me.loginInfoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ReturnInput() As ReturnInputType
            Get
                Return Me.returnInputField
            End Get
            Set
                Me.returnInputField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.8009"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://incometaxindiaefiling.gov.in/ditws/ITRVStatus/v_1_0")>  _
    Partial Public Class LoginInfoType
        
        ''' <summary>
        ''' Sent as plain child elements of LoginInfo in the request body.
        ''' </summary>
        Private userNameField As String
        
        Private passwordField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property userName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.8009"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://incometaxindiaefiling.gov.in/ditws/ITRVStatus/v_1_0")>  _
    Partial Public Class ReturnInputType
        
        Private panNoField As String
        
        ''' <summary>
        ''' The property name is the XML element name, so renaming it changes the element the
        ''' service receives.
        ''' </summary>
        Private asseessmentyearField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property panNo() As String
            Get
                Return Me.panNoField
            End Get
            Set
                Me.panNoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property asseessmentyear() As String
            Get
                Return Me.asseessmentyearField
            End Get
            Set
                Me.asseessmentyearField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.8009"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://incometaxindiaefiling.gov.in/ditws/ITRVStatus/v_1_0")>  _
    Partial Public Class getReturnStatusResponse
        
        ''' <summary>
        ''' Each field stays Nothing when the reply omits its element.
        ''' </summary>
        Private resultField As String
        
        Private ackNoField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property result() As String
            Get
                Return Me.resultField
            End Get
            Set
                Me.resultField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ackNo() As String
            Get
                Return Me.ackNoField
            End Get
            Set
                Me.ackNoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.7905"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class getReturnStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results from the async call; index 0 holds the response.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As getReturnStatusResponse
            Get
                ' Throws the stored error, wrapped, or reports cancellation before the cast, so a
                ' failed call never yields a response.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),getReturnStatusResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handlers of getReturnStatusCompleted must match this signature; the sender is the
    ''' returnstatusService instance.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.7905")>  _
    Public Delegate Sub getReturnStatusCompletedEventHandler(ByVal sender As Object, ByVal e As getReturnStatusCompletedEventArgs)
    
End Namespace
