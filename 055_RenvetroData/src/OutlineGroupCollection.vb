' Keyed collection of outline node collections, each stored under its own ID, held together with
' the content model passed at construction.
Imports System.Collections.ObjectModel
Public Class OutlineGroupCollection
  Inherits KeyedCollection(Of String, IOutlineNodeCollection)
#Region "Private"

#End Region

#Region "Intitialization"
  Private _contentModel As ContentModel
  ''' <summary>
  ''' Keys come from each collection's ID, so adding a second collection with an existing ID is
  ''' rejected by the base KeyedCollection.
  ''' </summary>
  Protected Overrides Function GetKeyForItem(ByVal item As IOutlineNodeCollection) As String
    Return item.ID
  End Function
  Public Sub New(ByVal contentModel As ContentModel)
    MyBase.New()
    Me._contentModel = contentModel
  End Sub

  Public Sub Refresh()
  End Sub

  ''' <summary>
  ''' Calls RemoveAt(0) until the count is zero, so every removal goes through the base RemoveAt.
  ''' </summary>
  Public Overloads Sub RemoveAll()
    Do While MyBase.Count > 0
      MyBase.RemoveAt(0)
    Loop
  End Sub

  ''' <summary>
  ''' The setter ignores the assigned value, so items change only through the base collection
  ''' methods.
  ''' </summary>
  Public Overloads Property Item(ByVal key As String) As IOutlineNodeCollection
    Get
      Return MyBase.Item(key)
    End Get
    Set(ByVal value As IOutlineNodeCollection)

    End Set
  End Property

  Public ReadOnly Property ContentModel() As ContentModel
    Get
      Return Me._contentModel
    End Get
  End Property



#End Region

#Region "Public Methods"

  Public Function Serialize() As String
    Return ""
  End Function
  Public Sub Serialize(ByRef stream As System.IO.Stream)

  End Sub

#End Region

End Class
