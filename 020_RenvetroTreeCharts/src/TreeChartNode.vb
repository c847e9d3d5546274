' Represents one chart box with a title, subtitle, free text, attached blobs and a list of child
' nodes, and supports attaching, moving and removing nodes within a tree. Title and Subtitle
' setters raise PropertyChanged, which the owning collection relays as Update. Structural changes
' raise Update directly or through the child collection, so each change climbs collection by
' collection up to the model. ParentNode is not serialized; it is set whenever a node is inserted
' into a collection. Location holds layout data that can be cleared or re-created across a whole
' subtree.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Web
Imports System.Xml.Serialization
Imports Renvetro.Data

<XmlRoot("TreeChartNode")> Public Class TreeChartNode
    Inherits DataItem
    Implements ISetRelation(Of TreeChartNode)

    Public Event Update(ByVal sender As Object)

    Private _title As String
    Private _subtitle As String
    Private _text As String

    Private _blobs As BlobItemCollection
    Private WithEvents _nodes As TreeChartNodeCollection
    Private _parentNode As TreeChartNode
    Private _publishWidth As String
    Private _publishheight As String

''' <summary>
''' An ID is generated on first read when empty: a new Guid string with its four dashes removed,
''' giving 32 hex characters. It is stored in the base class, so it stays stable afterward, and
''' serializing a node always writes one.
''' </summary>
<XmlAttribute("ID")> _
Public Overrides Property ID() As String
Get
If MyBase.ID = "" Then
                MyBase.ID = Replace(Guid.NewGuid().ToString(), "-", "")
            End If
Return MyBase.ID
End Get
Set(ByVal value As String)
MyBase.ID = value
End Set
End Property


<XmlElement("Title")> _
    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
            OnPropertyChanged("Title")
        End Set
    End Property

    <XmlElement("Subtitle")> _
    Public Property Subtitle() As String
        Get
            Return _subtitle
        End Get
        Set(ByVal value As String)
            _subtitle = value
            OnPropertyChanged("Subtitle")
        End Set
    End Property

    ''' <summary>
    ''' Unlike Title and Subtitle, setting Text calls no change notification, so editing only the
    ''' text raises no Update.
    ''' </summary>
    <XmlElement("Text")> _
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property ParentNode() As TreeChartNode
        Get
            Return _parentNode
        End Get
        Set(ByVal value As TreeChartNode)
            _parentNode = value
        End Set
    End Property

    <XmlArray("Blobs"), XmlArrayItem("BlobItem")> _
    Public Property Blobs() As BlobItemCollection
        Get
            Return _blobs
        End Get
        Set(ByVal value As BlobItemCollection)
            _blobs = value
        End Set
    End Property

    <XmlArray("TreeChartNodes"), XmlArrayItem("TreeChartNode")> _
    Public Property Nodes() As TreeChartNodeCollection
        Get

            ' Created with Me as parent, so nodes added here get this node as their ParentNode.
            ' Reading Nodes on a leaf therefore allocates an empty list.
            If _nodes Is Nothing Then
                _nodes = New TreeChartNodeCollection(Me)

            End If

            Return _nodes
        End Get
        Set(ByVal value As TreeChartNodeCollection)
            _nodes = value
        End Set
    End Property

    Public Sub AppendChild(ByVal newChild As TreeChartNode, ByVal removePreviousRelation As Boolean) Implements ISetRelation(Of TreeChartNode).AppendChild

        ' With removePreviousRelation False, the node is not taken out of its old list; Nodes.Add
        ' then repoints its ParentNode to this node.
        If removePreviousRelation AndAlso Not newChild.ParentNode Is Nothing Then
            newChild.ParentNode.Nodes.Remove(newChild)
        End If
        Nodes.Add(newChild)
        ' The collection's InsertItem raises no Update, so this event is what signals the
        ' addition.
        RaiseEvent Update(Me)
    End Sub
    Public Sub InsertAfter(ByVal newNode As TreeChartNode, ByVal removePreviousRelation As Boolean) Implements ISetRelation(Of TreeChartNode).InsertAfter

        If removePreviousRelation AndAlso Not newNode.ParentNode Is Nothing Then newNode.ParentNode.Nodes.Remove(newNode)
        ' newNode becomes a sibling placed right after this node. Removal runs first, so the index
        ' is taken afterward. Example: siblings [A,B,C], C.InsertAfter(A, True) removes A, finds C
        ' at 1 and inserts at 2, giving [B,C,A].
        Dim n As Integer = ParentNode.Nodes.IndexOf(Me)
        ParentNode.Nodes.Insert(n + 1, newNode)
        RaiseEvent Update(Me)

    End Sub
    Public Sub InsertBefore(ByVal newNode As TreeChartNode, ByVal removePreviousRelation As Boolean) Implements ISetRelation(Of TreeChartNode).InsertBefore

        If removePreviousRelation AndAlso Not newNode.ParentNode Is Nothing Then newNode.ParentNode.Nodes.Remove(newNode)
        ' Inserting at this node's own index pushes this node one place right. For example, with
        ' [A,B], B.InsertBefore(X) gives [A,X,B].
        Dim n As Integer = ParentNode.Nodes.IndexOf(Me)
        ParentNode.Nodes.Insert(n, newNode)
        RaiseEvent Update(Me)

    End Sub
    ''' <summary>
    ''' Any exception becomes False. That includes a node whose ParentNode is Nothing, as happens
    ''' for top-level nodes. ParentNode itself is not cleared on removal.
    ''' </summary>
    Public Overrides Function Remove() As Boolean
        Try
            ParentNode.Nodes.Remove(Me)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Interface entry point; it forwards to Remove and discards the Boolean result.
    ''' </summary>
    Private Sub Renvetro_Data_ISetRelation_Item_Remove() Implements Renvetro.Data.ISetRelation(Of Renvetro.TreeCharts.TreeChartNode).Remove
        Remove()
    End Sub

    Public Sub RemoveAllChildren() Implements ISetRelation(Of TreeChartNode).RemoveAllChildren
        Try
            ' Clear goes through ClearItems rather than the overridden RemoveItem, so the
            ' collection raises no Update for this. Exceptions are ignored.
            Nodes.Clear()
        Catch ex As Exception

        End Try

    End Sub
    Public Sub RemoveChild(ByVal childID As String, ByVal childGroupID As String) Implements ISetRelation(Of TreeChartNode).RemoveChild
        Try
            ' Only direct children are searched. An unknown ID leaves the list unchanged.
            Dim child As TreeChartNode = Nodes.Item(childID)

            If child Is Nothing Then

            Else
                RemoveChild(child)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Sub RemoveChild(ByVal child As TreeChartNode) Implements ISetRelation(Of TreeChartNode).RemoveChild
        Try
            ' Goes through the collection's RemoveItem, which unhooks the child's events and
            ' raises Update.
            Nodes.Remove(child)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Relays a property change as a plain Update carrying the original sender.
    ''' </summary>
    Public Sub NotifyPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent Update(sender)
    End Sub

    ''' <summary>
    ''' Bubbles changes from the child list into this node's Update, which its own containing
    ''' collection relays in turn, up to the model.
    ''' </summary>
    Public Sub NotifyUpdate(ByVal sender As Object) Handles _nodes.Update
        RaiseEvent Update(sender)
    End Sub

    ''' <summary>
    ''' Each node starts with an empty location; after RemoveLocationData it is Nothing, so readers
    ''' must check before use.
    ''' </summary>
    Public Location As New TreeNodeLocation

    Public Sub RemoveLocationData()

        Location = Nothing

        ' The Nodes getter creates an empty list when none exists, so this walk recurses through
        ' every descendant.
        If Not Nodes Is Nothing Then Nodes.RemoveLocationData()

    End Sub
    Public Sub InitLocationData()

        Location = New TreeNodeLocation

        If Not Nodes Is Nothing Then Nodes.InitLocationData()

    End Sub

End Class
