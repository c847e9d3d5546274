Namespace Sections

    ''' <summary>
    ''' PlanBody is 0, the default of an unset field. The three appendix layouts follow as 1 to 3.
    ''' </summary>
    Public Enum PublishTableView
        PlanBody
        ''' <summary>
        ''' Appendix with rows by months and columns by years
        ''' </summary>
        AppendixMonthsAndYears
        ''' <summary>
        ''' Appendix with rows by months (only)
        ''' </summary>
        AppendixMonthsOnly
        ''' <summary>
        ''' Appendix with rows by quarters and columns by years
        ''' </summary>
        AppendixQuartersAndYears
    End Enum
End Namespace
