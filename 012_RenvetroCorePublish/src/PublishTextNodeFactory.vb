' Builds a PublishTextNode from a TextItem, copying its text and its embedded image blobs.
Imports Renvetro.Publish
Imports Renvetro.Data.Fenbetix

Public Class PublishTextNodeFactory
  Inherits PublishNodeFactory
  Public Sub New(ByVal id As String)
    MyBase.New(id)
  End Sub

  Public Overrides Function CreatePublishNode(ByVal item As Data.IDataItem) As PublishNode
    Dim textNode As New PublishTextNode(CType(item, Fact.ISimpleFact).ID, _
      CType(item, Data.ITitle).Title, item.GetType.Name)
    Dim ti As TextItem = item
    ' Text or blobs that are Nothing are skipped, so the node keeps whatever values it already
    ' holds for them.
    If Not ti.Text Is Nothing Then
      textNode.Text = ti.Text
    End If
    If Not ti.Blobs Is Nothing Then
      textNode.EmbeddedImages = ti.Blobs
    End If
    Return textNode
  End Function

  Public Overrides Sub ApplySectionProperties(ByVal node As PublishSectionNode)
    ' nothing to apply
  End Sub
End Class
