' Binding list of publish nodes that relays each contained node's GetStyle request through its own
' GetStyle event. An owner that handles that single event can then answer style lookups for every
' node it holds. Handlers are attached on insert and set, and detached on remove, set and clear,
' so each contained node keeps one subscription. The class also offers XML round-tripping, a
' depth-first search by outline reference, and a recursive node count.
Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports Renvetro.Data
Imports Renvetro.Data.Styles

<XmlRoot("PublishNodeCollection")> Public Class PublishNodeCollection : Inherits BindingList(Of PublishNode)

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As PublishNode)
        MyBase.InsertItem(index, item)
        AddHandler item.GetStyle, AddressOf NotifyGetStyle
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        ' Detaches before the base removal, because Me(index) no longer refers to the node
        ' afterwards.
        RemoveHandler Me(index).GetStyle, AddressOf NotifyGetStyle
        MyBase.RemoveItem(index)
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As PublishNode)
        ' The outgoing node is detached before it is replaced, so it no longer reaches this
        ' collection's handler.
        RemoveHandler Me(index).GetStyle, AddressOf NotifyGetStyle
        MyBase.SetItem(index, item)
        AddHandler item.GetStyle, AddressOf NotifyGetStyle
    End Sub

    Protected Overrides Sub ClearItems()
        ' Detaches every node first, because after MyBase.ClearItems the nodes can no longer be
        ' reached.
        For Each node As PublishNode In Me
            RemoveHandler node.GetStyle, AddressOf NotifyGetStyle
        Next
        MyBase.ClearItems()
    End Sub

    Public Sub Deserialize(ByVal serializedData As String)
        Dim serialiser As New XMLSerializerHelper(Of PublishNodeCollection)(Me)
        serialiser.Deserialize(serializedData)
    End Sub
    Public Function Serialize() As String
        Dim serialiser As New XMLSerializerHelper(Of PublishNodeCollection)(Me)
        Return serialiser.Serialize
    End Function

    ''' <summary>
    ''' The handler writes its result into the ByRef style; with no handler attached, style keeps
    ''' the caller's value.
    ''' </summary>
    Public Delegate Sub GetStyleEventHandler(ByVal Sender As Object, ByVal styleID As String, ByRef style As Styles.StyleItem)
    Public Event GetStyle As GetStyleEventHandler
    Private Sub NotifyGetStyle(ByVal Sender As Object, ByVal styleID As String, ByRef style As Styles.StyleItem)
        RaiseEvent GetStyle(Sender, styleID, style)
    End Sub

    ''' <summary>
    ''' Pre-order search using reference identity: a node's own descendants are searched before its
    ''' later siblings, and the first match is returned. Returns Nothing if no node refers to
    ''' refItem.
    ''' </summary>
    Public Function SelectNode(ByVal refItem As IOutlineNode) As PublishNode
        For Each node As PublishNode In Me
            If node.RefItem Is refItem Then
                Return node
            End If
            If TypeOf node Is IPublishNodeChildren Then
                Dim returnNode As PublishNode = CType(node, IPublishNodeChildren).Nodes.SelectNode(refItem)
                If Not returnNode Is Nothing Then
                    Return returnNode
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Counts nodes at every depth. For example, two top-level nodes, one of which has three
    ''' children, give 5.
    ''' </summary>
    Public Function NumberOfNodesInBranch() As Integer

        Dim nodesCount As Integer = 0
        NumberOfNodesInBranchSub(nodesCount, Me)

        Return nodesCount
    End Function

    Private Sub NumberOfNodesInBranchSub(ByRef nodesCount As Integer, ByVal nodes As PublishNodeCollection)

        For Each node As PublishNode In nodes
            nodesCount = nodesCount + 1
            If TypeOf node Is IPublishNodeChildren = True Then

                Dim pnc As IPublishNodeChildren = CType(node, IPublishNodeChildren)
                ' Child collections that are Nothing or empty add nothing and are not entered.
                If pnc.Nodes IsNot Nothing AndAlso pnc.Nodes.Count > 0 Then
                    NumberOfNodesInBranchSub(nodesCount, pnc.Nodes)
                End If
                pnc = Nothing

            End If

        Next


    End Sub

End Class
