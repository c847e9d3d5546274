' Each instance is one ParentChild link read from XML attributes: the item's ID, its ParentID, its
' Order among siblings and its Type. The factory's GetRelationNodeCollection sorts an array of
' these links with Array.Sort, which calls CompareTo, so that orphans and parents tend to come
' first. It then re-queues any item whose parent node is not yet built. CompareTo matches items
' through virtual keys. These prefix the Type to the ID and "topic/" to the ParentID, except for
' appendix entries, so a child's parent key equals its parent's own key.
Imports System.Xml.Serialization
Imports Renvetro.Data.Fenbetix.VB6

Namespace VB6
<XmlRoot("ParentChild")> _
 Public Class ParentChildItem
     Inherits DataItem

    Private _parentID As String
    Private _order As Integer
    Private _type As String

    <XmlAttribute("ID")> _
    Public Overrides Property ID() As String
        Get
            Return MyBase.ID
        End Get
        Set(ByVal value As String)
            ' Tolerate IDs in the form "group.key"
            Dim idParts() As String = value.Split(".".ToCharArray())
            ' A value with no dot is kept whole, and "" stays "". With a dot only the second part
            ' is kept, so "topic.42" stores "42" and "a.b.c" stores "b".
            If idParts.Length = 1 Then
                MyBase.ID = idParts(0)
            Else
                MyBase.ID = idParts(1)
            End If
        End Set
    End Property

    <XmlAttribute("ParentID")> _
    Public Property ParentID() As String
        Get
            Return _parentID
        End Get
        Set(ByVal value As String)
            _parentID = value
        End Set
    End Property

    ''' <summary>
    ''' For Type "appendix" the bare ID is used, and this check is case-sensitive. Every other type
    ''' is prefixed, so Type "topic" with ID "42" gives "topic/42".
    ''' </summary>
    Private ReadOnly Property VirtualID() As String
        Get
            Return If(Type = "appendix", ID, Type & "/" & ID)
        End Get
    End Property

    ''' <summary>
    ''' An empty parent stays empty. A parent containing "appendix" in any case is used as is. Every
    ''' other parent is taken to be a topic: ParentID "42" gives "topic/42", which matches the
    ''' VirtualID of a topic item with ID "42".
    ''' </summary>
    Private ReadOnly Property VirtualParentID() As String
        Get
            Return If(ParentID = "", ParentID, If(ParentID.ToLower.Contains("appendix"), ParentID, "topic/" & ParentID))
        End Get
    End Property

    ''' <summary>
    ''' Order only ranks items that share the same virtual parent; across different parents it is
    ''' never consulted.
    ''' </summary>
    <XmlAttribute("Order")> _
    Public Property Order() As Integer
        Get
            Return _order
        End Get
        Set(ByVal value As Integer)
            _order = value
        End Set
    End Property

    <XmlAttribute("Type")> _
    Public Property Type() As String
        Get
            Return _type
        End Get
        Set(ByVal value As String)
            _type = value
        End Set
    End Property

    '  RELATION BETWEEN PCIs
    ' WHEN IDs = ParentIDs
    ' FirstSort :: Orphan Parents are first in the array
    ' SecondSort :: Then numeric IDs (appendix) are first


    Public Overrides Function CompareTo(ByVal obj As Object) As Integer
        ' Orphans sort first, siblings sort by Order, a parent comes before its own child, and
        ' numeric IDs come before others. Any pair not settled by these rules is ordered by parent ID.
        If obj Is Nothing Then
            Return 1
        End If
        Dim otherObject As ParentChildItem = CType(obj, ParentChildItem)

        ' An orphan other item with a non-orphan this item puts this item after it. Two orphans
        ' fall through to the sibling rule below.
        If otherObject.VirtualParentID = "" And VirtualParentID <> "" Then
            Return 1
        End If

        ' Siblings, including two orphans, are ranked by Order alone, and equal Order gives 0.
        If otherObject.VirtualParentID = VirtualParentID Then
            If otherObject.Order > Order Then
                Return -1
            ElseIf otherObject.Order < Order Then
                Return 1
            Else
                Return 0
            End If
        End If

        ' The other item is this item's parent, so this item sorts after it. The next check is the
        ' mirror case.
        If otherObject.VirtualID = VirtualParentID Then
            Return 1
        End If

        If VirtualID = otherObject.VirtualParentID Then
            Return -1
        End If

        If VirtualParentID = "" And otherObject.VirtualParentID <> "" Then
            Return -1
        End If

        If VirtualParentID <> "" And otherObject.VirtualParentID = "" Then
            Return 1
        End If

        ' By this point both items have parents, the parents differ, and neither item is the
        ' other's parent. Only then does the numeric test on the VirtualID decide.
        If StringHelper.IsNumeric(VirtualID) And Not StringHelper.IsNumeric(otherObject.VirtualID) Then
            Return -1
        End If

        If Not StringHelper.IsNumeric(VirtualID) And StringHelper.IsNumeric(otherObject.VirtualID) Then
            Return 1
        End If

        ' An ordinal comparison of parent keys groups children of different parents the same way
        ' under every culture.
        Return String.Compare(VirtualParentID, otherObject.VirtualParentID, StringComparison.Ordinal)
    End Function

    ''' <summary>
    ''' Follows the same rule order as CompareTo but on the raw ID and ParentID, with no type
    ''' prefixes. Its final tie-break is case-insensitive: by ParentID when both items have one,
    ''' otherwise by ID.
    ''' </summary>
    Public Function CompareToOLD(ByVal obj As Object) As Integer

        If obj Is Nothing Then
            Return 1
        End If
        Dim otherObject As ParentChildItem = CType(obj, ParentChildItem)

        If otherObject.ParentID = "" And ParentID <> "" Then
            Return 1
        End If

        If otherObject.ParentID = ParentID Then
            If otherObject.Order > Order Then
                Return -1
            ElseIf otherObject.Order < Order Then
                Return 1
            Else
                Return 0
            End If
        End If

        If otherObject.ID = ParentID Then
            Return 1
        End If

        If ID = otherObject.ParentID Then
            Return -1
        End If

        If ParentID = "" And otherObject.ParentID <> "" Then
            Return -1
        End If

        If ParentID <> "" And otherObject.ParentID = "" Then
            Return 1
        End If

        If StringHelper.IsNumeric(ID) And Not StringHelper.IsNumeric(otherObject.ID) Then
            Return -1
        End If

        If Not StringHelper.IsNumeric(ID) And StringHelper.IsNumeric(otherObject.ID) Then
            Return 1
        End If

        If ParentID <> "" And otherObject.ParentID <> "" Then
            Return String.Compare(ParentID, otherObject.ParentID, True)
        Else
            Return String.Compare(ID, otherObject.ID, True)
        End If
    End Function
End Class
End Namespace
