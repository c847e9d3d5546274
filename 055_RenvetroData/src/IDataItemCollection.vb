' Contract for a collection of IDataItem objects that is also an IFactCollection and can be
' reached by position or key. It names its base and group and tracks a dirty flag. It saves single
' items, creates items with or without a key, serializes to a string or stream, merges in another
' item or collection, and exposes a BeforeMergeItem event.
Imports System.Collections.Generic
Imports Renvetro.Fact

Public Interface IDataItemCollection
    Inherits ICollection, IFactCollection

    Property BaseName() As String
    Property GroupName() As String
    Property IsDirty() As Boolean

    ''' <summary>
    ''' Shadows hides the inherited indexers, so callers get an IDataItem by position or key.
    ''' </summary>
    Default Shadows Property Item(ByVal index As Integer) As IDataItem
    Default Shadows Property Item(ByVal key As String) As IDataItem

#Region "Persist"

    ''' <summary>
    ''' ByRef lets an implementation replace the caller's item reference.
    ''' </summary>
    Overloads Sub Save(ByRef item As IDataItem)

#End Region

    Function Remove(ByVal key As String) As Boolean
    Function Serialize() As String
    Sub Serialize(ByRef stream As System.IO.Stream)

#Region "Visitor"
    Overloads Function Add() As IDataItem
    Overloads Function Add(ByVal key As String) As IDataItem
    Function GetDataGroupEnum() As DataGroupEnum
#End Region

#Region "Merge Events"
    Overloads Sub Merge(ByVal dataItems As IDataItemCollection)
    Overloads Sub Merge(ByVal dataItem As IDataItem)

    ''' <summary>
    ''' Handler type for merge events.
    ''' </summary>
    Delegate Sub MergeItemEventHandler(ByVal sender As Object, ByVal e As MergeItemEventArgs)

    Event BeforeMergeItem As MergeItemEventHandler

#End Region

End Interface
