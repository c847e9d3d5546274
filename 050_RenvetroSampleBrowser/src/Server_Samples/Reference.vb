' Acts as a client for a SOAP web service with three operations, each taking three strings:
' fetching a last saved id, an XML element and a download address. Each operation has two forms.
' The blocking form calls Invoke and casts the first response part. The async form calls
' InvokeAsync with a callback that is created once and cached; that callback wraps the base
' class's completion args in a typed args class and raises the matching Completed event. The Url
' and UseDefaultCredentials properties hide the base ones so the class can track whether
' credentials were chosen by the caller or switched on automatically for a localhost endpoint.
Option Strict Off
Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Server_Samples
    
    ''' <summary>
    ''' The endpoint is read from the application's default settings in the constructor, and the
    ''' binding and method attributes fix the SOAP actions and message namespaces each call uses.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServicesSoap", [Namespace]:="https://service.example/samples")>  _
    Public Class Services
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' These callback fields start as Nothing and are filled by the first async call of their
        ''' operation, so every later call reuses the same delegate.
        ''' </summary>
        Private GetLastSavedIdOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSamplesXmlOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDownloadUrlOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials were switched on automatically for a localhost
        ''' endpoint; any assignment through the UseDefaultCredentials property sets it True, and
        ''' the Url setter reads it to decide whether to clear credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Goes through the hiding Url setter rather than straight to the base property.
            Me.Url = My.MySettings.Default.Renvetro_SampleBrowser_Server_Samples_Browser
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must come after the line above, whose property setter marks the flag True;
                ' resetting it records that the credentials were not the caller's choice.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint counts as explicitly configured, so later Url changes never
                ' clear credentials for this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' The check reads the old address from MyBase.Url before the new one is stored,
                ' e.g. moving from localhost port 8080 to another host turns off automatic
                ' credentials, while moving between two localhost ports, or after the caller set
                ' credentials, leaves them alone.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Every set, including the one in the constructor, marks the credentials as explicitly
        ''' chosen, which stops the Url setter from clearing them afterwards.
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
        
        ''' <summary>
        ''' Each Completed event is raised only when a handler is attached; with none attached the
        ''' finished result is dropped.
        ''' </summary>
        Public Event GetLastSavedIdCompleted As GetLastSavedIdCompletedEventHandler
        
        Public Event GetSamplesXmlCompleted As GetSamplesXmlCompletedEventHandler
        
        Public Event GetDownloadUrlCompleted As GetDownloadUrlCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://service.example/samples/GetLastSavedId", RequestNamespace:="https://service.example/samples", ResponseNamespace:="https://service.example/samples", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLastSavedId(ByVal ProductCode As String, ByVal EditionIds As String, ByVal SerialNumber As String) As String
            Dim results() As Object = Me.Invoke("GetLastSavedId", New Object() {ProductCode, EditionIds, SerialNumber})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the user state, so concurrent calls made this way cannot be told apart
        ''' in the completed handler.
        ''' </summary>
        Public Overloads Sub GetLastSavedIdAsync(ByVal ProductCode As String, ByVal EditionIds As String, ByVal SerialNumber As String)
            Me.GetLastSavedIdAsync(ProductCode, EditionIds, SerialNumber, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once; the result later arrives through GetLastSavedIdCompleted, carrying
        ''' userState so the caller can match it to this request.
        ''' </summary>
        Public Overloads Sub GetLastSavedIdAsync(ByVal ProductCode As String, ByVal EditionIds As String, ByVal SerialNumber As String, ByVal userState As Object)
            If (Me.GetLastSavedIdOperationCompleted Is Nothing) Then
                Me.GetLastSavedIdOperationCompleted = AddressOf Me.OnGetLastSavedIdOperationCompleted
            End If
            Me.InvokeAsync("GetLastSavedId", New Object() {ProductCode, EditionIds, SerialNumber}, Me.GetLastSavedIdOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the base class's InvokeCompletedEventArgs and copies its results, error,
        ''' cancellation flag and user state into the typed args, so the error is rethrown only when
        ''' a handler reads Result.
        ''' </summary>
        Private Sub OnGetLastSavedIdOperationCompleted(ByVal arg As Object)
            ' GetLastSavedIdCompletedEvent is the hidden backing field Visual Basic creates for
            ' the event; checking it avoids building args when no handler is attached.
            If (Not (Me.GetLastSavedIdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLastSavedIdCompleted(Me, New GetLastSavedIdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://service.example/samples/GetSamplesXml", RequestNamespace:="https://service.example/samples", ResponseNamespace:="https://service.example/samples", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSamplesXml(ByVal ProductCode As String, ByVal EditionIds As String, ByVal SerialNumber As String) As System.Xml.XmlElement
            Dim results() As Object = Me.Invoke("GetSamplesXml", New Object() {ProductCode, EditionIds, SerialNumber})
            Return CType(results(0),System.Xml.XmlElement)
        End Function
        
        Public Overloads Sub GetSamplesXmlAsync(ByVal ProductCode As String, ByVal EditionIds As String, ByVal SerialNumber As String)
            Me.GetSamplesXmlAsync(ProductCode, EditionIds, SerialNumber, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once; the XmlElement arrives through GetSamplesXmlCompleted.
        ''' </summary>
        Public Overloads Sub GetSamplesXmlAsync(ByVal ProductCode As String, ByVal EditionIds As String, ByVal SerialNumber As String, ByVal userState As Object)
            If (Me.GetSamplesXmlOperationCompleted Is Nothing) Then
                Me.GetSamplesXmlOperationCompleted = AddressOf Me.OnGetSamplesXmlOperationCompleted
            End If
            Me.InvokeAsync("GetSamplesXml", New Object() {ProductCode, EditionIds, SerialNumber}, Me.GetSamplesXmlOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSamplesXmlOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSamplesXmlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSamplesXmlCompleted(Me, New GetSamplesXmlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://service.example/samples/GetDownloadUrl", RequestNamespace:="https://service.example/samples", ResponseNamespace:="https://service.example/samples", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDownloadUrl(ByVal EditionId As String, ByVal Filename As String, ByVal SerialNumber As String) As String
            Dim results() As Object = Me.Invoke("GetDownloadUrl", New Object() {EditionId, Filename, SerialNumber})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetDownloadUrlAsync(ByVal EditionId As String, ByVal Filename As String, ByVal SerialNumber As String)
            Me.GetDownloadUrlAsync(EditionId, Filename, SerialNumber, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once; the result arrives through GetDownloadUrlCompleted.
        ''' </summary>
        Public Overloads Sub GetDownloadUrlAsync(ByVal EditionId As String, ByVal Filename As String, ByVal SerialNumber As String, ByVal userState As Object)
            If (Me.GetDownloadUrlOperationCompleted Is Nothing) Then
                Me.GetDownloadUrlOperationCompleted = AddressOf Me.OnGetDownloadUrlOperationCompleted
            End If
            Me.InvokeAsync("GetDownloadUrl", New Object() {EditionId, Filename, SerialNumber}, Me.GetDownloadUrlOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDownloadUrlOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDownloadUrlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDownloadUrlCompleted(Me, New GetDownloadUrlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels a pending async call started with the same userState object; its Completed event
        ''' then reports Cancelled and reading Result throws.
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetLastSavedIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSamplesXmlCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlElement
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlElement)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetDownloadUrlCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub GetLastSavedIdCompletedEventHandler(ByVal sender As Object, ByVal e As GetLastSavedIdCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub GetSamplesXmlCompletedEventHandler(ByVal sender As Object, ByVal e As GetSamplesXmlCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub GetDownloadUrlCompletedEventHandler(ByVal sender As Object, ByVal e As GetDownloadUrlCompletedEventArgs)
    
End Namespace
