''' <summary>
''' The property is settable, so the whole ConditionCollection can be replaced, not just edited.
''' The qualified item is evaluated through its qualifiers.
''' </summary>
Public Interface IQualifiers
    Inherits IEvaluate
    Property Qualifiers() As ConditionCollection
End Interface
