' Acts as a SOAP client for a remote redirect service's GetUrl operation, which takes a URL and a
' serial number and returns a string. The synchronous call goes through Invoke. The asynchronous
' call goes through InvokeAsync, and OnGetUrlOperationCompleted handles completion and raises
' GetUrlCompleted with a GetUrlCompletedEventArgs that wraps the response array. The endpoint is
' read from application settings at construction. The Url and UseDefaultCredentials setters share
' the useDefaultCredentialsSetExplicitly flag, so credentials that were switched on automatically
' for a localhost endpoint are switched off again when the client moves to a non-local one.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Server_Redirect
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServicesSoap", [Namespace]:="https://services.example/Redirect/")>  _
    Public Class Services
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first asynchronous call and reused for every later one.
        ''' </summary>
        Private GetUrlOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Becomes true once the credential choice counts as deliberate, either set through
        ''' UseDefaultCredentials or decided for a non-local starting endpoint; while false, the Url
        ''' setter may reset credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            Me.Url = Global.Renvetro.Core.Windows.My.MySettings.Default.Renvetro_Core_Windows_Server_Redirect_Services
            ' For a localhost endpoint on port 1024 or higher, default credentials are enabled but
            ' marked as automatic, so a later move to a remote Url undoes them.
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
                ' Example: starting at localhost on port 8080 with automatic credentials,
                ' assigning a remote host turns UseDefaultCredentials off. It writes MyBase
                ' directly so the flag stays false. If the caller had set the property,
                ' credentials are left as they are.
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
                ' Any assignment, even False, marks the choice as explicit, which stops the Url
                ' setter from overriding it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event GetUrlCompleted As GetUrlCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://services.example/Redirect/GetUrl", RequestNamespace:="https://services.example/Redirect/", ResponseNamespace:="https://services.example/Redirect/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUrl(ByVal [Url] As String, ByVal SerialNumber As String) As String
            ' Invoke returns the response parts as an array, and the first element is the string
            ' result.
            Dim results() As Object = Me.Invoke("GetUrl", New Object() {[Url], SerialNumber})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetUrlAsync(ByVal [Url] As String, ByVal SerialNumber As String)
            Me.GetUrlAsync([Url], SerialNumber, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetUrlAsync(ByVal [Url] As String, ByVal SerialNumber As String, ByVal userState As Object)
            If (Me.GetUrlOperationCompleted Is Nothing) Then
                Me.GetUrlOperationCompleted = AddressOf Me.OnGetUrlOperationCompleted
            End If
            Me.InvokeAsync("GetUrl", New Object() {[Url], SerialNumber}, Me.GetUrlOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUrlOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, the completion is dropped without reading the arguments.
            If (Not (Me.GetUrlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUrlCompleted(Me, New GetUrlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Null or empty counts as not local, so the caller treats the endpoint as remote.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A non-empty string that is not an absolute URI makes the Uri constructor throw, and
            ' the exception leaves the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Example: LOCALHOST on port 8080 is local because the host match ignores case, while
            ' localhost on port 80 is not.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub GetUrlCompletedEventHandler(ByVal sender As Object, ByVal e As GetUrlCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUrlCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws the call's stored exception, or reports cancellation, before the results
                ' are read, so Result is only usable after a successful call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
