Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Server_Cdi
    
    ''' <summary>
    ''' SOAP client for the logging service. CdiHelper uses only the synchronous LogSession.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServicesSoap", [Namespace]:="https://logging.example/Cdi")>  _
    Public Class Services
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first async call and reused after that.
        ''' </summary>
        Private LogSessionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether a caller set UseDefaultCredentials, so the Url setter only undoes the
        ''' value the constructor chose itself.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' The endpoint comes from application settings; assigning Url afterwards redirects
            ' later calls.
            Me.Url = Global.Renvetro.Cdi.My.MySettings.Default.Renvetro_Cdi_Server_Cdi_Services
            ' A localhost endpoint on port 1024 or above gets the user's default credentials
            ' automatically, still counted as not explicitly set. Any other endpoint is marked
            ' explicit, so later Url changes never touch the credentials.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that moving from a local endpoint to a remote one turns off the
        ''' default credentials the constructor enabled, unless a caller set them explicitly.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Tests the old Url before it is replaced. For example, going from localhost port
                ' 8080 to another host, with no explicit setting, clears UseDefaultCredentials.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment, even of the current value, counts as explicit and freezes the value
        ''' against later Url changes.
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
        ''' Raised only for calls made through LogSessionAsync.
        ''' </summary>
        Public Event LogSessionCompleted As LogSessionCompletedEventHandler
        
        ''' <summary>
        ''' The action and namespaces must match the service contract. Wrapped document-literal
        ''' style sends the three arguments as child elements of a single LogSession element, in
        ''' this parameter order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://logging.example/Cdi/LogSession", RequestNamespace:="https://logging.example/Cdi", ResponseNamespace:="https://logging.example/Cdi", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub LogSession(ByVal UserId As System.Guid, ByVal ProductId As String, ByVal CdiSession As CdiSession)
            ' Blocks until the server replies. SOAP faults and network errors surface as
            ' exceptions, which CdiHelper.SendSession turns into False.
            Me.Invoke("LogSession", New Object() {UserId, ProductId, CdiSession})
        End Sub
        
        Public Overloads Sub LogSessionAsync(ByVal UserId As System.Guid, ByVal ProductId As String, ByVal CdiSession As CdiSession)
            ' Same call with no user state attached.
            Me.LogSessionAsync(UserId, ProductId, CdiSession, Nothing)
        End Sub
        
        Public Overloads Sub LogSessionAsync(ByVal UserId As System.Guid, ByVal ProductId As String, ByVal CdiSession As CdiSession, ByVal userState As Object)
            ' Lazy creation of the callback means repeated async calls share one callback.
            If (Me.LogSessionOperationCompleted Is Nothing) Then
                Me.LogSessionOperationCompleted = AddressOf Me.OnLogSessionOperationCompleted
            End If
            ' Returns at once; the outcome arrives through LogSessionCompleted.
            Me.InvokeAsync("LogSession", New Object() {UserId, ProductId, CdiSession}, Me.LogSessionOperationCompleted, userState)
        End Sub
        
        Private Sub OnLogSessionOperationCompleted(ByVal arg As Object)
            ' LogSessionCompletedEvent is the hidden field behind the event. With no handler
            ' attached, the completion is dropped without building event arguments.
            If (Not (Me.LogSessionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only the error, cancellation flag and user state are forwarded, since the
                ' operation returns no value.
                RaiseEvent LogSessionCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels a pending async call that was started with the same userState.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' True only for an absolute URL whose host is localhost, compared case-insensitively, on
        ''' port 1024 or above. Localhost on port 8080 gives True, localhost on port 80 gives False,
        ''' and Nothing or an empty string gives False.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL throws here rather than returning False.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Sent as the CdiSession argument of LogSession. CdiHelper.GetSession fills it from one log
    ''' file's header and entry lines.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.832"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://logging.example/Cdi")>  _
    Public Class CdiSession
        
        ''' <summary>
        ''' One element per log line after the header, in file order.
        ''' </summary>
        Private entriesField() As CdiEntry
        
        ''' <summary>
        ''' Taken from the log file's name.
        ''' </summary>
        Private sessionIdField As System.Guid
        
        ''' <summary>
        ''' Parsed from the header timestamp, which CdiLogger writes in UTC.
        ''' </summary>
        Private dateCreatedField As Date
        
        ''' <summary>
        ''' The version string the logger was started with.
        ''' </summary>
        Private versionField As String
        
        Public Property Entries() As CdiEntry()
            Get
                Return Me.entriesField
            End Get
            Set
                Me.entriesField = value
            End Set
        End Property
        
        Public Property SessionId() As System.Guid
            Get
                Return Me.sessionIdField
            End Get
            Set
                Me.sessionIdField = value
            End Set
        End Property
        
        Public Property DateCreated() As Date
            Get
                Return Me.dateCreatedField
            End Get
            Set
                Me.dateCreatedField = value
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
    End Class
    
    ''' <summary>
    ''' One logged action, read from a single entry line.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.832"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://logging.example/Cdi")>  _
    Public Class CdiEntry
        
        ''' <summary>
        ''' For example "Close", for the entry that CdiLogger.Close adds.
        ''' </summary>
        Private actionField As String
        
        ''' <summary>
        ''' Nothing when the line had no extras; otherwise all extras joined by tabs.
        ''' </summary>
        Private extraField As String
        
        ''' <summary>
        ''' The UTC time at which AddEntry wrote the line.
        ''' </summary>
        Private entryDateField As Date
        
        Public Property Action() As String
            Get
                Return Me.actionField
            End Get
            Set
                Me.actionField = value
            End Set
        End Property
        
        Public Property Extra() As String
            Get
                Return Me.extraField
            End Get
            Set
                Me.extraField = value
            End Set
        End Property
        
        Public Property EntryDate() As Date
            Get
                Return Me.entryDateField
            End Get
            Set
                Me.entryDateField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Signature for LogSessionCompleted handlers; e carries Error, Cancelled and UserState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub LogSessionCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
End Namespace
