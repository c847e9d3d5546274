' Builds an object from a stored XML element. With no Type name, the given factory chooses the
' type from the element; otherwise a XamlishReader for that named type reads it.
Imports Renvetro.Factory

<System.ComponentModel.DefaultProperty("Xml")> Public Class XamlishActivator : Implements IDependencyActivator
    Public Type As String
    Public Xml As System.Xml.XmlElement
    Public Function GetStartingObject(ByVal Factory As Renvetro.Factory.IFactory) As Object Implements IDependencyActivator.GetStartingObject
        If String.IsNullOrEmpty(Type) Then
            If TypeOf Factory Is IDependencyFactory Then
                ' A fresh XmlNodeReader per call lets the same element be read again.
                Return CType(Factory, IDependencyFactory).GetObject(New System.Xml.XmlNodeReader(Xml), Factory)
            Else
                Return Factory.GetObject(New System.Xml.XmlNodeReader(Xml))
            End If
        Else
            Dim Reader As New Xamlish.XamlishReader(System.Type.GetType(Type))
            Return Reader.Deserialize(New System.Xml.XmlNodeReader(Xml), Factory)
        End If
    End Function
    Public Function GetStartingObject() As Object Implements IActivator.GetStartingObject
        ' This overload ignores any factory and always resolves Type, so it needs a type name.
        Dim Reader As New Xamlish.XamlishReader(System.Type.GetType(Type))
        Return Reader.Deserialize(New System.Xml.XmlNodeReader(Xml))
    End Function
End Class
