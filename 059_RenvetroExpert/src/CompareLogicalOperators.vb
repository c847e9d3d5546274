''' <summary>
''' Operators for comparing values: equivalence, negation, less than, greater than.
''' </summary>
Public Enum CompareLogicalOperators
    eqv
    [not]
    lt '<
    gt '>
End Enum
