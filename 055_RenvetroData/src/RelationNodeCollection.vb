' Holds the child RelationNode list of one relation node, or a top-level list when no parent is
' given, and points each added node's ParentNode (and, at top level, its SiblingNodes) back here.
' Lookups by ID, LongID, or ID plus group scan direct children. SelectSingleNode,
' SelectSingleNodeByLongID, SelectNodes and the keyed RemoveAll also descend through every child's
' Nodes. Serialize writes a Relationships root by hand and embeds each node's XmlSerializer
' output. WriteXml and ReadXml let XmlSerializer handle the whole collection, and Deserialize
' depends on that. Saving and deleting the stored form are handed to an optional
' ISaveRelationNodesStrategy.
Imports System.Collections.ObjectModel
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Xml.Schema


<CLSCompliant(True), XmlRoot("Relationships")> _
Public Class RelationNodeCollection
    Implements IRelationNodeCollection, IXmlSerializable

#Region "Private and internal members"
    ''' <summary>
    ''' Owner of this list: Add copies it into each item's ParentNode, and Nothing marks a top-level
    ''' list.
    ''' </summary>
    Private _parentNode As RelationNode
    Private _id As String

    ''' <summary>
    ''' Friend so that Deserialize can take the nodes out of the temporary collection it reads.
    ''' RemoveAll and Deserialize replace this object instead of clearing it, so an enumerator
    ''' created earlier keeps walking the old list.
    ''' </summary>
    Friend _internalCollection As New Collection(Of RelationNode)
    ''' <summary>
    ''' Root element name written by Serialize. It matches the XmlRoot name that XmlSerializer, and
    ''' therefore Deserialize, expects.
    ''' </summary>
    Dim baseName As String = "Relationships"
    Private _saveRelationNodesStrategy As ISaveRelationNodesStrategy
    ''' <summary>
    ''' Only the IsDirty property touches this flag; Add, Remove and Deserialize leave it as it is.
    ''' </summary>
    Private _isDirty As Boolean = False
#End Region


#Region "Constructors"
    ''' <summary>
    ''' Leaves the list top-level with no ID. XmlSerializer needs a parameterless constructor to
    ''' create the temporary instance that Deserialize reads into.
    ''' </summary>
    Sub New()

    End Sub

    Sub New(ByVal parentNode As RelationNode)
        _parentNode = parentNode
    End Sub

    Sub New(ByVal id As String, ByVal baseName As String, ByVal parentNode As RelationNode)
        _parentNode = parentNode
        _id = id
    End Sub
#End Region

