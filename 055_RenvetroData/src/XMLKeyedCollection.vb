Imports System.Xml

''' <summary>
''' Items live as XML elements named baseName under the group element, keyed by their ID
''' attribute. Each read deserializes a fresh T from its element; changes reach the XML only
''' through Save.
''' </summary>
Public Class XMLKeyedCollection(Of T As {IDataItem})
    Implements IEnumerable(Of T)

    Protected _xmlGroupElement As XmlElement
    Protected _baseName As String
    ''' <summary>
    ''' Names both the key attribute and, for items written without it, the key child element that
    ''' GetElementKey falls back to.
    ''' </summary>
    Protected _IDAttributeName As String = "ID"

    Public Sub New(ByVal xmlGroupElement As XmlElement, ByVal baseName As String)
        _xmlGroupElement = xmlGroupElement
        _baseName = baseName
    End Sub

    ''' <summary>
    ''' Lets a group use a key attribute other than ID, for both reading and writing keys.
    ''' </summary>
    Public Sub New(ByVal xmlGroupElement As XmlElement, ByVal baseName As String, ByVal idAttributeName As String)
        Me.New(xmlGroupElement, baseName)
        _IDAttributeName = idAttributeName
    End Sub

    Public ReadOnly Property XmlGroupElement() As XmlElement
        Get
            Return _xmlGroupElement
        End Get
    End Property

#Region " Elements "

    ''' <summary>
    ''' The item elements in document order.
    ''' </summary>
    Protected Function GetElements() As List(Of XmlElement)
        ' Only direct children that are elements named _baseName count, so text, comments and
        ' other elements are skipped. The list is rebuilt on every call, so Count, the indexers
        ' and every lookup rescan the children.
        Dim list As New List(Of XmlElement)
        For Each node As XmlNode In _xmlGroupElement.ChildNodes
            If node.NodeType = XmlNodeType.Element AndAlso node.Name = _baseName Then
                list.Add(DirectCast(node, XmlElement))
            End If
        Next
        Return list
    End Function

    ''' <summary>
    ''' The key is the ID attribute, or an ID child element for items written without one.
    ''' </summary>
    Protected Function GetElementKey(ByVal element As XmlElement) As String
        ' The attribute wins over a child element, so an item with both is keyed by its attribute.
        If element.HasAttribute(_IDAttributeName) Then
            Return element.GetAttribute(_IDAttributeName)
        End If
        Dim idElement As XmlNode = element.SelectSingleNode("./" & _IDAttributeName)
        If idElement IsNot Nothing Then
            Return idElement.InnerText
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Takes the first match in document order, so when two elements share a key only the earlier
    ''' one is ever found.
    ''' </summary>
    Protected Function GetElement(ByVal key As String) As XmlElement
        For Each element As XmlElement In GetElements()
            If GetElementKey(element) = key Then
                Return element
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Deserialize runs first and the key is then written over item.ID, so the element's key
    ''' decides the ID whatever the serialized content held. Every call makes a new T.
    ''' </summary>
    Protected Overridable Function CreateItem(ByVal element As XmlElement) As T
        Dim item As T = Activator.CreateInstance(Of T)()
        item.Deserialize(element)
        Dim key As String = GetElementKey(element)
        If key IsNot Nothing Then
            item.ID = key
        End If
        Return item
    End Function

    ''' <summary>
    ''' The serialized item as an element of the group's document, carrying its ID attribute.
    ''' </summary>
    Protected Function CreateElement(ByVal item As T) As XmlElement
        ' The serialized string is parsed in its own document, then deep-copied by ImportNode into
        ' the group's document, because a node from one XmlDocument cannot be appended to another.
        Dim xmlDocument As New XmlDocument
        xmlDocument.LoadXml(item.Serialize)
        Dim element As XmlElement = DirectCast(_xmlGroupElement.OwnerDocument.ImportNode(xmlDocument.DocumentElement, True), XmlElement)
        If element.Name <> _baseName Then
            ' The group is read by element name, so the element takes the group's base name.
            Dim renamed As XmlElement = _xmlGroupElement.OwnerDocument.CreateElement(_baseName)
            For Each attribute As XmlAttribute In element.Attributes
                renamed.SetAttribute(attribute.Name, attribute.Value)
            Next
            ' AppendChild moves FirstChild out of the old element, so the loop ends once every
            ' child has moved to the renamed element, in order.
            While element.HasChildNodes
                renamed.AppendChild(element.FirstChild)
            End While
            element = renamed
        End If
        ' Set last, so the item's ID replaces any ID attribute the serialized form already
        ' carried.
        element.SetAttribute(_IDAttributeName, item.ID)
        Return element
    End Function

#End Region

#Region " Items "

    ''' <summary>
    ''' Rescans the children on each read.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return GetElements.Count
        End Get
    End Property

    ''' <summary>
    ''' Nothing when the index is out of range.
    ''' </summary>
    Default Public Overridable ReadOnly Property Item(ByVal index As Integer) As T
        Get
            ' Each read returns a fresh copy, so changing it leaves the XML as it was until the
            ' copy is passed to Save.
            Dim elements As List(Of XmlElement) = GetElements()
            If index < 0 OrElse index >= elements.Count Then
                Return Nothing
            End If
            Return CreateItem(elements(index))
        End Get
    End Property

    ''' <summary>
    ''' Nothing when no element has this key.
    ''' </summary>
    Default Public Overridable ReadOnly Property Item(ByVal key As String) As T
        Get
            Dim element As XmlElement = GetElement(key)
            If element Is Nothing Then
                Return Nothing
            End If
            Return CreateItem(element)
        End Get
    End Property

    Public Function Contains(ByVal key As String) As Boolean
        Return GetElement(key) IsNot Nothing
    End Function

    ''' <summary>
    ''' A Nothing item gives False instead of reaching item.ID.
    ''' </summary>
    Public Function Contains(ByVal item As T) As Boolean
        Return item IsNot Nothing AndAlso Contains(item.ID)
    End Function

    ''' <summary>
    ''' The index counts only _baseName elements, not every child of the group element.
    ''' </summary>
    Public Function GetIndex(ByVal key As String) As Integer
        Dim elements As List(Of XmlElement) = GetElements()
        For i As Integer = 0 To elements.Count - 1
            If GetElementKey(elements(i)) = key Then
                Return i
            End If
        Next
        Return -1
    End Function

    Public Function GetIndex(ByVal item As T) As Integer
        If item Is Nothing Then Return -1
        Return GetIndex(item.ID)
    End Function

    ''' <summary>
    ''' Any value that is not an IDataItem gives -1.
    ''' </summary>
    Public Function GetIndex(ByVal value As Object) As Integer
        If TypeOf value Is IDataItem Then
            Return GetIndex(DirectCast(value, IDataItem).ID)
        End If
        Return -1
    End Function

