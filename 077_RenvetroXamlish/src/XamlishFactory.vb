' Exposes Type and Xml as pass-throughs to a private XamlishActivator. Both GetObject overloads
' are served from a XamlishReader built on that activator. Setting the properties changes the
' activator the reader was given, not a copy of it.
Imports System.Xml
Imports Renvetro.Factory

<System.ComponentModel.DefaultProperty("Xml")> Public Class XamlishFactory : Implements IDependencyFactory
    Private XamlishActivator As New XamlishActivator
    ''' <summary>
    ''' Initializers run in declaration order, so the activator exists before the reader receives
    ''' it.
    ''' </summary>
    Private XamlishReader As New XamlishReader(XamlishActivator)
    Public Property Type() As String
        Get
            Return XamlishActivator.Type
        End Get
        Set(ByVal value As String)
            XamlishActivator.Type = value
        End Set
    End Property

    Public Property Xml() As System.Xml.XmlElement
        Get
            Return XamlishActivator.Xml
        End Get
        Set(ByVal value As System.Xml.XmlElement)
            XamlishActivator.Xml = value
        End Set
    End Property

    Public Function GetObject(ByVal Reader As System.Xml.XmlReader) As Object Implements Renvetro.Factory.IFactory.GetObject
        Return XamlishReader.GetObject(Reader)
    End Function
    Public Function GetObject(ByVal Reader As System.Xml.XmlReader, ByVal Factory As Renvetro.Factory.IFactory) As Object Implements Renvetro.Factory.IDependencyFactory.GetObject
        Return XamlishReader.GetObject(Reader, Factory)
    End Function
End Class
