''' <summary>
''' Holds a TreeChartItem and hands it to PlanItemProperties1 only when it isn't Nothing, so
''' clearing Item leaves that control on the previous item. InternalCommands is a plain public
''' field.
''' </summary>
Public Class TreechartItemProperties
    Private _item As Renvetro.Data.Fenbetix.TreeChartItem
    Public Property Item() As Renvetro.Data.Fenbetix.TreeChartItem
        Get
            Return _item
        End Get
        Set(ByVal value As Renvetro.Data.Fenbetix.TreeChartItem)
            _item = value
            If _item IsNot Nothing Then
                Me.PlanItemProperties1.Item = value
            End If
        End Set
    End Property
    Public InternalCommands As Renvetro.Views.CommandCollection
End Class