#Region "Public Properties"
    <XmlAttribute("ID")> _
    Public Property ID() As String Implements IRelationNodeCollection.ID
        Get
            Return _id
        End Get

        Set(ByVal Value As String)
            _id = Value

        End Set
    End Property
    Public ReadOnly Property Count() As Integer Implements IRelationNodeCollection.Count
        Get
            Return _internalCollection.Count
        End Get
    End Property

    ''' <summary>
    ''' A child list sets the item's ParentNode to its owner. A top-level list sets ParentNode to
    ''' Nothing and SiblingNodes to itself. Duplicate IDs are not checked, so the ID lookups then
    ''' return the first match.
    ''' </summary>
    Public Sub Add(ByVal item As Renvetro.Data.RelationNode) Implements IRelationNodeCollection.Add
        Try
            item.ParentNode = _parentNode
            If _parentNode Is Nothing Then
                item.SiblingNodes = Me
            End If
            _internalCollection.Add(item)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' If Add throws, the exception is swallowed and Nothing is returned instead of the new node,
    ''' so callers must test the result.
    ''' </summary>
    Public Function Add(ByVal id As String, ByVal groupID As String) As RelationNode Implements IRelationNodeCollection.Add
        Dim node As New RelationNode(id, groupID)
        Try
            Add(node)
            Return node
        Catch
            Return Nothing
        End Try

    End Function
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Direct children win. Only when no direct child has the ID does it search each child's
    ''' subtree in turn, depth first, returning the first hit or Nothing; the group is ignored.
    ''' Example: with children A and B, where A's subtree also holds a B, key B returns the direct
    ''' child B.
    ''' </summary>
    Public Function SelectSingleNode(ByVal key As String) As RelationNode Implements IRelationNodeCollection.SelectSingleNode
        Dim rNode As RelationNode = Nothing
        If Contains(key) Then
            rNode = Me.Item(key)
        Else
            For Each p As RelationNode In _internalCollection
                rNode = p.Nodes.SelectSingleNode(key)
                If rNode IsNot Nothing Then
                    Exit For
                End If
            Next
        End If
        Return rNode
    End Function
    ''' <summary>
    ''' Same search order as SelectSingleNode, but it matches on LongID.
    ''' </summary>
    Public Function SelectSingleNodeByLongID(ByVal key As String) As RelationNode Implements IRelationNodeCollection.SelectSingleNodeByLongID
        Dim rNode As RelationNode = Nothing
        If ContainsLongID(key) Then
            rNode = ItemByLongID(key)
        Else
            For Each p As RelationNode In _internalCollection
                rNode = p.Nodes.SelectSingleNodeByLongID(key)
                If rNode IsNot Nothing Then
                    Exit For
                End If
            Next
        End If
        Return rNode
    End Function
    ''' <summary>
    ''' Checks direct children only, by exact ID; descendants are not examined.
    ''' </summary>
    Public Function Contains(ByVal key As String) As Boolean Implements IRelationNodeCollection.Contains
        For Each child As RelationNode In _internalCollection
            If child.ID = key Then
                Return True
            End If

        Next
        Return False
    End Function
    Public Function ContainsLongID(ByVal key As String) As Boolean Implements IRelationNodeCollection.ContainsLongID
        For Each child As RelationNode In _internalCollection
            If child.LongID = key Then
                Return True
            End If

        Next
        Return False
    End Function

    ''' <summary>
    ''' Positions follow insertion order; an index outside 0 to Count-1 makes the underlying
    ''' Collection throw.
    ''' </summary>
    Public Property Item(ByVal index As Integer) As RelationNode
        Get
            Return _internalCollection(index)
        End Get
        Set(ByVal Value As RelationNode)

        End Set
    End Property
    ''' <summary>
    ''' Returns the first direct child with this ID, or Nothing.
    ''' </summary>
    Public Property Item(ByVal key As String) As RelationNode
        Get
            Dim s As RelationNode = Nothing
            For Each child As RelationNode In _internalCollection
                If child.ID = key Then
                    s = child : Exit For
                End If
            Next
            Return s
        End Get
        Set(ByVal Value As RelationNode)

        End Set
    End Property
    Public Property ItemByLongID(ByVal key As String) As RelationNode Implements IRelationNodeCollection.ItemByLongID
        Get
            Dim s As RelationNode = Nothing
            For Each child As RelationNode In _internalCollection
                If child.LongID = key Then
                    s = child : Exit For
                End If
            Next
            Return s
        End Get
        Set(ByVal Value As RelationNode)

        End Set
    End Property

    ''' <summary>
    ''' Explicit implementation of the interface indexer, so it is reachable only through an
    ''' IRelationNodeCollection reference. Both ID and group must match among direct children.
    ''' </summary>
    Private Property IRelationNodeCollection_Item(ByVal key As String, ByVal groupId As String) As RelationNode Implements IRelationNodeCollection.Item
        Get
            For Each child As RelationNode In _internalCollection
                If child.ID = key And child.GroupID = groupId Then
                    Return child
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal Value As RelationNode)

        End Set
    End Property
    ''' <summary>
    ''' Collects matches from this level downward, each level before its children.
    ''' </summary>
    Public Function SelectNodes(ByVal key As String) As Collection(Of RelationNode) Implements IRelationNodeCollection.SelectNodes
        Dim relations As New Collection(Of RelationNode)
        Dim n As RelationNode = Nothing
        SelectNodesSub(key, Me, relations)
        Return relations
    End Function

    ''' <summary>
    ''' At each level only the first child with the key is added, because SelectSingleNode returns a
    ''' single node; the walk then recurses into every child's Nodes. Example: a level holding two
    ''' children with ID A adds only the first, but matches inside either child's subtree are still
    ''' found.
    ''' </summary>
    Private Sub SelectNodesSub(ByVal key As String, ByVal nodes As IRelationNodeCollection, ByRef RelationNodes As Collection(Of RelationNode))
        Dim nTemp As RelationNode = Nothing
        If nodes.Contains(key) Then
            nTemp = nodes.SelectSingleNode(key)
            RelationNodes.Add(nTemp)
        End If
        For Each nTemp In nodes
            SelectNodesSub(key, nTemp.Nodes, RelationNodes)
        Next
    End Sub

    ''' <summary>
    ''' Writes through Serialize(stream) into memory, rewinds, and joins the text back together. The
    ''' first line read back is the opening tag name, and ReadLine drops the line break after it, so
    ''' the concatenation forms one tag. Example: ID R1 and no nodes gives &lt;Relationships
    ''' ID="R1"&gt;&lt;/Relationships&gt; followed by a line break. If the first line were an XML
    ''' declaration, it would be dropped.
    ''' </summary>
    Public Function Serialize() As String Implements IRelationNodeCollection.Serialize

        Dim ms As IO.Stream = New IO.MemoryStream(1024)

        Serialize(ms)

        ms.Flush()
        ms.Position = 0

        Dim sr As New IO.StreamReader(ms)

        Dim sTemp As String = sr.ReadLine()

        Dim s As String = sr.ReadToEnd()

        'So You get the entire Serialized data in the format of xml.

        If Not sTemp.StartsWith("<?xml version=") Then
            Return sTemp + s
        Else
            If s.Length = 0 Then
                Return sTemp
            Else
                Return s
            End If
        End If
    End Function
    ''' <summary>
    ''' Writes the root by hand, then serializes each node separately and copies its XML without the
    ''' declaration XmlSerializer puts on the first line, so a single well-formed document results.
    ''' The ID attribute is written only when ID is neither Nothing nor empty.
    ''' </summary>
    Public Sub Serialize(ByRef stream As System.IO.Stream) Implements IRelationNodeCollection.Serialize

        Dim ns As New XmlSerializerNamespaces

        ' The writer is flushed but never closed, because closing a StreamWriter also closes the
        ' caller's stream, and Serialize() reads that stream back afterwards.
        Dim sw As New IO.StreamWriter(stream)
        sw.WriteLine("<" & baseName)
        If (ID IsNot Nothing) AndAlso (ID <> "") Then
            sw.Write(" ID=""" + ID + """")
        End If
        sw.Write(">")
        sw.Flush()

        ' An empty prefix and namespace pair keeps XmlSerializer from adding xsi and xsd
        ' declarations to each node.
        ns.Add("", "")

        ' Serializes every item as RelationNode, whereas WriteXml uses each node's runtime type.
        Dim x As New XmlSerializer(GetType(RelationNode))

        For Each r As RelationNode In _internalCollection

            Dim ms As IO.Stream = New IO.MemoryStream(1024)
            Dim sTemp As String
            Dim s As String

            x.Serialize(ms, r, ns)

            ms.Position = 0

            Dim sr As New IO.StreamReader(ms)
            sTemp = sr.ReadLine()
            s = sr.ReadToEnd()

            'So You get the entire Serialized data in the format of xml.

            If Not sTemp.StartsWith("<?xml version=") Then
                sw.WriteLine(sTemp + s)
            Else
                If s.Length = 0 Then
                    sw.WriteLine(sTemp)
                Else
                    sw.WriteLine(s)
                End If
            End If

        Next

        ' The final flush pushes out the closing tag and leaves the caller's stream positioned
        ' just after it.
        sw.WriteLine("</" & baseName & ">")
        sw.Flush()

    End Sub

    ''' <summary>
    ''' Removes only the first direct child that matches both ID and group, then returns True at
    ''' once, so the enumerator never advances over the changed list. Returns False when nothing
    ''' matches; descendants are not searched.
    ''' </summary>
    Public Function Remove(ByVal id As String, ByVal groupId As String) As Boolean Implements IRelationNodeCollection.Remove
        Dim i As Integer = 0
        For Each child As RelationNode In _internalCollection
            If child.ID = id And child.GroupID = groupId Then
                _internalCollection.RemoveAt(i)
                Return True
            End If
            i = i + 1
        Next
        Return False
    End Function

    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements IRelationNodeCollection.CopyTo
        _internalCollection.CopyTo(array, index)
    End Sub

    Public ReadOnly Property IsSynchronized() As Boolean Implements IRelationNodeCollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements IRelationNodeCollection.SyncRoot
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns the class's own enumerator, which reads by index and does not detect changes made
    ''' during a For Each.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements IRelationNodeCollection.GetEnumerator
        Return New RelationNodeCollectionEnumerator(_internalCollection)
    End Function
#End Region

#Region " RelationNodeCollectionEnumerator Class"
    ''' <summary>
    ''' Index-based enumerator over the list it was given. Count is reread on every MoveNext, so
    ''' items added during enumeration are visited, and a removal at or before the cursor makes the
    ''' next item be skipped.
    ''' </summary>
    Private Class RelationNodeCollectionEnumerator
        Implements IEnumerator

        '
        'Enumerators are positioned before the first element
        'until the first MoveNext() call.
        '
        Private cursor As Integer = -1

        Private _internalCollection As Collection(Of RelationNode)

        Public Sub New(ByRef relationNodeCollection As Collection(Of RelationNode))
            _internalCollection = relationNodeCollection
        End Sub

        ''' <summary>
        ''' Valid only after MoveNext has returned True; at cursor -1 or past the end, the
        ''' Collection indexer throws.
        ''' </summary>
        Public ReadOnly Property Current() As Object Implements IEnumerator.Current
            Get
                Return _internalCollection.Item(cursor)
            End Get
        End Property

        ''' <summary>
        ''' Example: with three items, the cursor goes to 0, 1 and 2 returning True, then stays at 2
        ''' and returns False. An empty list returns False at once, since -1 is not less than -1.
        ''' </summary>
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            If cursor < _internalCollection.Count - 1 Then
                cursor = cursor + 1
                Return True
            Else
                Return False
            End If

        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            cursor = -1
        End Sub

    End Class
