Namespace Server_Registration
    
    ''' <summary>
    ''' SOAP client for the registration service. Its endpoint comes from application settings, not
    ''' from the binding namespace.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServicesSoap", [Namespace]:="https://registration.vendor.example/Registration")>  _
    Public Class Services
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            Me.Url = Global.Renvetro.Registration.My.MySettings.Default.Renvetro_Registration_Server_Registration_Services
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://registration.vendor.example/Registration/Register", RequestNamespace:="https://registration.vendor.example/Registration", ResponseNamespace:="https://registration.vendor.example/Registration", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub Register(ByVal RegistrationInfo As RegistrationInfo)
            ' Blocks the calling thread until the service replies; a fault is thrown as a
            ' SoapException.
            Me.Invoke("Register", New Object() {RegistrationInfo})
        End Sub
    End Class
    
    ''' <summary>
    ''' What the user typed on the registration form. XmlSerializer maps the public property names
    ''' to request elements.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="https://registration.vendor.example/Registration")>  _
    Public Class RegistrationInfo
        
        '''<remarks/>
        Public Property FirstName() As String
        '''<remarks/>
        Public Property LastName() As String
        '''<remarks/>
        Public Property Address1() As String
        '''<remarks/>
        Public Property Address2() As String
        '''<remarks/>
        Public Property City() As String
        '''<remarks/>
        Public Property State() As String
        '''<remarks/>
        Public Property Zip() As String
        '''<remarks/>
        Public Property Country() As String
        '''<remarks/>
        Public Property Phone() As String
        '''<remarks/>
        Public Property Fax() As String
        '''<remarks/>
        Public Property Email() As String
        '''<remarks/>
        Public Property Organization() As String
        '''<remarks/>
        Public Property SendEmail() As Boolean
        '''<remarks/>
        Public Property SerialNumber() As String
    End Class
    
End Namespace
