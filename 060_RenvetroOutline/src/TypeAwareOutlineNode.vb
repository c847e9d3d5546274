' Tree node holding a data item; setting it also sets both icon keys to the item's Id.
Imports Renvetro.Document

Public Class TypeAwareOutlineNode
    Inherits Renvetro.Data.OutlineTreeNode

    Public Sub New()
    End Sub

    Public Property DataItem() As Renvetro.Document.DataType
        Get
            Return Me._DataItem
        End Get
        Set(ByVal Value As Renvetro.Document.DataType)
            Me._DataItem = Value
            ' Value must not be Nothing, since its Id is read here.
            Me.ImageKey = Value.Id
            Me.SelectedImageKey = Me.ImageKey
        End Set
    End Property

    Private _DataItem As Renvetro.Document.DataType

End Class
