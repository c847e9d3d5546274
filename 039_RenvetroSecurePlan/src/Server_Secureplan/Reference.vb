' Calls a remote SOAP service for plans and accounts from the client side. Services turns each of
' seven operations into a blocking method and two asynchronous overloads. The asynchronous path
' uses a callback created on first use; it repacks the base class's completion data into a typed
' event-argument object and raises the matching public event. SecureSession, Response and
' UploadFile are the XML-serialized payload types. Every operation except GetSession takes a
' SecureSession first, and every operation except PlanExists and ViewURL returns a Response that
' can carry one. The endpoint comes from application settings, and a localhost endpoint on port
' 1024 or above turns on default credentials until the caller chooses otherwise or the URL moves
' off localhost.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Server_Secureplan
    
    ''' <summary>
    ''' Client proxy built on SoapHttpClientProtocol. The binding attribute and the
    ''' SoapDocumentMethod attribute on each method tell the base class how to shape every request,
    ''' so Invoke and InvokeAsync only need the operation name and an argument array.
    ''' DebuggerStepThrough makes the debugger step over these members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServicesSoap", [Namespace]:="https://plans.vendor.example/SecurePlan")>  _
    Public Class Services
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each OperationCompleted field holds the callback handed to InvokeAsync for one
        ''' operation. It stays Nothing until the first asynchronous call of that operation and is
        ''' then reused by every later call.
        ''' </summary>
        Private PlanExistsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ViewURLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UploadOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CanUploadOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateAccountOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoginOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSessionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while UseDefaultCredentials was switched on automatically by the constructor
        ''' for a local URL. The Url setter reads it to decide whether it may undo that automatic
        ''' choice.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Sets the endpoint from settings and picks the initial credential mode; any later Url
        ''' assignment goes through the same shadowed setter.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' This assignment runs the shadowed Url setter below rather than the base property
            ' directly, so the local-URL rule applies here as well.
            Me.Url = My.MySettings.Default.Renvetro_SecurePlan_Server_Secureplan_Services
            ' For example, a localhost URI on port 8080 passes the check because 8080 is at least
            ' 1024. Default credentials are switched on and the flag stays False, which leaves the
            ' Url setter free to switch them off later.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Any other URL counts as an explicit choice, so later changes of Url never alter
                ' UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url rather than overriding it, so the credential rule runs only when
        ''' the property is set through a Services reference.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current base URL is local, the credentials
                ' were switched on automatically, and the new URL is not local. Moving from
                ' localhost port 8080 to a remote host turns default credentials off. Moving from
                ' localhost port 8080 to localhost port 9090 leaves them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the explicit flag stays False; going
                    ' through the shadowed setter here would mark the choice as the caller's.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Stored last because the check above must read the old URL from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this property marks the credential mode as the caller's, which
        ''' stops the Url setter from changing it afterwards. Because it shadows, a set made through
        ''' a base-class reference does not update the flag.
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
        ''' Each event is raised only from its matching On...OperationCompleted handler when an
        ''' asynchronous call finishes; with no subscriber, that result is discarded.
        ''' </summary>
        Public Event PlanExistsCompleted As PlanExistsCompletedEventHandler
        
        Public Event ViewURLCompleted As ViewURLCompletedEventHandler
        
        Public Event UploadCompleted As UploadCompletedEventHandler
        
        Public Event CanUploadCompleted As CanUploadCompletedEventHandler
        
        Public Event CreateAccountCompleted As CreateAccountCompletedEventHandler
        
        Public Event LoginCompleted As LoginCompletedEventHandler
        
        Public Event GetSessionCompleted As GetSessionCompletedEventHandler
        
        ''' <summary>
        ''' Document-literal, wrapped style: the request element is named after the operation and
        ''' holds one child per parameter in signature order. The object array passed to Invoke must
        ''' therefore list the arguments in that same order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://plans.vendor.example/SecurePlan/PlanExists", RequestNamespace:="https://plans.vendor.example/SecurePlan", ResponseNamespace:="https://plans.vendor.example/SecurePlan", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PlanExists(ByVal Session As SecureSession, ByVal Filename As String, ByVal ClientVersion As String) As Boolean
            ' Invoke blocks until the response arrives and returns the out values, with the return
            ' value at index 0. SOAP faults and transport errors surface as exceptions thrown from
            ' this call.
            Dim results() As Object = Me.Invoke("PlanExists", New Object() {Session, Filename, ClientVersion})
            ' With Option Strict Off, CType converts the boxed result back to Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Convenience overload with no userState, so CancelAsync cannot single this call out later
        ''' and the event reports Nothing as UserState.
        ''' </summary>
        Public Overloads Sub PlanExistsAsync(ByVal Session As SecureSession, ByVal Filename As String, ByVal ClientVersion As String)
            Me.PlanExistsAsync(Session, Filename, ClientVersion, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates the completion callback once and reuses it; the call itself returns at once, and
        ''' the PlanExistsCompleted event reports the outcome.
        ''' </summary>
        Public Overloads Sub PlanExistsAsync(ByVal Session As SecureSession, ByVal Filename As String, ByVal ClientVersion As String, ByVal userState As Object)
            If (Me.PlanExistsOperationCompleted Is Nothing) Then
                Me.PlanExistsOperationCompleted = AddressOf Me.OnPlanExistsOperationCompleted
            End If
            ' userState passes through untouched: it comes back as UserState in the event
            ' arguments and is the key CancelAsync uses to stop this call.
            Me.InvokeAsync("PlanExists", New Object() {Session, Filename, ClientVersion}, Me.PlanExistsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the base class finishes the call; arg is the InvokeCompletedEventArgs that
        ''' InvokeAsync built.
        ''' </summary>
        Private Sub OnPlanExistsOperationCompleted(ByVal arg As Object)
            ' PlanExistsCompletedEvent is the hidden delegate field VB creates for the event.
            ' Checking it first skips building the argument object when no handler is attached.
            If (Not (Me.PlanExistsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are all carried over unread, so a failed
                ' or cancelled call only throws once a handler reads Result.
                RaiseEvent PlanExistsCompleted(Me, New PlanExistsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same wrapped literal style as PlanExists; the response carries a single string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://plans.vendor.example/SecurePlan/ViewURL", RequestNamespace:="https://plans.vendor.example/SecurePlan", ResponseNamespace:="https://plans.vendor.example/SecurePlan", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ViewURL(ByVal Session As SecureSession, ByVal ClientVersion As String) As String
            ' Two arguments, session first and client version second, matching the signature
            ' order.
            Dim results() As Object = Me.Invoke("ViewURL", New Object() {Session, ClientVersion})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Overload without userState; as with PlanExistsAsync, such a call cannot be targeted by
        ''' CancelAsync.
        ''' </summary>
        Public Overloads Sub ViewURLAsync(ByVal Session As SecureSession, ByVal ClientVersion As String)
            Me.ViewURLAsync(Session, ClientVersion, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy callback setup as the other operations; the result arrives through
        ''' ViewURLCompleted.
        ''' </summary>
        Public Overloads Sub ViewURLAsync(ByVal Session As SecureSession, ByVal ClientVersion As String, ByVal userState As Object)
            If (Me.ViewURLOperationCompleted Is Nothing) Then
                Me.ViewURLOperationCompleted = AddressOf Me.OnViewURLOperationCompleted
            End If
            Me.InvokeAsync("ViewURL", New Object() {Session, ClientVersion}, Me.ViewURLOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Wraps the completion data in ViewURLCompletedEventArgs, whose Result is a String.
        ''' </summary>
        Private Sub OnViewURLOperationCompleted(ByVal arg As Object)
            If (Not (Me.ViewURLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ViewURLCompleted(Me, New ViewURLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The Files array is serialized as a sequence of UploadFile elements, each carrying its
        ''' Key and base64-encoded Bytes.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://plans.vendor.example/SecurePlan/Upload", RequestNamespace:="https://plans.vendor.example/SecurePlan", ResponseNamespace:="https://plans.vendor.example/SecurePlan", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Upload(ByVal Session As SecureSession, ByVal ClientVersion As String, ByVal Filename As String, ByVal Files() As UploadFile) As Response
            ' Argument order is session, client version, filename, files. This differs from
            ' PlanExists, where the filename comes before the client version.
            Dim results() As Object = Me.Invoke("Upload", New Object() {Session, ClientVersion, Filename, Files})
            Return CType(results(0),Response)
        End Function
        
        ''' <summary>
        ''' Overload without userState; it delegates to the five-argument form.
        ''' </summary>
        Public Overloads Sub UploadAsync(ByVal Session As SecureSession, ByVal ClientVersion As String, ByVal Filename As String, ByVal Files() As UploadFile)
            Me.UploadAsync(Session, ClientVersion, Filename, Files, Nothing)
        End Sub
        
        ''' <summary>
        ''' Lazily creates the Upload callback, then queues the call; UploadCompleted reports the
        ''' Response.
        ''' </summary>
        Public Overloads Sub UploadAsync(ByVal Session As SecureSession, ByVal ClientVersion As String, ByVal Filename As String, ByVal Files() As UploadFile, ByVal userState As Object)
            If (Me.UploadOperationCompleted Is Nothing) Then
                Me.UploadOperationCompleted = AddressOf Me.OnUploadOperationCompleted
            End If
            Me.InvokeAsync("Upload", New Object() {Session, ClientVersion, Filename, Files}, Me.UploadOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Repackages the completion data as UploadCompletedEventArgs for subscribers of
        ''' UploadCompleted.
        ''' </summary>
        Private Sub OnUploadOperationCompleted(ByVal arg As Object)
            If (Not (Me.UploadCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UploadCompleted(Me, New UploadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' FileSizes is sent as an array of integers. The returned Response's Success and Reason
        ''' carry the server's answer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://plans.vendor.example/SecurePlan/CanUpload", RequestNamespace:="https://plans.vendor.example/SecurePlan", ResponseNamespace:="https://plans.vendor.example/SecurePlan", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CanUpload(ByVal Session As SecureSession, ByVal ClientVersion As String, ByVal FileSizes() As Integer) As Response
            ' Three arguments in signature order: session, client version, sizes.
            Dim results() As Object = Me.Invoke("CanUpload", New Object() {Session, ClientVersion, FileSizes})
            Return CType(results(0),Response)
        End Function
        
        Public Overloads Sub CanUploadAsync(ByVal Session As SecureSession, ByVal ClientVersion As String, ByVal FileSizes() As Integer)
            Me.CanUploadAsync(Session, ClientVersion, FileSizes, Nothing)
        End Sub
        
        ''' <summary>
        ''' Lazily creates the CanUpload callback, then queues the call with the caller's userState.
        ''' </summary>
        Public Overloads Sub CanUploadAsync(ByVal Session As SecureSession, ByVal ClientVersion As String, ByVal FileSizes() As Integer, ByVal userState As Object)
            If (Me.CanUploadOperationCompleted Is Nothing) Then
                Me.CanUploadOperationCompleted = AddressOf Me.OnCanUploadOperationCompleted
            End If
            Me.InvokeAsync("CanUpload", New Object() {Session, ClientVersion, FileSizes}, Me.CanUploadOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CanUploadCompleted only when a handler is attached.
        ''' </summary>
        Private Sub OnCanUploadOperationCompleted(ByVal arg As Object)
            If (Not (Me.CanUploadCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CanUploadCompleted(Me, New CanUploadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Seven parameters, including a Boolean Agree flag; each is written into the request
        ''' element in the order listed here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://plans.vendor.example/SecurePlan/CreateAccount", RequestNamespace:="https://plans.vendor.example/SecurePlan", ResponseNamespace:="https://plans.vendor.example/SecurePlan", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateAccount(ByVal Session As SecureSession, ByVal Email As String, ByVal Password As String, ByVal ConfirmPassword As String, ByVal SerialNumber As String, ByVal Agree As Boolean, ByVal ClientVersion As String) As Response
            ' The array mirrors the seven parameters position by position, so adding or reordering
            ' a parameter means changing both the signature and this array.
            Dim results() As Object = Me.Invoke("CreateAccount", New Object() {Session, Email, Password, ConfirmPassword, SerialNumber, Agree, ClientVersion})
            Return CType(results(0),Response)
        End Function
        
        Public Overloads Sub CreateAccountAsync(ByVal Session As SecureSession, ByVal Email As String, ByVal Password As String, ByVal ConfirmPassword As String, ByVal SerialNumber As String, ByVal Agree As Boolean, ByVal ClientVersion As String)
            Me.CreateAccountAsync(Session, Email, Password, ConfirmPassword, SerialNumber, Agree, ClientVersion, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy callback pattern; CreateAccountCompleted delivers the Response.
        ''' </summary>
        Public Overloads Sub CreateAccountAsync(ByVal Session As SecureSession, ByVal Email As String, ByVal Password As String, ByVal ConfirmPassword As String, ByVal SerialNumber As String, ByVal Agree As Boolean, ByVal ClientVersion As String, ByVal userState As Object)
            If (Me.CreateAccountOperationCompleted Is Nothing) Then
                Me.CreateAccountOperationCompleted = AddressOf Me.OnCreateAccountOperationCompleted
            End If
            Me.InvokeAsync("CreateAccount", New Object() {Session, Email, Password, ConfirmPassword, SerialNumber, Agree, ClientVersion}, Me.CreateAccountOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Repackages the completion data as CreateAccountCompletedEventArgs.
        ''' </summary>
        Private Sub OnCreateAccountOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateAccountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateAccountCompleted(Me, New CreateAccountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends Email, Password and ClientVersion alongside the given session and returns a
        ''' Response, whose SecureSession field can carry a session back to the caller.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://plans.vendor.example/SecurePlan/Login", RequestNamespace:="https://plans.vendor.example/SecurePlan", ResponseNamespace:="https://plans.vendor.example/SecurePlan", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Login(ByVal Session As SecureSession, ByVal Email As String, ByVal Password As String, ByVal ClientVersion As String) As Response
            ' Four arguments in signature order; the returned array holds the Response at index 0.
            Dim results() As Object = Me.Invoke("Login", New Object() {Session, Email, Password, ClientVersion})
            Return CType(results(0),Response)
        End Function
        
        Public Overloads Sub LoginAsync(ByVal Session As SecureSession, ByVal Email As String, ByVal Password As String, ByVal ClientVersion As String)
            Me.LoginAsync(Session, Email, Password, ClientVersion, Nothing)
        End Sub
        
        ''' <summary>
        ''' Lazily creates the Login callback, then queues the call; LoginCompleted reports the
        ''' outcome.
        ''' </summary>
        Public Overloads Sub LoginAsync(ByVal Session As SecureSession, ByVal Email As String, ByVal Password As String, ByVal ClientVersion As String, ByVal userState As Object)
            If (Me.LoginOperationCompleted Is Nothing) Then
                Me.LoginOperationCompleted = AddressOf Me.OnLoginOperationCompleted
            End If
            Me.InvokeAsync("Login", New Object() {Session, Email, Password, ClientVersion}, Me.LoginOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises LoginCompleted with the wrapped results when a handler is attached.
        ''' </summary>
        Private Sub OnLoginOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoginCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoginCompleted(Me, New LoginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The only operation that takes no SecureSession. The Secret bytes are declared as
        ''' base64Binary, so they travel as base64 text in the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://plans.vendor.example/SecurePlan/GetSession", RequestNamespace:="https://plans.vendor.example/SecurePlan", ResponseNamespace:="https://plans.vendor.example/SecurePlan", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSession(<System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Secret() As Byte, ByVal ClientVersion As String) As Response
            ' Two arguments: the byte array first, then the client version.
            Dim results() As Object = Me.Invoke("GetSession", New Object() {Secret, ClientVersion})
            Return CType(results(0),Response)
        End Function
        
        Public Overloads Sub GetSessionAsync(ByVal Secret() As Byte, ByVal ClientVersion As String)
            Me.GetSessionAsync(Secret, ClientVersion, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy callback pattern as the other operations; GetSessionCompleted delivers the
        ''' Response.
        ''' </summary>
        Public Overloads Sub GetSessionAsync(ByVal Secret() As Byte, ByVal ClientVersion As String, ByVal userState As Object)
            If (Me.GetSessionOperationCompleted Is Nothing) Then
                Me.GetSessionOperationCompleted = AddressOf Me.OnGetSessionOperationCompleted
            End If
            Me.InvokeAsync("GetSession", New Object() {Secret, ClientVersion}, Me.GetSessionOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Repackages the completion data as GetSessionCompletedEventArgs.
        ''' </summary>
        Private Sub OnGetSessionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSessionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSessionCompleted(Me, New GetSessionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class. userState must be the same object given to one of the Async
        ''' overloads. A cancelled call still raises its Completed event with Cancelled set, and
        ''' reading Result then throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL counts as local. The host must be the name localhost, compared
        ''' without regard to case, and the port must be 1024 or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and the shared String.Empty instance count as not local; Is compares
            ' references here, not string contents.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A string that is not an absolute URI makes the Uri constructor throw, and that
            ' exception propagates to the constructor or the Url setter that called this method.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Session object sent as the first argument of most operations and returned inside Response.
    ''' Each property maps to an XML element of the same name in the service namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.832"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://plans.vendor.example/SecurePlan")>  _
    Public Class SecureSession
        
        ''' <summary>
        ''' A Guid serializes as its standard text form; Guid.Empty is written like any other value.
        ''' </summary>
        Private idField As System.Guid
        
        ''' <summary>
        ''' Date is a value type, so an unset expiry is serialized as Date.MinValue rather than left
        ''' out.
        ''' </summary>
        Private expiresField As Date
        
        ''' <summary>
        ''' Raw bytes, sent as base64 according to the attribute on ExpirationHash.
        ''' </summary>
        Private expirationHashField() As Byte
        
        ''' <summary>
        ''' Typed as Object, so XmlSerializer writes it with an xsi:type attribute. Primitive values
        ''' work; other runtime types must be known to the serializer, or serialization fails.
        ''' </summary>
        Private extraInfoField As Object
        
        Private contact_IDField As String
        
        ''' <summary>
        ''' Plain property pairs over the fields above, with no validation on set.
        ''' </summary>
        Public Property ID() As System.Guid
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        Public Property Expires() As Date
            Get
                Return Me.expiresField
            End Get
            Set
                Me.expiresField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Declares the schema type as base64Binary, so the bytes travel as base64 text.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property ExpirationHash() As Byte()
            Get
                Return Me.expirationHashField
            End Get
            Set
                Me.expirationHashField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Returns the stored object itself, so changes the caller makes to a mutable value show up
        ''' in this session.
        ''' </summary>
        Public Property ExtraInfo() As Object
            Get
                Return Me.extraInfoField
            End Get
            Set
                Me.extraInfoField = value
            End Set
        End Property
        
        Public Property Contact_ID() As String
            Get
                Return Me.contact_IDField
            End Get
            Set
                Me.contact_IDField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Result type of five operations: a Boolean, a string, and an optional SecureSession.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.832"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://plans.vendor.example/SecurePlan")>  _
    Public Class Response
        
        ''' <summary>
        ''' Stays False when the reply omits the element, because the serializer leaves the default
        ''' in place.
        ''' </summary>
        Private successField As Boolean
        
        Private reasonField As String
        
        ''' <summary>
        ''' Stays Nothing when the reply contains no SecureSession element, so callers must test it
        ''' before use.
        ''' </summary>
        Private secureSessionField As SecureSession
        
        Public Property Success() As Boolean
            Get
                Return Me.successField
            End Get
            Set
                Me.successField = value
            End Set
        End Property
        
        Public Property Reason() As String
            Get
                Return Me.reasonField
            End Get
            Set
                Me.reasonField = value
            End Set
        End Property
        
        Public Property SecureSession() As SecureSession
            Get
                Return Me.secureSessionField
            End Get
            Set
                Me.secureSessionField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One file in an Upload request: Key is a string sent with the data, and Bytes holds the
    ''' content.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.832"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://plans.vendor.example/SecurePlan")>  _
    Public Class UploadFile
        
        Private keyField As String
        
        ''' <summary>
        ''' Holds the content passed to the Bytes property as the same array instance; nothing is
        ''' copied on get or set.
        ''' </summary>
        Private bytesField() As Byte
        
        Public Property Key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Declared as base64Binary, so the content travels as base64 text inside the UploadFile
        ''' element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property Bytes() As Byte()
            Get
                Return Me.bytesField
            End Get
            Set
                Me.bytesField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for PlanExistsAsync. It keeps the raw result array from the base class and
    ''' exposes index 0 as a Boolean.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PlanExistsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds InvokeCompletedEventArgs.Results, which can be Nothing when the call failed or was
        ''' cancelled.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, such as the Services handlers, can build these
        ''' objects.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping Error when the
        ''' call failed, and an InvalidOperationException when it was cancelled. Index 0 is
        ''' therefore read only after a completed call.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for ViewURLAsync; Result exposes index 0 as a String after the same error and
    ''' cancellation checks.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ViewURLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Throws first on error or cancellation, then casts the stored value to String.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for UploadAsync; Result exposes the returned Response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UploadCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Throws first on error or cancellation, then casts index 0 to Response.
        ''' </summary>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for CanUploadAsync; same shape as the Upload arguments.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CanUploadCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Throws first on error or cancellation, then casts index 0 to Response.
        ''' </summary>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for CreateAccountAsync; Result exposes the returned Response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateAccountCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Throws first on error or cancellation, then casts index 0 to Response.
        ''' </summary>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for LoginAsync; Result exposes the returned Response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoginCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Throws first on error or cancellation, then casts index 0 to Response.
        ''' </summary>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for GetSessionAsync; Result exposes the returned Response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSessionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Throws first on error or cancellation, then casts index 0 to Response.
        ''' </summary>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Each delegate fixes the handler signature for one Completed event: sender is the Services
    ''' instance that ran the call, and e is the matching typed arguments.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub PlanExistsCompletedEventHandler(ByVal sender As Object, ByVal e As PlanExistsCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub ViewURLCompletedEventHandler(ByVal sender As Object, ByVal e As ViewURLCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub UploadCompletedEventHandler(ByVal sender As Object, ByVal e As UploadCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub CanUploadCompletedEventHandler(ByVal sender As Object, ByVal e As CanUploadCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub CreateAccountCompletedEventHandler(ByVal sender As Object, ByVal e As CreateAccountCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub LoginCompletedEventHandler(ByVal sender As Object, ByVal e As LoginCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for GetSessionCompleted; reading e.Result yields the Response or rethrows the
    ''' call's failure.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub GetSessionCompletedEventHandler(ByVal sender As Object, ByVal e As GetSessionCompletedEventArgs)
    
End Namespace
