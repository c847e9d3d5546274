' Models a node in a relationship tree, identified by an ID and a group ID, plus the event
' arguments used to report changes to it. Each node owns a child collection and tracks its parent
' and the sibling collection it sits in. Append, insert and remove edit those collections directly
' and then raise RelationNodesChanged. Data items are not stored: they are fetched by raising
' GetDataItemEvent for a handler to fill in. The XML form is custom, with the combined group/ID
' string as the ID attribute and children as nested RelationNode elements, and Clone round-trips
' through that format.
Imports Renvetro.Fact

Imports System.Xml
Imports System.Xml.Serialization

<CLSCompliant(True)> _
Public Class RelationNodesChangedEventArgs
    Inherits EventArgs

    Private _selectedNode As RelationNode

    Public Sub New()
        'need a public constructor with no params so that partial updates won't give an error
    End Sub

    ''' <summary>
    ''' Carries the node that was added, or Nothing when the change was a removal.
    ''' </summary>
    Public Sub New(ByVal selectedNode As RelationNode)
        _selectedNode = selectedNode
    End Sub

    Public Property SelectedNode() As RelationNode
        Get
            Return _selectedNode
        End Get
        Set(ByVal Value As RelationNode)
            _selectedNode = Value
        End Set
    End Property
End Class

'This is the class that holds the attributes that you use to Serialize or Deserialize
'the class before or during Writing to you a XML file holding your Relationship Information
<XmlRoot("RelationNode"), CLSCompliant(True)> _
Public Class RelationNode
    Implements ISetRelation(Of RelationNode)
    Implements IXmlSerializable
    Implements IInvocationID

    Public Event RelationNodesChanged As RelationNodesChangedHandler
    Public Event GetDataItemEvent As GetDataItemHandler

    Private _id As String
    Private _tag As Object
    ''' <summary>
    ''' Every node starts with its own empty child collection, constructed with a reference to this
    ''' node.
    ''' </summary>
    Private _nodes As RelationNodeCollection = New RelationNodeCollection(Me)
    Private _groupID As String
    Private _parentNode As RelationNode
    ''' <summary>
    ''' The collection this node belongs to; Remove and the Insert methods edit it directly.
    ''' </summary>
    Private _siblingNodes As RelationNodeCollection

    Public Sub New()
        'need to keep no argument default constructor
    End Sub

    Public Sub New(ByVal id As String, ByVal groupID As String)
        Me.New()
        Me.ID = id
        Me.GroupID = groupID
    End Sub

    Public Property ID() As String Implements IInvocationID.ID
        Get
            Return _id
        End Get
        Set(ByVal Value As String)
            _id = Value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property GroupID() As String
        Get
            Return _groupID
        End Get
        Set(ByVal Value As String)
            _groupID = Value
        End Set
    End Property

    <XmlAttribute("ID")> _
    Public Property LongID() As String
        Get
            ' For example, group "people" and ID "42" give "people/42".
            If Not Me.GroupID Is Nothing Then
                Return Me.GroupID & "/" & Me.ID
            Else
                Return Me.ID
            End If
        End Get
        Set(ByVal Value As String)

            ' Splits at the first slash only: "a/b/c" gives group "a" and ID "b/c", while "c"
            ' gives no group and ID "c".
            Dim StrArray() As String = Value.Split("/".ToCharArray(), 2)
            Select Case StrArray.GetUpperBound(0)
                Case 1
                    Me.GroupID = StrArray(0)
                    Me.ID = StrArray(1)
                Case Else
                    Me.GroupID = Nothing
                    Me.ID = StrArray(0)
            End Select
        End Set
    End Property

    <XmlIgnore()> _
    Public Property Tag() As Object
        Get
            Return _tag
        End Get
        Set(ByVal Value As Object)
            _tag = Value
        End Set
    End Property

    <XmlElement("RelationNode")> _
    Public Property Nodes() As RelationNodeCollection
        Get
            Return _nodes
        End Get
        Set(ByVal Value As RelationNodeCollection)
            _nodes = Value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property ParentNode() As RelationNode
        Get
            Return _parentNode
        End Get
        Set(ByVal Value As RelationNode)
            _parentNode = Value
            ' Setting a parent also points SiblingNodes at the parent's child collection, and
            ' clearing the parent clears both.
            If _parentNode Is Nothing Then
                _siblingNodes = Nothing
            Else
                _siblingNodes = _parentNode.Nodes
            End If
        End Set
    End Property

    Public Function GetDataItem() As IDataItem
        Dim e As New GetDataItemEventArgs(Me.ID, Me.GroupID)

        ' The event is raised synchronously, so e.Item is read after all handlers have run; the
        ' result comes only from what a handler put there.
        RaiseEvent GetDataItemEvent(Me, e)
        Return e.Item
    End Function

    <XmlIgnore()> _
    Public Property SiblingNodes() As RelationNodeCollection
        Get
            Return _siblingNodes
        End Get
        Set(ByVal Value As RelationNodeCollection)
            _siblingNodes = Value
        End Set
    End Property

    Private Function GetIndexOfChild(ByVal key As String, ByVal nodes As RelationNodeCollection) _
              As Integer

        ' The position follows enumeration order and matches on ID alone, ignoring the group. Any
        ' exception, such as enumerating Nothing, returns -1 just like a miss.
        Try
            Dim index As Integer = 0

            Dim child As RelationNode
            For Each child In nodes
                If child.ID = key Then
                    Return index
                End If

                index += 1
            Next child
            Return -1
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Public Sub AppendChild(ByVal newChild As RelationNode, _
              ByVal removePreviousRelation As Boolean) Implements ISetRelation(Of RelationNode).AppendChild

        ' With removePreviousRelation, the child is first taken out of its current sibling
        ' collection.
        If removePreviousRelation Then
            newChild.Remove()
        End If

        _nodes.Add(newChild)
        RaiseEvent RelationNodesChanged(Me, New RelationNodesChangedEventArgs(newChild))
    End Sub

    Public Sub InsertAfter(ByVal newNode As RelationNode, ByVal removePreviousRelation As Boolean) Implements ISetRelation(Of RelationNode).InsertAfter
        If removePreviousRelation Then
            newNode.Remove()
        End If

        ' if 'this' child is not in sibling nodes yet, add it
        Dim i As Integer = GetIndexOfChild(Me.ID, _siblingNodes)
        ' If this node is not among its siblings, the new node goes at the end; otherwise it goes
        ' right after this node. For example, with siblings A, B, C and this node B, the new node
        ' lands at index 2, between B and C.
        If i = -1 Then
            _siblingNodes.Add(newNode)
        Else
            _siblingNodes._internalCollection.Insert(i + 1, newNode)
        End If

        ' Joining this node's parent also sets the new node's SiblingNodes to the parent's
        ' children; the fallback below covers a node without a parent.
        newNode.ParentNode = Me.ParentNode
        If newNode.SiblingNodes Is Nothing Then
            newNode.SiblingNodes = Me.SiblingNodes
        End If

        RaiseEvent RelationNodesChanged(Me, New RelationNodesChangedEventArgs(newNode))
    End Sub

    Public Sub InsertBefore(ByVal newNode As RelationNode, ByVal removePreviousRelation As Boolean) Implements ISetRelation(Of RelationNode).InsertBefore
        If removePreviousRelation Then
            newNode.Remove()
        End If

        If removePreviousRelation AndAlso Not newNode.SiblingNodes Is Nothing Then
            newNode.SiblingNodes.Remove(newNode.ID, newNode.GroupID)
        End If

        ' if 'this' child is not in sibling nodes yet, add it
        Dim i As Integer = GetIndexOfChild(Me.ID, _siblingNodes)
        ' Inserting at i places the new node ahead of this one. For example, with siblings A, B, C
        ' and this node B, it lands at index 1.
        If i = -1 Then
            _siblingNodes.Add(newNode)
        Else
            _siblingNodes._internalCollection.Insert(i, newNode)
        End If

        RaiseEvent RelationNodesChanged(Me, New RelationNodesChangedEventArgs(newNode))

        newNode.ParentNode = Me.ParentNode
        If newNode.SiblingNodes Is Nothing Then
            newNode.SiblingNodes = Me.SiblingNodes
        End If
    End Sub

    Public Sub Remove() Implements ISetRelation(Of RelationNode).Remove
        ' A node without a sibling collection is left alone and no event is raised. Otherwise it
        ' is removed by ID and group, and the event carries no selected node.
        If Not _siblingNodes Is Nothing Then
            _siblingNodes.Remove(_id, _groupID)
            RaiseEvent RelationNodesChanged(Me, Nothing)
        End If
    End Sub

    Public Sub RemoveAllChildren() Implements ISetRelation(Of RelationNode).RemoveAllChildren
        ' Child removals also raise the event with Nothing as its arguments.
        _nodes.RemoveAll()
        RaiseEvent RelationNodesChanged(Me, Nothing)
    End Sub

    Public Sub RemoveChild(ByVal childID As String, ByVal childGroupID As String) Implements ISetRelation(Of RelationNode).RemoveChild
        _nodes.Remove(childID, childGroupID)
        RaiseEvent RelationNodesChanged(Me, Nothing)
    End Sub

    Public Sub RemoveChild(ByVal child As RelationNode) Implements ISetRelation(Of RelationNode).RemoveChild
        _nodes.Remove(child.ID, child.GroupID)
        RaiseEvent RelationNodesChanged(Me, Nothing)
    End Sub

