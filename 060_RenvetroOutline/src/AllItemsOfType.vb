' Shows every item of one data group as an outline, and offers that group's types for insertion.
' DrawOutline builds the tree through OutlineFactoryTreeview2 from the document's shared
' outline-node collection for the group, and routes that collection's update events to the base
' class's BeginUpdate and EndUpdate. Cleanup detaches those handlers and disposes the factory; it
' runs before each redraw and on disposal. DataGroup must be set before Init.
Imports Renvetro.Data
Imports Renvetro.Document
Public Class AllItemsOfType
    Inherits AllItemsBase

    Private TreeNodeFactory As OutlineFactoryTreeview2(Of TypeAwareOutlineNode)
    Private OutlineNodes As IOutlineNodeCollection

    Dim _DataGroup As DataGroup
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property DataGroup() As DataGroup
        Get
            Return _DataGroup
        End Get
        Set(ByVal Value As DataGroup)
            ' Setting the group also sets the caption to the group's name.
            _DataGroup = Value
            ' Set text
            MyBase.Text = _DataGroup.Name
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return _DataGroup.Name

    End Function

#Region "Outline"
    Public Overrides Sub DrawOutline()
        If Not TreeNodeFactory Is Nothing Then
            ' The previous factory and its handlers are released before a redraw, so they do not
            ' keep reacting to the shared collection.
            Cleanup()
        End If

        TreeView.BeginUpdate()

        ' Unselect the item, otherwise the treeview will maintain the selected node even though it does not appear in the treeview
        Me.UnselectItem()

        TreeView.Nodes.Clear()

        ' Use our document's outline nodes collection to avoid accidental double loading
        OutlineNodes = Me.Document.OutlineNodesCollections(_DataGroup.Id)

        AddHandler OutlineNodes.BeginUpdate, AddressOf BeginUpdate
        AddHandler OutlineNodes.EndUpdate, AddressOf EndUpdate

        TreeNodeFactory = New OutlineFactoryTreeview2(Of TypeAwareOutlineNode)(Me.Document.ContentModel, OutlineNodes, TreeView.Nodes)
        AddHandler TreeNodeFactory.OutlineFactoryEvent, AddressOf NotifyOutlineFactoryEvent
        TreeNodeFactory.CreateNodeCollection()
        TreeView.ExpandAll()

        TreeView.EndUpdate()
    End Sub

    Private Sub Cleanup()
        RemoveHandler TreeNodeFactory.OutlineFactoryEvent, AddressOf NotifyOutlineFactoryEvent
        TreeNodeFactory.Dispose()
        TreeNodeFactory = Nothing

        RemoveHandler OutlineNodes.BeginUpdate, AddressOf BeginUpdate
        RemoveHandler OutlineNodes.EndUpdate, AddressOf EndUpdate

        OutlineNodes = Nothing
    End Sub

    Protected Overrides Function GetDataTypes() As System.Collections.Generic.IList(Of Renvetro.Document.DataType)
        ' The group itself serves as the list of types offered in the Insert menu.
        Return _DataGroup
    End Function

    Public Overrides Function CanInsert(ByVal DataType As Renvetro.Document.DataType, ByVal Node As System.Windows.Forms.TreeNode) As Boolean
        ' Insertion depends only on whether the type belongs to the group. The node is ignored.
        Return _DataGroup.Contains(DataType)
    End Function
#End Region

    ''' <summary>
    ''' The factory and the handlers are released only when a tree has been drawn.
    ''' </summary>
    Private Sub AllItemsOfType_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If Not TreeNodeFactory Is Nothing Then
            Cleanup()
        End If
    End Sub
End Class
