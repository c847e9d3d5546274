' Contract for a disposable collection of IOutlineNode objects that is bound to an
' IOutlineFactory. Nodes can be added directly, from a key, title and DataGroupEnum, or from an
' IDataItem. They can be found by key, by key and group, or by RelationNode. Begin update, end
' update, refresh and optimized refresh each have an event, and the Notify methods take relation
' and fact changes. The contract also covers checking nodes, building new outlines from checked
' nodes, outline numbering and serialization.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports Renvetro.Fact


<CLSCompliant(True)> _
Public Interface IOutlineNodeCollection
    Inherits ICollection, IDisposable

    Delegate Sub BeginUpdateHandler(ByVal sender As Object)
    Delegate Sub EndUpdateHandler(ByVal sender As Object)
    Delegate Sub AfterRefreshHandler(ByVal sender As Object)
    ''' <summary>
    ''' Unlike the other three handler types, this one also receives a node.
    ''' </summary>
    Delegate Sub AfterRefreshOptimizedHandler(ByVal sender As Object, ByVal node As IOutlineNode)

    Event BeginUpdate As BeginUpdateHandler
    Event EndUpdate As EndUpdateHandler
    Event AfterRefresh As AfterRefreshHandler
    Event AfterRefreshOptimized As AfterRefreshOptimizedHandler

    Sub OnBeginUpdate(ByVal sender As Object)
    Sub OnEndUpdate(ByVal sender As Object)
    Property ID As String

    Property Factory() As IOutlineFactory

    Sub Add(ByVal item As IOutlineNode)
    Function Add(ByVal key As String, ByVal title As String, ByVal dataGroup As DataGroupEnum) As IOutlineNode
    Function Add(ByVal dataItem As IDataItem) As IOutlineNode

    Function SelectSingleNode(ByVal key As String) As IOutlineNode
    Function SelectSingleNode(ByVal key As String, ByVal groupID As String) As IOutlineNode

    Function SelectSingleNode(ByVal relation As RelationNode) As IOutlineNode
    Function SelectNodes(ByVal key As String) As Collection(Of IOutlineNode)
    ''' <summary>
    ''' This overload hands its matches back through a ByRef Object instead of a typed return value.
    ''' </summary>
    Sub SelectNodes(ByVal key As String, ByRef outlineNodes As Object)

    Default Property Item(ByVal key As String) As IOutlineNode
    Default Property Item(ByVal index As Integer) As IOutlineNode
    ''' <summary>
    ''' There are three default indexers: by key, by position, and by key together with a group ID.
    ''' </summary>
    Default Property Item(ByVal key As String, ByVal groupID As String) As IOutlineNode

    Sub Remove(ByVal item As IOutlineNode)
    Sub Clear()
    Property UseAutoRefresh() As Boolean
    Property IsSortedByTitle() As Boolean
    Sub Refresh()
    Sub RefreshOptimized()
    Sub RefreshOptimized(ByVal node As IOutlineNode)

    Sub NotifyRelationNodesChanged(ByVal sender As Object, ByVal e As RelationNodesChangedEventArgs)
    Sub NotifyFactChanged(ByVal sender As Object, ByVal e As FactChangedEventArgs)
    Sub NotifyAfterRefresh(ByVal sender As Object)

    Function SelectSiblingNodes(ByVal node As Renvetro.Data.IOutlineNode) As IOutlineNodeCollection
    Function SelectNextSiblingNode(ByVal node As IOutlineNode) As IOutlineNode
    Sub Accept(ByVal visitor As Renvetro.Data.IVisitor)
    Sub CheckAll()
    Sub UnCheckAll()
    Function CreateOutlineFromCheckedNodes() As IOutlineNodeCollection
    Function CreateOutlineFromCheckedNodes(ByVal includeSections As Boolean) As IOutlineNodeCollection
    Sub ApplyOutlineNumbers()
    ''' <summary>
    ''' startNode is optional and defaults to Nothing.
    ''' </summary>
    Sub ApplyOutlineNumbers(ByVal baseOutlineNumber As String, Optional ByVal startNode As IOutlineNode = Nothing)
    Sub ApplyOutlineNumbers(ByVal startNode As IOutlineNode)
    Sub RemoveOutlineNumbers()

    Function Serialize() As String
    Sub Serialize(ByRef stream As System.IO.Stream)

End Interface
