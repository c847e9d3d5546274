' Plain containers for industry report data: a list of reports, each report being a list of ranges
' with an Id, and each range holding a description and a set of decimal figures.
Imports Renvetro.Data

Public Class IndustryReports
    Inherits List(Of IndustryReport)

End Class

Public Class IndustryReport
    Inherits List(Of IndustryRange)

    Public Id As String

End Class

Public Class IndustryRange

    Public Description As String

    Public arn As Decimal
    Public ig As Decimal
    Public i As Decimal
    Public ppen As Decimal

    Public tcl As Decimal
    Public ltd As Decimal

    Public gm As Decimal
    Public sga As Decimal

    Public a As Decimal
    Public pti As Decimal
    Public cr As Decimal
    Public qr As Decimal
    Public tdta As Decimal
    Public ptroa As Decimal
    Public ptroe As Decimal

End Class
