' Declares the delegates and interfaces used for turning XML into objects and back. Activators
' create the root object and markup extensions are resolved into final values. Bindings are
' attached to a target object and member. Writers handle serialization. The dependency variants of
' activators and extensions also receive the factory that is doing the reading.
Imports System.Xml
Public Delegate Function GetObject() As Object
Public Delegate Function GetResourceXmlDelegate(ByVal Href As String, ByVal XPointer As String) As XmlReader

Public Interface IHydratable
    Sub Init()
End Interface

Public Interface IMarkupExtension

    Function ProvideValue() As Object

End Interface

Public Interface IActivator
    Function GetStartingObject() As Object
End Interface

Public Interface IBinding
    Property TargetObject() As Object
    Property TargetMember() As System.Reflection.MemberInfo
    Sub Bind()
End Interface

Public Interface IDependencyActivator
    Inherits IActivator

    ''' <summary>
    ''' XamlishReader.Deserialize calls this overload whenever the activator implements this
    ''' interface. It passes the caller's factory, which can be Nothing.
    ''' </summary>
    Function GetStartingObject(ByVal Factory As Renvetro.Factory.IFactory) As Object
End Interface

Public Interface IDependencyMarkupExtension
    Inherits IMarkupExtension
    Function ProvideValue(ByVal Factory As Renvetro.Factory.IFactory) As Object
End Interface

Public Interface IObjectWriter
    Sub WriteObject(ByVal [Object] As Object, ByVal XmlWriter As XmlWriter)
End Interface

Public Interface IMasterWriter
    Sub WriteObject(ByVal [Object] As Object, ByVal XmlWriter As XmlWriter)
    Function CanWriteToString(ByVal Type As System.Type) As Boolean
End Interface

Public Interface IWriterConsumer
    Property MasterWriter() As IMasterWriter
End Interface
