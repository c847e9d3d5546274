' Lets callers test single table cells against a yes-or-no condition.
Imports Renvetro.Tables

Public Interface ICellCriteria
    Function Satisfies(ByVal Cell As ICell) As Boolean
End Interface
