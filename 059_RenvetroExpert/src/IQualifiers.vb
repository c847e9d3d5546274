''' <summary>
''' The property is settable, so the whole ConditionCollection can be replaced, not just edited.
''' </summary>
Public Interface IQualifiers
    Property Qualifiers() As ConditionCollection
End Interface
