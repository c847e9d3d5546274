''' <summary>
''' Trigger container with key and position indexers, also an ICollection, whose Items overloads
''' return the triggers for a fact id, one overload also taking a fact group.
''' </summary>
Public Interface ITriggerCollection
    Inherits System.Collections.ICollection
    Property ID() As String
    Default Property Item(ByVal index As Integer) As ITrigger
    Default Property Item(ByVal key As String) As ITrigger
    ReadOnly Property Items(ByVal factId As String) As ITrigger()
    ReadOnly Property Items(ByVal factId As String, ByVal factGroup As String) As ITrigger()
    Function Contains(ByVal key As String) As Boolean
End Interface
