' Declares the lookup contract a resource store offers by urn: open a stream, test existence, and
' get or test a URL. An extended contract adds reading the resource as XML, either as the single
' first reader or as an array of readers, each optionally narrowed by a path.
Imports System.IO
Imports System.Xml

Public Interface IResourceStore
    Function GetStream(ByVal Urn As String) As Stream
    Function Exists(ByVal Urn As String) As Boolean
    Function GetUrl(ByVal Urn As String) As String
    Function UrlExists(ByVal Urn As String) As Boolean
End Interface

Public Interface IResources
    Inherits IResourceStore

    Overloads Function GetResourceXml(ByVal Urn As String, Optional ByVal Path As String = Nothing) As System.Xml.XmlReader
    Overloads Function GetResourceXmls(ByVal Urn As String, Optional ByVal Path As String = Nothing) As XmlReader()
End Interface
