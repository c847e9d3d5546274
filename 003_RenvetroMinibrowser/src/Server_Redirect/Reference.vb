' SOAP client for the redirect service, which exposes a single GetUrl operation callable
' synchronously or asynchronously. The constructor reads the endpoint from application settings.
' The shadowed Url and UseDefaultCredentials properties track whether credentials were chosen
' explicitly, so default credentials enabled only because the endpoint was a local one are
' switched off when the endpoint moves elsewhere. For async calls, GetUrlAsync goes through
' InvokeAsync to OnGetUrlOperationCompleted, which raises GetUrlCompleted with a
' GetUrlCompletedEventArgs.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Server_Redirect
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServicesSoap", [Namespace]:="https://services.example/Redirect/")>  _
    Partial Public Class Services
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created once, on the first GetUrlAsync call, and reused for later calls.
        ''' </summary>
        Private GetUrlOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when the constructor enabled default credentials itself because the endpoint
        ''' was local.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' This goes through the shadowed Url setter; the base Url is still empty here, so no
            ' credential change happens.
            Me.Url = Global.Renvetro.Minibrowser.My.MySettings.Default.Renvetro_Minibrowser_Server_Redirect_RedirectionService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Order matters here: the shadowed setter marks the choice as explicit, and the
                ' next line clears that mark again.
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
                ' Any caller assignment counts as explicit, so later Url changes leave credentials
                ' alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event GetUrlCompleted As GetUrlCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://services.example/Redirect/GetUrl", RequestNamespace:="https://services.example/Redirect/", ResponseNamespace:="https://services.example/Redirect/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUrl(ByVal Url As String, ByVal SerialNumber As String) As String
            ' Invokes the operation by name with arguments in declared order; results(0) holds the
            ' returned string.
            Dim results() As Object = Me.Invoke("GetUrl", New Object() {Url, SerialNumber})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetUrlAsync(ByVal Url As String, ByVal SerialNumber As String)
            Me.GetUrlAsync(Url, SerialNumber, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetUrlAsync(ByVal Url As String, ByVal SerialNumber As String, ByVal userState As Object)
            If (Me.GetUrlOperationCompleted Is Nothing) Then
                Me.GetUrlOperationCompleted = AddressOf Me.OnGetUrlOperationCompleted
            End If
            ' The callback is passed with userState; completion arrives on
            ' OnGetUrlOperationCompleted.
            Me.InvokeAsync("GetUrl", New Object() {Url, SerialNumber}, Me.GetUrlOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUrlOperationCompleted(ByVal arg As Object)
            ' The event is raised only when it has subscribers.
            If (Not (Me.GetUrlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUrlCompleted(Me, New GetUrlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending async call started with the same userState.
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
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetUrlCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw invoke results; Result exposes only the first element.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws if the call failed or was cancelled, so results is read only after a
                ' successful call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub GetUrlCompletedEventHandler(ByVal sender As Object, ByVal e As GetUrlCompletedEventArgs)
    
End Namespace
