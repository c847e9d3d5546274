''' <summary>
''' Editor for a TextItem that passes the item to an embedded PlanItemProperties editor and binds
''' the page-break check box to the item's PageBreak property.
''' </summary>
Public Class TopicItemProperties
    Dim _item As TextItem
    Property Item() As TextItem
        Get
            Return _item
        End Get
        Set(ByVal Value As TextItem)
            _item = Nothing
            If Not Value Is Nothing Then
                PlanItemProperties1.Item = Value
                ' Clearing the bindings first stops a repeated assignment from adding a second
                ' Checked binding.
                Me.uxPagebreakBeforePrinting.DataBindings.Clear()
                Me.uxPagebreakBeforePrinting.DataBindings.Add(New Binding("Checked", Value, "PageBreak"))
            End If
            _item = Value
        End Set
    End Property
    Public InternalCommands As Renvetro.Views.CommandCollection
End Class
