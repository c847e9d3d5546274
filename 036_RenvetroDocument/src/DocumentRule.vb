''' <summary>
''' DocumentRules stores DocumentRule entries keyed by each entry's Key; each DocumentRule maps that
''' key to a list of item names.
''' </summary>
Public Class DocumentRules
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, Renvetro.Document.DocumentRule)

    Protected Overrides Function GetKeyForItem(ByVal item As Renvetro.Document.DocumentRule) _
    As String
        Return item.Key

    End Function
End Class

<System.ComponentModel.DefaultProperty("Items")> _
Public Class DocumentRule
    Public Key As String
    Public Items As System.Collections.Generic.List(Of String)

End Class
