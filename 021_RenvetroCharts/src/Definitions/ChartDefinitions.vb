' A collection of ChartDefinition items, keyed by each item's ID, that writes itself to XML and
' reads itself back, and is also exposed through IAlternateViewCollection. Serialize(stream) uses
' XmlSerializer for the runtime type, and the string overload wraps it in a memory stream and
' drops the XML declaration line. The Deserialize overloads funnel down: XmlElement to string to
' stream. The stream overload builds a new instance and copies its public fields, writable
' properties and items onto this one.
Imports System.IO
Imports System.Reflection
Imports System.Collections.ObjectModel
Imports Renvetro.Views.Definitions
Imports Renvetro.Views.AlternateViews
Imports System.Xml.Serialization
Namespace Definitions
<XmlRoot("ChartDefinitions")> _
Public Class ChartDefinitions
    Inherits Collections.ObjectModel.KeyedCollection(Of String, ChartDefinition)
    Implements IAlternateViewCollection

    ''' <summary>
    ''' Adding a second item with an ID already in the collection makes KeyedCollection throw.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As ChartDefinition) As String
        Return item.ID
    End Function

    Default Public Shadows ReadOnly Property Item(ByVal index As Integer) As ChartDefinition
        Get
            Return MyBase.Item(index)
        End Get
    End Property
    Default Public Shadows ReadOnly Property Item(ByVal key As String) As ChartDefinition
        Get
            Return MyBase.Item(key)
        End Get
    End Property

#Region " Serialization "


    Public Overridable Sub Serialize(ByRef stream As IO.Stream)
        Dim x As New System.Xml.Serialization.XmlSerializer(Me.GetType)
        Dim ns As New System.Xml.Serialization.XmlSerializerNamespaces

        ' Mapping the empty prefix to the empty namespace keeps XmlSerializer from adding the xsi
        ' and xsd namespace attributes to the root element.
        ns.Add("", "")
        x.Serialize(stream, Me, ns)
    End Sub

    Public Overridable Function Serialize() As String
        Dim stream As IO.Stream = New IO.MemoryStream(1024)
        Dim reader As IO.StreamReader
        Dim line1, otherlines As String

        Me.Serialize(stream)
        stream.Flush()
        ' Rewinding is needed because writing leaves the position at the end, and the reader would
        ' otherwise return nothing.
        stream.Position = 0
        reader = New IO.StreamReader(stream)
        line1 = reader.ReadLine
        otherlines = reader.ReadToEnd
        ' try and hide the xml tag
        If Strings.Left(line1, 14) <> "<?xml version=" Then Return line1 & otherlines
        ' When the declaration is the only line, it is returned rather than an empty string.
        If otherlines.Length = 0 Then Return line1
        Return otherlines
    End Function

    Public Overridable Sub Deserialize(ByVal stream As IO.Stream)
        Dim x As New System.Xml.Serialization.XmlSerializer(Me.GetType)
        Dim tempValue As Object
        Dim fieldValue As FieldInfo
        Dim propertyValue As PropertyInfo
        Dim tThisObject As Type = Me.GetType
        ' A new instance is read from the stream and its public field and writable property values
        ' are copied onto this one, and its items replace the items of this one. Values that are
        ' Nothing leave the current values in place.
        Dim thatObject As Object = x.Deserialize(stream)

        For Each fieldValue In tThisObject.GetFields
            tempValue = fieldValue.GetValue(thatObject)
            If Not tempValue Is Nothing Then
                fieldValue.SetValue(Me, tempValue)
            End If
        Next fieldValue


        For Each propertyValue In tThisObject.GetProperties
            ' Indexed properties such as Item are skipped, because GetValue with no index
            ' arguments cannot read them.
            If Not propertyValue.CanWrite OrElse propertyValue.GetIndexParameters.Length > 0 Then Continue For
            tempValue = propertyValue.GetValue(thatObject, Nothing)
            If Not tempValue Is Nothing Then
                propertyValue.SetValue(Me, tempValue, Nothing)
            End If
        Next propertyValue

        ' Items are copied last, after fields and properties, so the result holds exactly the
        ' deserialized items.
        Me.Clear()
        For Each itemValue As ChartDefinition In CType(thatObject, ChartDefinitions)
            Me.Add(itemValue)
        Next itemValue


    End Sub

    Public Sub Deserialize(ByVal serializedData As String)
        Dim stream As New IO.MemoryStream(Len(serializedData))
        Dim sw As New IO.StreamWriter(stream)

        sw.Write(serializedData)
        sw.Flush()
        ' The position goes back to 0 so Deserialize reads the text just written. Close then
        ' disposes the memory stream.
        sw.BaseStream.Position = 0
        Deserialize(sw.BaseStream)
        sw.Close()
    End Sub

    Public Sub Deserialize(ByVal xmlElement As Xml.XmlElement)
        Deserialize(xmlElement.OuterXml)
    End Sub

#End Region

    Private _alernateViewGroupID As String
    ''' <summary>
    ''' This is a private implementation, reachable only through an IAlternateViewCollection
    ''' reference.
    ''' </summary>
    Private Property AlernateViewGroupID() As String Implements IAlternateViewCollection.AlernateViewGroupID
        Get
            Return _alernateViewGroupID
        End Get
        Set(ByVal Value As String)
            _alernateViewGroupID = Value
        End Set
    End Property

    ''' <summary>
    ''' The interface indexers return the stored ChartDefinition items typed as IAlternateView.
    ''' </summary>
    Private Property Item1(ByVal index As Integer) As IAlternateView Implements IAlternateViewCollection.Item
        Get
            Return MyBase.Item(index)
        End Get
        Set(ByVal Value As IAlternateView)
        End Set
    End Property

    Private Property Item2(ByVal key As String) As IAlternateView Implements IAlternateViewCollection.Item
        Get
            Return MyBase.Item(key)
        End Get
        Set(ByVal Value As IAlternateView)
        End Set
    End Property


End Class

End Namespace