#End Region

#Region " Changes "

    ''' <summary>
    ''' A new item with a new unique ID; it is written to the XML at once.
    ''' </summary>
    Public Function Add() As T
        ' A GUID without its hyphens, 32 hex digits, serves as the key.
        Return Add(System.Guid.NewGuid.ToString.Replace("-", ""))
    End Function

    ''' <summary>
    ''' A new item with this key, written to the XML at once.
    ''' </summary>
    Public Function Add(ByVal key As String) As T
        ' If the key is already present, Save replaces that element with this new default item.
        Dim item As T = Activator.CreateInstance(Of T)()
        item.ID = key
        Save(item)
        Return item
    End Function

    Public Overridable Sub Add(ByVal item As T)
        Save(item)
    End Sub

    ''' <summary>
    ''' Replaces the element with the item's key in place, or appends one.
    ''' </summary>
    Public Overridable Sub Save(ByRef item As T)
        ' An existing element is replaced where it stands, so the item keeps its position, and an
        ' unknown key is appended at the end.
        Dim element As XmlElement = CreateElement(item)
        Dim existing As XmlElement = GetElement(item.ID)
        If existing Is Nothing Then
            _xmlGroupElement.AppendChild(element)
        Else
            _xmlGroupElement.ReplaceChild(element, existing)
        End If
    End Sub

    Public Sub Insert(ByVal index As Integer, ByVal item As T)
        Dim element As XmlElement = CreateElement(item)
        Dim existing As XmlElement = GetElement(item.ID)
        ' The old element goes first and the list is read again after, so index counts without it.
        ' With A, B, C, Insert(0, C) gives C, A, B.
        If existing IsNot Nothing Then
            _xmlGroupElement.RemoveChild(existing)
        End If
        Dim elements As List(Of XmlElement) = GetElements()
        ' A negative index or one past the last element appends.
        If index >= 0 AndAlso index < elements.Count Then
            _xmlGroupElement.InsertBefore(element, elements(index))
        Else
            _xmlGroupElement.AppendChild(element)
        End If
    End Sub

    ''' <summary>
    ''' Removes only the first element with this key.
    ''' </summary>
    Public Overridable Function Remove(ByVal key As String) As Boolean
        Dim element As XmlElement = GetElement(key)
        If element Is Nothing Then
            Return False
        End If
        _xmlGroupElement.RemoveChild(element)
        Return True
    End Function

    Public Function Remove(ByVal index As Integer) As Boolean
        Dim elements As List(Of XmlElement) = GetElements()
        If index < 0 OrElse index >= elements.Count Then
            Return False
        End If
        _xmlGroupElement.RemoveChild(elements(index))
        Return True
    End Function

    ''' <summary>
    ''' Values that are not IDataItem remove nothing and give False.
    ''' </summary>
    Public Function Remove(ByVal value As Object) As Boolean
        If TypeOf value Is IDataItem Then
            Return Remove(DirectCast(value, IDataItem).ID)
        End If
        Return False
    End Function

    Public Sub Clear()
        ' GetElements returns a separate list, so removing children while looping over it does not
        ' disturb the loop. Children with other names stay.
        For Each element As XmlElement In GetElements()
            _xmlGroupElement.RemoveChild(element)
        Next
    End Sub

    ''' <summary>
    ''' Writes fresh copies in document order from index on, so the array needs room for Count items
    ''' past index.
    ''' </summary>
    Public Sub CopyTo(ByVal array() As T, ByVal index As Integer)
        For Each item As T In Me
            array(index) = item
            index += 1
        Next
    End Sub

#End Region

    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        ' All items are read up front, so the enumeration does not change if the XML changes while
        ' it runs.
        Dim items As New List(Of T)
        For Each element As XmlElement In GetElements()
            items.Add(CreateItem(element))
        Next
        Return items.GetEnumerator
    End Function

    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

End Class
