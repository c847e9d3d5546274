' Keeps relation node collections keyed by their ID and writes them out together. Items are looked
' up by integer index, by string key, or by a RelationGroupEnum whose GroupID is the key.
' Serialize wraps each collection's own output in a RelationshipGroups element on a shared stream.
' Merge either replaces the contents of the collection with the same ID or adds a clone of a new
' one.
Imports Renvetro.Fact

Imports System.Collections.ObjectModel
Imports System.Xml.Serialization

Public Class RelationGroupCollection
    Inherits KeyedCollection(Of String, IRelationNodeCollection)

    Protected Overrides Function GetKeyForItem(ByVal item As IRelationNodeCollection) As String
        ' The key is taken from the item when it is added, so assigning item.ID directly leaves
        ' the old key in the lookup; ChangeID updates both.
        Return item.ID
    End Function

    Public Sub ChangeID(ByVal relationNodes As IRelationNodeCollection, ByVal newKey As String)
        ' The lookup is rekeyed before the item's ID changes, and the collection is saved
        ' afterwards. ChangeItemKey throws if the item is not in this collection or if the new key
        ' is already in use.
        Me.ChangeItemKey(relationNodes, newKey)
        relationNodes.ID = newKey
        relationNodes.Save()
    End Sub

    <XmlElement("RelationNode")> _
    Default Public Shadows Property Item(ByVal index As Integer) As IRelationNodeCollection
        Get
            Try
                ' An index out of range returns Nothing instead of throwing.
                Return MyBase.Item(index)
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal Value As IRelationNodeCollection)
            MyBase.Item(index) = Value
        End Set
    End Property

    Default Public Shadows Property Item(ByVal relationshipGroup As RelationGroupEnum) As IRelationNodeCollection
        Get
            ' A missing GroupID throws KeyNotFoundException from the base indexer, unlike the
            ' integer overload.
            Return MyBase.Item(relationshipGroup.GroupID)
        End Get
        Set(ByVal Value As IRelationNodeCollection)
        End Set
    End Property

    Default Public Shadows Property Item(ByVal key As String) As IRelationNodeCollection
        Get
            Return MyBase.Item(key)
        End Get
        Set(ByVal Value As IRelationNodeCollection)
        End Set
    End Property

#Region "Serialization utility functions"

    Public Function Serialize() As String
        Dim stream As IO.Stream
        stream = New System.IO.MemoryStream(1024)
        Me.Serialize(stream)
        stream.Position = 0
        Dim reader As New System.IO.StreamReader(stream)
        ' Every occurrence of this exact XML declaration is removed, so the returned text carries
        ' none even if several were written into the stream.
        Return reader.ReadToEnd().Replace("<?xml version=""1.0"" encoding=""utf-8""?>", "")
    End Function

    Public Sub Serialize(ByRef stream As IO.Stream)
        ' The writer is never disposed, which leaves the caller's stream open for the collections
        ' that write into it.
        Dim writer As New IO.StreamWriter(stream)
        writer.Write("<RelationshipGroups>")
        ' The opening tag is flushed before each collection writes straight to the stream, so it
        ' lands ahead of their bytes; the closing tag is flushed the same way.
        writer.Flush()

        Dim relationNodes As IRelationNodeCollection
        For Each relationNodes In Me
            relationNodes.Serialize(stream)
        Next relationNodes

        writer.Write("</RelationshipGroups>")
        writer.Flush()
    End Sub

    Public Function RemoveAll(ByVal key As String, ByVal groupID As String) As Boolean
        Dim relationGroupCollection As IRelationNodeCollection
        For Each relationGroupCollection In Me
            ' Every collection is asked to drop entries that match the key and group.
            relationGroupCollection.RemoveAll(key, groupID)
        Next relationGroupCollection
    End Function

#End Region

#Region "Merge"

    '!!!!!! Main Merge function which performs merge of a relationnodecollection into an already 
    'existing Relationgroup.
    Public Sub Merge(ByVal relationNodes As IRelationNodeCollection)
        ' A Nothing argument is ignored.
        If Not relationNodes Is Nothing Then
            ' A Nothing ID also fails here, because VB compares Nothing as equal to an empty
            ' string.
            If relationNodes.ID = "" Then
                Throw New Exception("RelationNodes must have an ID value so that it can be added to the RelationGroups")
            End If
            If Me.Contains(relationNodes.ID) Then
                'merge into an exsisting relationnodecollection
                Dim existingRelationNodes As RelationNodeCollection = CType(Me.Item(relationNodes.ID), RelationNodeCollection)
                ' Merging a collection into itself is skipped, since clearing it first would drop
                ' its own nodes.
                If Not existingRelationNodes Is relationNodes Then
                    ' Contents are replaced, not combined. Afterwards the existing object holds
                    ' exactly the incoming nodes and keeps its identity for any code that already
                    ' holds a reference to it.
                    existingRelationNodes.RemoveAll()

                    Dim relationNode As RelationNode
                    For Each relationNode In relationNodes
                        existingRelationNodes.Add(relationNode)
                    Next relationNode
                End If

            Else
                ' An unknown ID adds the result of CreateClonedRelationNodeCollection, not the
                ' argument itself.
                Me.Add(relationNodes.CreateClonedRelationNodeCollection())
            End If
        End If
    End Sub

#End Region
End Class
