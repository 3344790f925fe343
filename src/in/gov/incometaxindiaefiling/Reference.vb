' Calls the older ITR-V status SOAP operation, which takes only a PAN and an assessment year and
' replies with a single result string. itrvstatusService posts a getITRVStatusRequest to the URL
' from application settings and returns the deserialized getITRVStatusResponse. The call either
' blocks in getITRVStatus or goes through getITRVStatusAsync, whose completion raises
' getITRVStatusCompleted with getITRVStatusCompletedEventArgs. One flag is shared by the
' constructor and the Url and UseDefaultCredentials setters. It decides whether default
' credentials switched on for a localhost endpoint are switched off again when the URL moves to
' another host.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace [in].gov.incometaxindiaefiling
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="itrvstatusPortSoap11", [Namespace]:="http://incometaxindiaefiling.gov.in/ditws/ITRVStatus/v_1_0")>  _
    Partial Public Class itrvstatusService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first async call and reused afterwards.
        ''' </summary>
        Private getITRVStatusOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while credentials were enabled automatically for a local endpoint.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = Global.VALLEMEX.My.MySettings.Default.LORSAVIA_in_gov_incometaxindiaefiling_itrvstatusService
            ' The property setter on the next line marks the flag True, so it is reset to False
            ' afterwards to record that the choice was automatic.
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
                ' Clears default credentials only when leaving a local URL for a non-local one and
                ' no caller has set them. For example, a localhost URL on port 8080 replaced by a
                ' remote host clears them.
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
                ' Even setting False counts as explicit and freezes the Url setter's behaviour.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event getITRVStatusCompleted As getITRVStatusCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function getITRVStatus(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://incometaxindiaefiling.gov.in/ditws/ITRVStatus/v_1_0")> ByVal getITRVStatusRequest As getITRVStatusRequest) As <System.Xml.Serialization.XmlElementAttribute("getITRVStatusResponse", [Namespace]:="http://incometaxindiaefiling.gov.in/ditws/ITRVStatus/v_1_0")> getITRVStatusResponse
            ' Blocks until the reply arrives; a SOAP fault or transport error is thrown as an
            ' exception, which SystemTPTD.CheckPANWithITDOld reads by its message.
            Dim results() As Object = Me.Invoke("getITRVStatus", New Object() {getITRVStatusRequest})
            Return CType(results(0),getITRVStatusResponse)
        End Function
        
        Public Overloads Sub getITRVStatusAsync(ByVal getITRVStatusRequest As getITRVStatusRequest)
            Me.getITRVStatusAsync(getITRVStatusRequest, Nothing)
        End Sub
        
        Public Overloads Sub getITRVStatusAsync(ByVal getITRVStatusRequest As getITRVStatusRequest, ByVal userState As Object)
            If (Me.getITRVStatusOperationCompleted Is Nothing) Then
                Me.getITRVStatusOperationCompleted = AddressOf Me.OngetITRVStatusOperationCompleted
            End If
            ' userState comes back in the event args and lets CancelAsync target this call.
            Me.InvokeAsync("getITRVStatus", New Object() {getITRVStatusRequest}, Me.getITRVStatusOperationCompleted, userState)
        End Sub
        
        Private Sub OngetITRVStatusOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the completed result is discarded.
            If (Not (Me.getITRVStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getITRVStatusCompleted(Me, New getITRVStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels only the pending call that was started with the same userState.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' True only for host localhost, in any case, on port 1024 or above: port 8080 gives True
        ''' and port 80 gives False. Nothing gives False, and an unparsable URL makes the Uri
        ''' constructor throw.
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://incometaxindiaefiling.gov.in/ditws/ITRVStatus/v_1_0")>  _
    Partial Public Class getITRVStatusRequest
        
        ''' <summary>
        ''' PAN and AssessmentYear are written as unqualified child elements of the request element,
        ''' which is in the service namespace.
        ''' </summary>
        Private pANField As String
        
        Private assessmentYearField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property PAN() As String
            Get
                Return Me.pANField
            End Get
            Set
                Me.pANField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property AssessmentYear() As String
            Get
                Return Me.assessmentYearField
            End Get
            Set
                Me.assessmentYearField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4927"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://incometaxindiaefiling.gov.in/ditws/ITRVStatus/v_1_0")>  _
    Partial Public Class getITRVStatusResponse
        
        ''' <summary>
        ''' Stays Nothing when the reply has no result element.
        ''' </summary>
        Private resultField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property result() As String
            Get
                Return Me.resultField
            End Get
            Set
                Me.resultField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class getITRVStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As getITRVStatusResponse
            Get
                ' Throws for a failed or cancelled call before the cast, so no response is read
                ' from an error.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),getITRVStatusResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handlers receive the itrvstatusService instance as the sender.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")>  _
    Public Delegate Sub getITRVStatusCompletedEventHandler(ByVal sender As Object, ByVal e As getITRVStatusCompletedEventArgs)
    
End Namespace
