' Imports accounting figures from QuickBooks into the spreadsheet model by passing the spreadsheet
' and the public range IDs to QuickBooksCommunicator.Merge, either as actuals or as a
' growth-adjusted forecast. The public fields must be set before either import is called. After a
' merge completes, the Accounting fact is set to True inside an edit scope and ImportSuccess
' becomes True. An ApplicationException from the merge is shown to the user and leaves
' ImportSuccess as it was.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Renvetro.Tables
Imports Renvetro.Import
Imports Renvetro.Fact


Public Class ImportAccounting_QuickBooks
    Inherits ImportAccounting

#Region "Fields"
    Public Spreadsheet As ISpreadsheetModel
    Public Accounting As IFact
    ''' <summary>
    ''' These are the planned range IDs; the *ActualID fields name the matching actual ranges, which
    ''' only an actual import writes.
    ''' </summary>
    Public SalesID As String
    Public ExpensesID As String
    Public COGSID As String
    Public SalesActualID As String
    Public ExpensesActualID As String
    Public COGSActualID As String
#End Region

#Region "Methods"
    Public Overrides Sub ImportActual(ByRef ImportSuccess As Boolean, ByVal StartDate As System.DateTime, _
                                      ByVal SalesForecast As Boolean, ByVal ExpenseForecast As Boolean)

        Dim objSubmit As New QuickBooks.QuickBooksCommunicator
        Try

            ' Growth rates of zero leave every imported value unchanged, since values are scaled
            ' by 1 plus the rate.
            objSubmit.Merge(StartDate, Spreadsheet, SalesID, ExpensesID, COGSID, _
                            SalesActualID, ExpensesActualID, COGSActualID, SalesForecast, ExpenseForecast, _
                            0, 0, 0, QuickBooksCommunicator.MergeType.Actual)

            With CType(Accounting, IEditableObject)
                .BeginEdit()
                ' This is reached only after Merge returns, so the flag is never set for a failed
                ' import.
                CType(Accounting, ISimpleFact).Value = True
                .EndEdit()
            End With

            ImportSuccess = True

        Catch ex As System.ApplicationException
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Public Overrides Sub ImportForecast(ByRef ImportSuccess As Boolean, ByVal StartDate As System.DateTime, _
                                        ByVal SalesForecast As Boolean, ByVal ExpenseForecast As Boolean, _
                                        ByVal SalesGrowth As Decimal, ByVal COGSGrowth As Decimal, ByVal ExpenseGrowth As Decimal)

        Dim objSubmit As New QuickBooks.QuickBooksCommunicator
        Try

            ' A planned merge replaces only the planned ranges, with values scaled by the given
            ' growth rates.
            objSubmit.Merge(StartDate, Spreadsheet, SalesID, ExpensesID, COGSID, _
                            SalesActualID, ExpensesActualID, COGSActualID, SalesForecast, ExpenseForecast, _
                            SalesGrowth, COGSGrowth, ExpenseGrowth, QuickBooksCommunicator.MergeType.Planned)

            With CType(Accounting, IEditableObject)
                .BeginEdit()
                CType(Accounting, ISimpleFact).Value = True
                .EndEdit()
            End With

            ImportSuccess = True

        Catch ex As System.ApplicationException
            ' Only ApplicationException is caught, which is the type Merge raises when QuickBooks
            ' cannot be reached; other exceptions propagate to the caller.
            MessageBox.Show(ex.Message, "Import From QuickBooks")
        End Try

    End Sub
#End Region

End Class
