''' <summary>
''' The logical connectives or, and, xor, equivalence and negation as enum values.
''' </summary>
Public Enum LogicalOperators
    [or]
    [and]
    [xor]
    eqv
    [not]
End Enum
