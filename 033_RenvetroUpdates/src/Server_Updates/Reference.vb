' Implements a SOAP client for an update-checking web service. The Services class sends a Boolean
' flag and three strings to either of two operations, GetUpdate and GetUpdate2, and returns the
' reply read into an UpdateResult. Each operation can be called synchronously, where Invoke blocks
' and the first element of the results array is cast. It can also be called asynchronously, where
' InvokeAsync later calls a private completion handler that wraps the outcome in a typed
' event-args object and raises the matching Completed event. The endpoint is read from application
' settings at construction. The Url and UseDefaultCredentials setters share one flag, so
' credentials enabled automatically for a local endpoint are turned off again when the address
' moves elsewhere, unless the caller assigned them.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Server_Updates
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServicesSoap", [Namespace]:="https://service.example/Updates")>  _
    Public Class Services
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Delegate to OnGetUpdate2OperationCompleted, created on the first asynchronous call and
        ''' reused by every later one.
        ''' </summary>
        Private GetUpdate2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUpdateOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has assigned UseDefaultCredentials, or when the constructor found a
        ''' non-local endpoint; only while it is False may the Url setter clear credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.Renvetro_Updates_Server_Updates_Services
            ' Only a localhost endpoint on port 1024 or above gets default credentials
            ' automatically, and the flag stays False so that a later move to another host can
            ' undo this.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Any other endpoint keeps the base class's credential setting, and marking it
                ' explicit stops the Url setter from ever clearing it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are cleared only when all three conditions hold: the current address
                ' is local, the credentials were enabled automatically, and the new address is not
                ' local. Example: moving from localhost port 8080 to a remote host turns them off,
                ' but moving from localhost port 8080 to localhost port 9000 keeps them.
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
                ' Any assignment by the caller, even False, sets the flag, so later Url changes
                ' leave credentials alone.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event GetUpdate2Completed As GetUpdate2CompletedEventHandler
        
        Public Event GetUpdateCompleted As GetUpdateCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://service.example/Updates/GetUpdate2", RequestNamespace:="https://service.example/Updates", ResponseNamespace:="https://service.example/Updates", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUpdate2(ByVal Silent As Boolean, ByVal SerialNumber As String, ByVal ProductId As String, ByVal Version As String) As UpdateResult
            ' The array order must match the parameter order, because Invoke serializes the values
            ' by position into the wrapped request element.
            Dim results() As Object = Me.Invoke("GetUpdate2", New Object() {Silent, SerialNumber, ProductId, Version})
            ' The reply's single return value sits at index 0; a SOAP fault is thrown by Invoke
            ' before this cast is reached.
            Return CType(results(0),UpdateResult)
        End Function
        
        Public Overloads Sub GetUpdate2Async(ByVal Silent As Boolean, ByVal SerialNumber As String, ByVal ProductId As String, ByVal Version As String)
            ' Passes Nothing as the user state, so this call cannot be singled out later by
            ' CancelAsync.
            Me.GetUpdate2Async(Silent, SerialNumber, ProductId, Version, Nothing)
        End Sub
        
        Public Overloads Sub GetUpdate2Async(ByVal Silent As Boolean, ByVal SerialNumber As String, ByVal ProductId As String, ByVal Version As String, ByVal userState As Object)
            If (Me.GetUpdate2OperationCompleted Is Nothing) Then
                Me.GetUpdate2OperationCompleted = AddressOf Me.OnGetUpdate2OperationCompleted
            End If
            ' Returns at once; the framework later calls the stored delegate with an
            ' InvokeCompletedEventArgs carrying the results, any error, the cancel flag and this
            ' userState.
            Me.InvokeAsync("GetUpdate2", New Object() {Silent, SerialNumber, ProductId, Version}, Me.GetUpdate2OperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUpdate2OperationCompleted(ByVal arg As Object)
            ' GetUpdate2CompletedEvent is the backing field the language declares for the event;
            ' when no handler is attached, no event arguments are built.
            If (Not (Me.GetUpdate2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The error and cancel flag are passed through unexamined; a failure only surfaces
                ' when a handler reads Result.
                RaiseEvent GetUpdate2Completed(Me, New GetUpdate2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://service.example/Updates/GetUpdate", RequestNamespace:="https://service.example/Updates", ResponseNamespace:="https://service.example/Updates", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUpdate(ByVal Silent As Boolean, ByVal SerialNumber As String, ByVal ProductId As String, ByVal Version As String) As UpdateResult
            ' Same pattern as GetUpdate2, differing only in the operation name and SOAP action.
            Dim results() As Object = Me.Invoke("GetUpdate", New Object() {Silent, SerialNumber, ProductId, Version})
            Return CType(results(0),UpdateResult)
        End Function
        
        Public Overloads Sub GetUpdateAsync(ByVal Silent As Boolean, ByVal SerialNumber As String, ByVal ProductId As String, ByVal Version As String)
            Me.GetUpdateAsync(Silent, SerialNumber, ProductId, Version, Nothing)
        End Sub
        
        ''' <summary>
        ''' Mirrors GetUpdate2Async, with its own delegate field, handler and event.
        ''' </summary>
        Public Overloads Sub GetUpdateAsync(ByVal Silent As Boolean, ByVal SerialNumber As String, ByVal ProductId As String, ByVal Version As String, ByVal userState As Object)
            If (Me.GetUpdateOperationCompleted Is Nothing) Then
                Me.GetUpdateOperationCompleted = AddressOf Me.OnGetUpdateOperationCompleted
            End If
            Me.InvokeAsync("GetUpdate", New Object() {Silent, SerialNumber, ProductId, Version}, Me.GetUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUpdateCompleted(Me, New GetUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which cancels the pending asynchronous call started with the
        ''' same userState object.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A null or empty address counts as not local and is never parsed.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed address makes the Uri constructor throw instead of returning
            ' False.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Holds the data returned by both operations; XmlSerializer fills the public properties from
    ''' elements in the service namespace, and any element missing from the reply leaves its default
    ''' of False, Nothing or 0.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1433"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://service.example/Updates")>  _
    Public Class UpdateResult
        
        Private availableField As Boolean
        
        Private messageField As String
        
        Private versionField As String
        
        Private urlField As String
        
        Private sizeField As Integer
        
        Public Property Available() As Boolean
            Get
                Return Me.availableField
            End Get
            Set
                Me.availableField = value
            End Set
        End Property
        
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property
        
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        Public Property Url() As String
            Get
                Return Me.urlField
            End Get
            Set
                Me.urlField = value
            End Set
        End Property
        
        Public Property Size() As Integer
            Get
                Return Me.sizeField
            End Get
            Set
                Me.sizeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the raw results array of a finished GetUpdate2 call, while the base class keeps the
    ''' error, the cancel flag and the user state.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUpdate2CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As UpdateResult
            Get
                ' Throws if the call failed or was cancelled: a TargetInvocationException wraps
                ' the error, and cancellation raises InvalidOperationException, so the cast below
                ' runs only on success.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),UpdateResult)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same shape as GetUpdate2CompletedEventArgs, but raised for GetUpdate.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUpdateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As UpdateResult
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),UpdateResult)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for GetUpdate2Completed; the sender is the Services instance that started
    ''' the call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub GetUpdate2CompletedEventHandler(ByVal sender As Object, ByVal e As GetUpdate2CompletedEventArgs)
    
    ''' <summary>
    ''' Handler signature for GetUpdateCompleted, raised from OnGetUpdateOperationCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub GetUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As GetUpdateCompletedEventArgs)
    
End Namespace
