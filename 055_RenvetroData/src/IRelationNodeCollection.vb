' Contract for a tree of RelationNode lists. It offers lookups by ID, LongID, or ID plus group,
' single and bulk removal, serialization to and from string, stream and XML, cloning, and
' persistence through a pluggable ISaveRelationNodesStrategy.
Imports System
Imports System.Collections
Imports System.Collections.ObjectModel
Imports System.Xml
Imports System.Xml.Serialization

<CLSCompliant(True)> _
Public Interface IRelationNodeCollection
    Inherits ICollection

    Property ID() As String

    Property ItemByLongID(ByVal key As String) As RelationNode
    ''' <summary>
    ''' In RelationNodeCollection this indexer looks only at direct children, and both ID and group
    ''' must match.
    ''' </summary>
    Default Property Item(ByVal key As String, ByVal groupId As String) As RelationNode
    Function Contains(ByVal key As String) As Boolean
    Function ContainsLongID(ByVal key As String) As Boolean

    Function Remove(ByVal key As String, ByVal groupId As String) As Boolean
    Sub RemoveAll(ByVal key As String, ByVal groupId As String)
    Sub RemoveAll()
    Sub RemovePersistedData()
    Function Serialize() As String
    Sub Serialize(ByRef stream As System.IO.Stream)
    Sub Deserialize(ByVal serializedData As String)
    Sub Deserialize(ByVal xmlElement As System.Xml.XmlElement)
    Sub Deserialize(ByVal stream As System.IO.Stream)

    Function SelectSingleNode(ByVal key As String) As RelationNode
    Function SelectSingleNodeByLongID(ByVal key As String) As RelationNode
    Function SelectNodes(ByVal key As String) As Collection(Of RelationNode)
    Sub Add(ByVal item As RelationNode)
    Function Add(ByVal id As String, ByVal groupID As String) As RelationNode
    Sub Save()

    ''' <summary>
    ''' In RelationNodeCollection, Save and RemovePersistedData delegate to this strategy and do
    ''' nothing while it is Nothing.
    ''' </summary>
    Property SaveRelationNodesStrategy As ISaveRelationNodesStrategy

    Property IsDirty As Boolean

    Function CreateClonedRelationNodeCollection() As IRelationNodeCollection

End Interface
