' Position of an insert rule's row; members start at 1, so a default zero matches none.
Namespace Windows.Forms
Public Enum InsertRuleRowType
    NoInsertOrDelete = 1
    FirstRow = 2
    MiddleRow = 3
    LastRow = 4
End Enum
End Namespace
