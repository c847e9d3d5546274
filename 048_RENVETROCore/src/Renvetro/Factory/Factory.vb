Imports System.Xml

Namespace Renvetro.Factory

    ''' <summary>
    ''' Builds the object that the element at Reader describes.
    ''' </summary>
    Public Interface IFactory
        Function GetObject(ByVal Reader As XmlReader) As Object
    End Interface

    ''' <summary>
    ''' A factory that builds the inner elements through the Factory it is given.
    ''' </summary>
    Public Interface IDependencyFactory
        Inherits IFactory

        Overloads Function GetObject(ByVal Reader As XmlReader, ByVal Factory As IFactory) As Object
    End Interface

    ''' <summary>
    ''' Builds objects from the product's resources: from the resource ResourceId (at XPath when
    ''' given), or from Reader. Services are extra objects that elements may name.
    ''' </summary>
    Public Interface IResourceFactory
        Function GetObject(Of T)(ByVal ResourceId As String, Optional ByVal XPath As String = Nothing, Optional ByVal Services As IDictionary = Nothing) As T
        Function GetObject(Of T)(ByVal Reader As XmlReader, Optional ByVal Services As IDictionary = Nothing) As T
    End Interface

    ''' <summary>
    ''' Stands for this assembly, so that the types in it can be named in resources.
    ''' </summary>
    Public NotInheritable Class Relocator
    End Class

End Namespace