#Region "IXmlSerializable Methods"

    Public Function GetSchema() As Schema.XmlSchema Implements IXmlSerializable.GetSchema
        ' No schema is supplied, as IXmlSerializable allows.
        Return Nothing
    End Function

    Public Sub ReadXml(ByVal reader As XmlReader) Implements IXmlSerializable.ReadXml
        ' The ID attribute goes through LongID, so a "group/id" value fills both fields. Other
        ' attributes are skipped, and the reader returns to the element before checking for
        ' content.
        reader.MoveToElement()
        If reader.HasAttributes Then
            While reader.MoveToNextAttribute
                If reader.Name = "ID" Then
                    Me.LongID = reader.Value
                End If
            End While
            reader.MoveToElement()
        End If
        If Not reader.IsEmptyElement Then
            reader.Read()
            ' Each nested RelationNode element is read by a new XmlSerializer, which calls ReadXml
            ' again for that child, and the result is added to this node's children.
            While reader.NodeType = XmlNodeType.Element AndAlso reader.Name = "RelationNode"
                Dim XmlSerializer As New XmlSerializer(GetType(RelationNode))
                Dim Relation As RelationNode = CType(XmlSerializer.Deserialize(reader), RelationNode)
                _nodes.Add(Relation)
                reader.Read()
                If reader.NodeType = XmlNodeType.EndElement Then
                    Exit While
                End If
            End While
        End If
    End Sub

    Public Overridable Sub WriteXml(ByVal writer As XmlWriter) Implements IXmlSerializable.WriteXml
        Dim ns As New XmlSerializerNamespaces
        ' Mapping an empty prefix stops each child element from carrying the default xsi and xsd
        ' namespace declarations.
        ns.Add("", "")

        ' Only LongID is written as an attribute; Tag, the parent and sibling links, and FactIDs
        ' are not part of the XML.
        writer.WriteStartAttribute("ID")
        writer.WriteString(Me.LongID)
        writer.WriteEndAttribute()

        If Not _nodes Is Nothing Then
            Dim relationNode As RelationNode
            Dim relationSerializer As XmlSerializer
            Dim relationNodeType As Type = GetType(RelationNode)
            For Each relationNode In _nodes
                ' Each child is written as a full RelationNode element, which recurses through
                ' WriteXml.
                relationSerializer = New XmlSerializer(relationNodeType)
                relationSerializer.Serialize(writer, relationNode, ns)
            Next relationNode
        End If
    End Sub

#End Region

    Private _qualifierIDs As Generic.Dictionary(Of String, Renvetro.Fact.ParseLongID)
    Private Property IInvocationID_FactIDs() As _
               System.Collections.Generic.Dictionary(Of String, ParseLongID) Implements _
                   IInvocationID.FactIDs
        Get
            Return _qualifierIDs
        End Get
        Set(ByVal Value As System.Collections.Generic.Dictionary(Of String, ParseLongID))
            _qualifierIDs = Value
        End Set
    End Property

    Public Function Clone() As RelationNode
        Dim SerializerClone As New XmlSerializer(GetType(RelationNode))
        Dim Stream As New IO.MemoryStream()

        ' The clone holds only what the XML carries, the IDs and the child tree. Tag, ParentNode,
        ' SiblingNodes, FactIDs and event handlers are not copied, so the clone starts detached.
        SerializerClone.Serialize(Stream, Me)
        Stream.Position = 0

        Return CType(SerializerClone.Deserialize(Stream), RelationNode)
    End Function

    Public Delegate Sub RelationNodesChangedHandler(ByVal sender As Object, ByVal e As RelationNodesChangedEventArgs)
End Class
