' Extends IEditableFact, ICloneable and IDataElement with a long identifier, string, stream and
' XML serialization in both directions, visitor acceptance, SaveIfPresent and an update event.
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Schema

<CLSCompliant(True)> _
Public Interface IDataItem
    Inherits Renvetro.Fact.IEditableFact, System.ICloneable, IDataElement

    ReadOnly Property LongID() As String

    Sub SaveIfPresent()

    Event UpdateDataItem As UpdateDataItemHandler

    Function Serialize() As String
    Sub Serialize(ByRef stream As System.IO.Stream)

    Sub Deserialize(ByVal serializedData As String)
    Sub Deserialize(ByVal xmlElement As System.Xml.XmlElement)
    Sub Deserialize(ByVal stream As System.IO.Stream)

    Sub Accept(ByVal visitor As IVisitor)

    ''' <summary>
    ''' The arguments go ByRef, so a handler can assign a new UpdateDataItemEventArgs to the raising
    ''' code's variable.
    ''' </summary>
    Delegate Sub UpdateDataItemHandler(ByVal sender As Object, ByRef e As UpdateDataItemEventArgs)

End Interface
