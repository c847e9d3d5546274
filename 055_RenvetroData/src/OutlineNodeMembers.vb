Partial Public Class OutlineNode

    ''' <summary>
    ''' A node for the item with this ID in this group, as copies of an outline are built.
    ''' </summary>
    Public Sub New(ByVal id As String, ByVal title As String, ByVal dataGroup As DataGroupEnum, ByVal dataItemType As System.Type)
        Me.New()
        _id = id
        _title = title
        _dataGroup = dataGroup
        _dataItemType = dataItemType
    End Sub

    ''' <summary>
    ''' Visitor walk of one outline node: the node, then its children, then PopSection, so a
    ''' visitor that opens a section at the node closes it after the children.
    ''' </summary>
    Public Sub Accept(ByVal visitor As IVisitor) Implements IOutlineNode.Accept
        visitor.Visit(Me)
        If _nodes IsNot Nothing AndAlso CType(_nodes, IOutlineNodeCollection).Count > 0 Then
            CType(_nodes, IOutlineNodeCollection).Accept(visitor)
        End If
        visitor.PopSection(Me)
    End Sub

End Class
