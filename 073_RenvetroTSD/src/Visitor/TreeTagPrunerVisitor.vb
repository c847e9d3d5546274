' Scans DocTreeTag nodes for element names on an exclusion list and remembers a matching node for
' the caller to read afterwards. Every element kind is checked the same way and content nodes are
' ignored. The visitor itself neither walks nor changes the tree.
Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Entity
Imports Renvetro.TSD.Entity.DocTreeTagEntity
Imports Renvetro.TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity

Namespace Visitor
Public Class TreeTagPrunerVisitor
    Implements IDocTreeTagVisitor

    Private _Root As DocTreeTag
    Private _ExclusionList As New List(Of String)
    Private _FirstExclusionTreeTag As DocComponentEntity.DocComponent
    Private _ExclusionInLineStyleAttributeNames As List(Of String)

    Public ReadOnly Property ExclusionInLineStyleAttributeNames() As List(Of String)
        Get
            Return _ExclusionInLineStyleAttributeNames
        End Get
    End Property

    ''' <summary>
    ''' Holds whichever matching node was visited last, since every match overwrites the previous
    ''' one; it stays Nothing if none matched.
    ''' </summary>
    Public ReadOnly Property RandomExclusionTag() As DocTreeTag
        Get
            Return _FirstExclusionTreeTag
        End Get
    End Property

    ''' <summary>
    ''' The given list replaces the empty default and is matched case-sensitively against trimmed
    ''' tag names.
    ''' </summary>
    Sub New(ByVal exclusionList As List(Of String), ByVal root As DocTreeTag)
        _ExclusionList = exclusionList

        _Root = root
    End Sub

    Public ReadOnly Property Root() As DocTreeTag
        Get
            Return _Root
        End Get
    End Property

    ''' <summary>
    ''' Content nodes are never checked against the exclusion list.
    ''' </summary>
    Public Function visitContentDocTreeTag(ByVal docTreeTag As DocTreeTag) As Boolean Implements IDocTreeTagVisitor.visitContentDocTreeTag

    End Function

    Public Function visitHTMLDocTreeTag(ByVal docTreeTag As DocTreeTag) As Boolean Implements IDocTreeTagVisitor.visitHTMLDocTreeTag
        ' The root has no parent, so it is never recorded even when its name is excluded.
        If _ExclusionList.Contains(docTreeTag.Name.Trim) And Not docTreeTag.Parent Is Nothing Then
            _FirstExclusionTreeTag = docTreeTag
        End If
    End Function

    ''' <summary>
    ''' Other element kinds reuse the same name check.
    ''' </summary>
    Public Function visitImageDocTreeTag(ByVal imageTreeTag As ImageDocTreeTag) As Boolean Implements IDocTreeTagVisitor.visitImageDocTreeTag
        visitHTMLDocTreeTag(imageTreeTag)
    End Function

    Public Function visitItemListDocTreeTag(ByVal itemListTreeTag As ItemListDocTreeTag) As Boolean Implements IDocTreeTagVisitor.visitItemListDocTreeTag
        visitHTMLDocTreeTag(itemListTreeTag)
    End Function

    Public Function visitOrderedListDocTreeTag(ByVal orderedListTreeTag As OrderedListDocTreeTag) As Boolean Implements IDocTreeTagVisitor.visitOrderedListDocTreeTag
        visitHTMLDocTreeTag(orderedListTreeTag)
    End Function

    Public Function visitTableDocTreeTag(ByVal tableTreeTag As TableDocTreeTag) As Boolean Implements IDocTreeTagVisitor.visitTableDocTreeTag
        visitHTMLDocTreeTag(tableTreeTag)
    End Function

    Public Function visitUnOrderedListDocTreeTag(ByVal unOrderedListTreeTag As UnOrderedListDocTreeTag) As Boolean Implements IDocTreeTagVisitor.visitUnOrderedListDocTreeTag
        visitHTMLDocTreeTag(unOrderedListTreeTag)
    End Function

End Class
End Namespace
