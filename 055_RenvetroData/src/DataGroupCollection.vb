Imports System.Collections.ObjectModel
Imports Renvetro.Fact

''' <summary>
''' Data (or setting) groups keyed by their ID. The union of all groups is cached; every
''' shadowed mutator clears the cache so the next access rebuilds it. BeforeMergeItem of every
''' group added here is relayed as this collection's own.
''' </summary>
Public Class DataGroupCollection(Of T As IDataItemCollection)
    Inherits KeyedCollection(Of String, T)

    Public Event BeforeMergeItem As IDataItemCollection.MergeItemEventHandler

    Private _id As String = "DataGroups"
    Private _cacheUnionAllGroups As IDataItemCollection

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The ID is the element name Serialize writes around the groups.
    ''' </summary>
    Public Sub New(ByVal id As String)
        MyBase.New()
        _id = id
    End Sub

    Public Property ID() As String
        Get
            Return _id
        End Get
        Set(ByVal Value As String)
            _id = Value
        End Set
    End Property

    Protected Overrides Function GetKeyForItem(ByVal item As T) As String
        Return item.ID
    End Function

    Default Public Overloads Property Item(ByVal dataGroup As DataGroupEnum) As T
        Get
            Return MyBase.Item(dataGroup.ID)
        End Get
        Set(ByVal Value As T)
        End Set
    End Property

    ''' <summary>
    ''' The groups the union names, seen as one collection. ALLGROUPS is matched by reference
    ''' and served from the cache.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal dataGroupsUnion As DataGroupsUnion) As IDataItemCollection
        Get
            If dataGroupsUnion Is DataGroupsUnion.ALLGROUPS Then
                If _cacheUnionAllGroups Is Nothing Then
                    _cacheUnionAllGroups = New UnionDataItemCollections(Of T)(dataGroupsUnion, Me)
                End If
                Return _cacheUnionAllGroups
            End If
            Return New UnionDataItemCollections(Of T)(dataGroupsUnion, Me)
        End Get
    End Property

    ''' <summary>
    ''' The group the item belongs to, by its DataGroup.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal dataItem As IDataItem) As T
        Get
            Return MyBase.Item(dataItem.DataGroup.ID)
        End Get
    End Property

    ''' <summary>
    ''' Looks up "group/id" in that group. A bare "id" is looked for in every group when
    ''' searchAllGroups is set. Nothing when the group or the item is missing.
    ''' </summary>
    Public Function GetDataItem(ByVal longID As String, ByVal searchAllGroups As Boolean) As IDataItem
        If String.IsNullOrEmpty(longID) Then Return Nothing
        Dim parser As New ParseLongID(longID)
        If parser.GroupID Is Nothing Then
            If Not searchAllGroups Then Return Nothing
            For Each group As T In Me
                If group.Contains(parser.ID) Then
                    Return group.Item(parser.ID)
                End If
            Next
            Return Nothing
        End If
        If Not Me.Contains(parser.GroupID) Then Return Nothing
        Dim dataItems As T = MyBase.Item(parser.GroupID)
        If Not dataItems.Contains(parser.ID) Then Return Nothing
        Return dataItems.Item(parser.ID)
    End Function

    Public Shadows Sub Add(ByVal item As T)
        _cacheUnionAllGroups = Nothing
        MyBase.Add(item)
    End Sub

    Public Shadows Function Remove(ByVal key As String) As Boolean
        _cacheUnionAllGroups = Nothing
        Return MyBase.Remove(key)
    End Function

    Public Shadows Function Remove(ByVal item As T) As Boolean
        _cacheUnionAllGroups = Nothing
        Return MyBase.Remove(item)
    End Function

    Public Shadows Sub Clear()
        _cacheUnionAllGroups = Nothing
        MyBase.Clear()
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
        MyBase.InsertItem(index, item)
        RemoveHandler item.BeforeMergeItem, AddressOf OnBeforeMergeItem
        AddHandler item.BeforeMergeItem, AddressOf OnBeforeMergeItem
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        RemoveHandler Me.Items(index).BeforeMergeItem, AddressOf OnBeforeMergeItem
        MyBase.RemoveItem(index)
    End Sub

    Private Sub OnBeforeMergeItem(ByVal sender As Object, ByVal e As MergeItemEventArgs)
        RaiseEvent BeforeMergeItem(sender, e)
    End Sub

#Region "Serialization"

    Public Function Serialize() As String
        Dim stream As IO.Stream = New IO.MemoryStream(1024)
        Me.Serialize(stream)
        stream.Position = 0
        Dim reader As New IO.StreamReader(stream)
        Return reader.ReadToEnd().Replace("<?xml version=""1.0"" encoding=""utf-8""?>", "")
    End Function

    ''' <summary>
    ''' Each group writes straight to the stream, so the writer is flushed around them to keep
    ''' the wrapper tags in order. The writer is not closed, which leaves the stream open.
    ''' </summary>
    Public Sub Serialize(ByRef stream As IO.Stream)
        Dim writer As New IO.StreamWriter(stream)
        writer.Write("<" & Me.ID & ">")
        writer.Flush()

        For Each group As T In Me
            group.Serialize(stream)
        Next

        writer.Write("</" & Me.ID & ">")
        writer.Flush()
    End Sub

#End Region

End Class
