''' <summary>
''' Delayed instruction that holds the id of a single item, given at construction.
''' </summary>
Public Class SelectItemInstruction
    Implements Renvetro.Document.IDelayedInstruction

    Public ItemId As String
    Public Sub New(ByVal ItemId As String)
        Me.ItemId = ItemId
    End Sub
End Class
