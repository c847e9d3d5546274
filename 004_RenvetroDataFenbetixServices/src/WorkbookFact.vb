' Read-only fact whose Value is the Value of the workbook range named by ID, looked up with a
' False flag on every read; assigning Value throws ApplicationException.
Imports Renvetro.Fact
Imports Renvetro.Tables

Public Class WorkbookFact
    Implements ISimpleFact

    Public Workbook As Tables.IWorkbook
    Private _id As String

    Property ID As String Implements Fact.ISimpleFact.ID
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Property Value As Object Implements Fact.ISimpleFact.Value
        Get

            Return Workbook.GetRangeItem(_id, False).Value
        End Get
        Set(ByVal value As Object)
            Throw New ApplicationException("Readonly property cannot be set")
        End Set
    End Property
End Class
