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
        ''' <summary>
        ''' Views of a published table for the desktop and for the mobile app (068's PublishTable)
        ''' </summary>
        Desktop
        Mobile
        MobileSmall
        MobileCurrent
    End Enum
End Namespace
