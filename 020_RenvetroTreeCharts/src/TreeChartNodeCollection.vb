Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Xml.Serialization
Imports Renvetro.Data

''' <summary>
''' Holds the members of one parent node, or the model's top level when the parent is Nothing, and
''' keeps each member's ParentNode pointing at that parent. Inserting an item hooks its Update and
''' PropertyChanged into this collection's Update; removing it unhooks both and raises Update. The
''' class also offers lookup by ID among direct members, a depth-first search of the subtree, a
''' recursive node count, and recursive reset or clearing of layout data.
''' </summary>
Public Class TreeChartNodeCollection
    Inherits BindingList(Of TreeChartNode)
    Public Event Update(ByVal sender As Object)

    Public Sub New(ByVal parentNode As TreeChartNode)
        _parentNode = parentNode
    End Sub
    Public Sub Deserialize(ByVal serializedData As String)
        Dim helper As New Renvetro.Data.XMLSerializerHelper(Of TreeChartNodeCollection)(Me)
        helper.Deserialize(serializedData)
    End Sub

    Private _parentNode As TreeChartNode
    <XmlIgnore()> _
    Public Property ParentNode() As TreeChartNode
        Get
            Return _parentNode
        End Get
        Set(ByVal value As TreeChartNode)
            _parentNode = value
        End Set
    End Property

    Protected Overloads Overrides Sub InsertItem(ByVal index As Integer, ByVal item As TreeChartNode)


        ' The parent is set before the base insert, so ListChanged listeners already see the new
        ' relation. No Update is raised here; callers such as AppendChild raise it.
        item.ParentNode = _parentNode

        MyBase.InsertItem(index, item)
        AddHandler item.Update, AddressOf NotifyUpdate
        AddHandler item.PropertyChanged, AddressOf NotifyPropertyChanged

    End Sub

    Protected Overloads Overrides Sub RemoveItem(ByVal index As Integer)

        ' The item is read before the base removal, because afterward the index points at the next
        ' item. Its ParentNode is left as it was.
        Dim item As TreeChartNode = (Me(index))
        RemoveHandler item.Update, AddressOf NotifyUpdate
        RemoveHandler item.PropertyChanged, AddressOf NotifyPropertyChanged
        MyBase.RemoveItem(index)
        RaiseEvent Update(Me)

    End Sub
    Public Function Serialize() As String
        Dim helper As New Renvetro.Data.XMLSerializerHelper(Of TreeChartNodeCollection)(Me)
        Return helper.Serialize()
    End Function
    Private Function Contains1(ByVal key As String) As Boolean
        Try
            ' True only when a direct member has this ID; the subtree is not searched.
            Dim result As TreeChartNode = Me(key)
            If result Is Nothing Then Return False Else Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Default Public Overloads Property Item(ByVal key As String) As TreeChartNode
        Get
            ' Linear scan of direct members only. Reading node.ID also assigns a generated ID to
            ' any member that lacks one. The first match wins if IDs repeat.
            For Each node As TreeChartNode In Me
                If node.ID = key Then Return node
            Next
            Return Nothing
        End Get
        Set(ByVal value As TreeChartNode)

        End Set
    End Property

    Public Function SelectSingleNode(ByVal key As String) As TreeChartNode
        Dim result As TreeChartNode = Nothing
        ' Direct members are checked first, then each member's subtree depth-first in list order,
        ' so a shallower match wins over deeper ones. Nothing is returned when no node matches.
        If Contains1(key) Then
            result = Me(key)

        Else
            For Each node As TreeChartNode In Me

                result = node.Nodes.SelectSingleNode(key)

                If result IsNot Nothing Then Exit For
            Next
        End If
        Return result
    End Function

    Public Sub NotifyPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent Update(sender)
    End Sub

    Public Sub NotifyUpdate(ByVal sender As Object)
        RaiseEvent Update(sender)
    End Sub

    Public Function CountNodesInTree() As Integer

        ' Counts direct members plus every descendant. Example: two top nodes, the first with
        ' three children, one of which has one child, gives 2 + 3 + 1 = 6.
        Dim n As Integer = Me.Count

        For Each node As TreeChartNode In Me

            ' Skips leaves; reading Nodes on a leaf still creates its empty list.
            If Not node.Nodes Is Nothing AndAlso node.Nodes.Count > 0 Then

                n = n + node.Nodes.CountNodesInTree()
            End If


        Next

        Return n

    End Function

    ''' <summary>
    ''' Sets Location to Nothing on each member and all their descendants.
    ''' </summary>
    Public Sub RemoveLocationData()

        For Each node As TreeChartNode In Me

            node.RemoveLocationData()

        Next


    End Sub
    ''' <summary>
    ''' Gives each member and every descendant a fresh, zeroed TreeNodeLocation.
    ''' </summary>
    Public Sub InitLocationData()

        For Each node As TreeChartNode In Me

            node.InitLocationData()

        Next


    End Sub
End Class