#End Region


    ''' <summary>
    ''' Swaps in a new empty list instead of clearing, so existing enumerators keep the old nodes,
    ''' and the removed nodes' ParentNode and SiblingNodes are left as they were.
    ''' </summary>
    Public Sub RemoveAll() Implements IRelationNodeCollection.RemoveAll
        _internalCollection = New Collection(Of RelationNode)
    End Sub

#Region "IPersist"
    ''' <summary>
    ''' Writes the text into a memory stream using the StreamWriter default UTF-8 encoding, rewinds,
    ''' and reads it back through Deserialize(stream); the stream grows past its initial capacity as
    ''' needed. Closing the writer afterwards also closes the memory stream.
    ''' </summary>
    Public Sub Deserialize(ByVal serializedData As String) Implements IRelationNodeCollection.Deserialize
        Dim m As IO.MemoryStream = New IO.MemoryStream(serializedData.Length)
        Dim sw As New IO.StreamWriter(m)
        sw.Write(serializedData)
        sw.Flush()
        sw.BaseStream.Position = 0
        Deserialize(sw.BaseStream)
        sw.Close()
    End Sub
    ''' <summary>
    ''' Reads a whole new collection, then takes over its ID and nodes, each added through Add;
    ''' current children are replaced, not merged.
    ''' </summary>
    Public Sub Deserialize(ByVal stream As System.IO.Stream) Implements IRelationNodeCollection.Deserialize
        ' Because the class implements IXmlSerializable, XmlSerializer calls ReadXml on a fresh
        ' instance. ReadXml's Add points each node's SiblingNodes at that temporary list, so
        ' re-adding the nodes here sets their ParentNode to this list's owner and, at top level,
        ' their SiblingNodes to this list.
        Dim x As New XmlSerializer(Me.GetType)
        Dim t As Type = Me.GetType
        Dim relationNodes As RelationNodeCollection = x.Deserialize(stream)
        Me.ID = relationNodes.ID
        _internalCollection = New Collection(Of RelationNode)
        For Each n As RelationNode In relationNodes._internalCollection
            Add(n)
        Next
    End Sub


    ''' <summary>
    ''' Goes through OuterXml text, so the element must be a Relationships element, or XmlSerializer
    ''' throws.
    ''' </summary>
    Public Sub Deserialize(ByVal xmlElement As System.Xml.XmlElement) Implements IRelationNodeCollection.Deserialize
        Me.Deserialize(xmlElement.OuterXml)
    End Sub

    Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
        Return Nothing
    End Function

    ''' <summary>
    ''' Called by XmlSerializer with the reader on the Relationships element. Only the ID attribute
    ''' is used and the rest are skipped; MoveToElement returns the reader to the element before its
    ''' content is read.
    ''' </summary>
    Public Sub ReadXml(ByVal reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml
        reader.MoveToElement()
        If reader.HasAttributes Then
            While reader.MoveToNextAttribute
                If reader.Name = "ID" Then
                    Me.ID = (reader.Value)
                End If
            End While
            reader.MoveToElement()
        End If

        ' Reads children while the reader sits on an element named RelationNode, each through its
        ' own XmlSerializer and Add. The loop stops at any other name or at an end element, and a
        ' closing tag is then consumed so the caller's reader continues after this element.
        If Not reader.IsEmptyElement Then
            reader.Read()
            While reader.Name = "RelationNode"
                Dim s As New XmlSerializer(GetType(RelationNode))
                Me.Add(CType(s.Deserialize(reader), RelationNode))
                reader.Read()
                If reader.NodeType = XmlNodeType.EndElement Then
                    Exit While
                End If
            End While
            If reader.NodeType = XmlNodeType.EndElement Then
                reader.ReadEndElement()
            End If
        End If
    End Sub

    ''' <summary>
    ''' XmlSerializer writes the Relationships start and end tags around this method. In VB a
    ''' Nothing string equals "", so a Nothing ID also writes no attribute. For Each over Me goes
    ''' through RelationNodeCollectionEnumerator, and each node is written with a serializer for its
    ''' runtime type and empty namespaces.
    ''' </summary>
    Public Sub WriteXml(ByVal writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml

        Dim ns As New XmlSerializerNamespaces
        ns.Add("", "")

        If ID <> "" Then
            writer.WriteStartAttribute("ID")
            writer.WriteString(ID)
            writer.WriteEndAttribute()
        End If

        Dim n As RelationNode
        For Each n In Me
            Dim s As New XmlSerializer(n.GetType)
            s.Serialize(writer, n, ns)
        Next

    End Sub
#End Region

#Region "ISaveRelationNodes"
    ''' <summary>
    ''' All matches are collected before any is removed, so the tree is not changed while
    ''' it is walked.
    ''' </summary>
    Private Sub RemoveAll(ByVal key As String, ByVal groupId As String) Implements IRelationNodeCollection.RemoveAll

        Dim relations As Collection(Of RelationNode) = Nothing

        relations = New Collection(Of RelationNode)
        ' The walk starts at this level and covers the whole subtree; nodes are removed in the
        ' order found, each parent before its descendants.
        CollectNodes(key, groupId, Me, relations)

        For Each r As RelationNode In relations
            If r.GroupID = groupId Then
                r.Remove()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Pre-order walk in which both ID and group must match. A node is tested before its children,
    ''' and a matching node's children are still searched. Example: an A in group G holding another
    ''' A in group G yields both, outer first.
    ''' </summary>
    Private Sub CollectNodes(ByVal key As String, ByVal groupId As String, ByVal nodes As IRelationNodeCollection, ByVal found As Collection(Of RelationNode))
        For Each n As RelationNode In nodes
            If n.ID = key And n.GroupID = groupId Then
                found.Add(n)
            End If
            CollectNodes(key, groupId, n.Nodes, found)
        Next
    End Sub

    ''' <summary>
    ''' Does nothing when no strategy is set; IsDirty is neither read nor cleared here.
    ''' </summary>
    Sub Save() Implements IRelationNodeCollection.Save
        If SaveRelationNodesStrategy IsNot Nothing Then
            SaveRelationNodesStrategy.Save(Me)
        End If
    End Sub

    Public Property SaveRelationNodesStrategy As ISaveRelationNodesStrategy Implements IRelationNodeCollection.SaveRelationNodesStrategy
        Get
            Return _saveRelationNodesStrategy
        End Get
        Set(ByVal value As ISaveRelationNodesStrategy)
            _saveRelationNodesStrategy = value
        End Set
    End Property


    Public Property IsDirty As Boolean Implements IRelationNodeCollection.IsDirty
        Get
            Return _isDirty
        End Get
        Set(ByVal value As Boolean)
            _isDirty = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Copies by round-tripping the XML text from Serialize, so only the ID and the nodes' XML
    ''' carry over; SaveRelationNodesStrategy and IsDirty are not in that text.
    ''' </summary>
    Public Function CreateClonedRelationNodeCollection() As IRelationNodeCollection Implements IRelationNodeCollection.CreateClonedRelationNodeCollection
        Dim helper As New XMLSerializerHelper(Of RelationNodeCollection)
        helper.Deserialize(Serialize())
        Return helper.TargetObject
    End Function

    ''' <summary>
    ''' Deletes the stored form through the strategy and leaves the in-memory nodes in place; with
    ''' no strategy it does nothing.
    ''' </summary>
    Public Sub RemovePersistedData() Implements IRelationNodeCollection.RemovePersistedData
        If SaveRelationNodesStrategy IsNot Nothing Then
            SaveRelationNodesStrategy.Remove()
        End If
    End Sub

End Class
