' Defines the list nodes of the document tree. Item, ordered and unordered lists all derive from
' the empty abstract ListDocTreeTag, so one type check finds any list. Ordered and unordered lists
' report whether an item node sits directly beneath them. An unordered list works out its bullet
' token by walking up to the nearest enclosing list and asking for that list's token. Every node
' keeps its style on its opening tag and sends component visitors to the shared visitDocTreeTag.
Imports Renvetro.TSD.Entity
Namespace Entity.DocTreeTagEntity.ListDocTreeTagEntity

<Serializable()> _
Public Class ItemListDocTreeTag
    Inherits ListDocTreeTag
    ''' <summary>
    ''' Even though this constructor is empty, the base DocTreeTag constructor still runs and
    ''' creates the placeholder tags.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocTreeTagVisitor) As Object
        Return visitor.visitItemListDocTreeTag(Me)
    End Function
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocComponentVisitor) As Object
        Return visitor.visitDocTreeTag(Me)
    End Function
    Public Overrides Property Style() As DocStyleEntity.DocStyle
        Get
            Return PreDocTag.Style
        End Get
        Set(ByVal value As DocStyleEntity.DocStyle)
            PreDocTag.Style = value
        End Set
    End Property

End Class
End Namespace

Namespace Entity.DocTreeTagEntity.ListDocTreeTagEntity
<Serializable()> _
Public MustInherit Class ListDocTreeTag
    Inherits DocTreeTag
End Class
End Namespace

Namespace Entity.DocTreeTagEntity.ListDocTreeTagEntity
<Serializable()> _
Public Class OrderedListDocTreeTag
    Inherits ListDocTreeTag
    ''' <summary>
    ''' Only direct children are checked, so an item nested deeper does not count, and a list with
    ''' no children returns False.
    ''' </summary>
    Public ReadOnly Property HasDirectListItemChild() As Boolean
        Get
            For Each tag As DocTreeTag In Children
                If TypeOf (tag) Is ItemListDocTreeTag Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocTreeTagVisitor) As Object
        Return visitor.visitOrderedListDocTreeTag(Me)
    End Function
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocComponentVisitor) As Object
        Return visitor.visitDocTreeTag(Me)
    End Function
    Public Overrides Property Style() As DocStyleEntity.DocStyle
        Get
            Return PreDocTag.Style
        End Get
        Set(ByVal value As DocStyleEntity.DocStyle)
            PreDocTag.Style = value
        End Set
    End Property
End Class
End Namespace

Namespace Entity.DocTreeTagEntity.ListDocTreeTagEntity
<Serializable()> _
Public Class UnOrderedListDocTreeTag
    Inherits ListDocTreeTag
    ''' <summary>
    ''' The token is computed on every read, never stored, and each unordered ancestor's Token is
    ''' read in turn, so the work grows with nesting depth.
    ''' </summary>
    Public ReadOnly Property Token() As ListTokenType
        Get
            'The token MUST be derived by the node
            'If the parent is not an unordereded list node type, then assume the list token as the default
            'If the node type is unordered type then loop up the chain until a non-unordered type is found
            'If a non-unordered type is found, then take the last unordered types list type and return the next list type
            Dim tmpNode As Entity.DocComponentEntity.DocComponent = Parent
            ' Climbs past non-list nodes and list items and stops at the first ordered or
            ' unordered list, or at a node that has no parent.
            While (TypeOf (tmpNode) Is ListDocTreeTag = False OrElse TypeOf (tmpNode) Is ItemListDocTreeTag) And tmpNode.Parent IsNot Nothing
                tmpNode = tmpNode.Parent
            End While
            ' Only an enclosing unordered list advances the sequence: Circle_Closed becomes
            ' Circle_Open, Circle_Open becomes Square, and Square stays Square. Example: in ul >
            ' li > ul > li > ul, the outer list finds no list above it and gets Circle_Closed, the
            ' middle list gets Circle_Open and the innermost gets Square.
            If TypeOf (tmpNode) Is ListDocTreeTag AndAlso TypeOf (tmpNode) Is UnOrderedListDocTreeTag Then
                Select Case CType(tmpNode, UnOrderedListDocTreeTag).Token
                    Case ListTokenType.Circle_Closed
                        Return ListTokenType.Circle_Open
                    Case ListTokenType.Circle_Open
                        Return ListTokenType.Square
                    Case ListTokenType.Square
                        Return ListTokenType.Square
                    Case ListTokenType.NotSet
                        Return ListTokenType.Circle_Closed
                End Select
            End If
            ' Reached when the nearest list is ordered or when no list lies above, so an ordered
            ' list in between restarts the sequence at Circle_Closed.
            Return ListTokenType.Circle_Closed
        End Get
    End Property
    ''' <summary>
    ''' Checks direct children only, the same way the ordered list does.
    ''' </summary>
    Public ReadOnly Property HasDirectListItemChild() As Boolean
        Get
            For Each tag As DocTreeTag In Children
                If TypeOf (tag) Is ItemListDocTreeTag Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocTreeTagVisitor) As Object
        Return visitor.visitUnOrderedListDocTreeTag(Me)
    End Function
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocComponentVisitor) As Object
        Return visitor.visitDocTreeTag(Me)
    End Function
    Public Overrides Property Style() As DocStyleEntity.DocStyle
        Get
            Return PreDocTag.Style
        End Get
        Set(ByVal value As DocStyleEntity.DocStyle)
            PreDocTag.Style = value
        End Set
    End Property
End Class
End Namespace

Namespace Entity.DocTreeTagEntity
''' <summary>
''' A tree node for a table, with the table-specific callback on tree-tag visitors and its style on
''' its opening tag.
''' </summary>
<Serializable()> _
Public Class TableDocTreeTag
    Inherits DocTreeTag
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocComponentVisitor) As Object
        Return visitor.visitDocTreeTag(Me)
    End Function
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocTreeTagVisitor) As Object
        Return visitor.visitTableDocTreeTag(Me)
    End Function
    Public Overrides Property Style() As DocStyleEntity.DocStyle
        Get
            Return PreDocTag.Style
        End Get
        Set(ByVal value As DocStyleEntity.DocStyle)
            PreDocTag.Style = value
        End Set
    End Property
End Class
End Namespace
