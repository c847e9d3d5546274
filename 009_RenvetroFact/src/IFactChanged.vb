''' <summary>
''' Receives the FactChanged notices of a fact collection.
''' </summary>
<CLSCompliant(True)> _
Public Interface IFactChanged

    Sub NotifyFactChanged(ByVal sender As Object, ByVal e As FactChangedEventArgs)

End Interface
