Namespace Global.Renvetro.Data

    ''' <summary>
    ''' How a fact expression joins its facts, as its Comparison number: All (and) or Any (or).
    ''' </summary>
    Public Enum ItemComparision
        All = 0
        Any = 1
    End Enum

End Namespace
