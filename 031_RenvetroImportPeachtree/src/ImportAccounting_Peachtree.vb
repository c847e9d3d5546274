Imports System.ComponentModel
Imports Renvetro.Tables
Imports Renvetro.Import
Imports Renvetro.Fact

''' <summary>
''' The accounting import option for Peachtree: the import wizard's forecast and actuals steps hand
''' their choices to PeachtreeCommunicator, which writes into the plan's tables, and the plan's
''' Accounting fact is set once an import has gone through.
''' </summary>
Public Class ImportAccounting_Peachtree
    Inherits ImportAccounting

#Region "Fields"
    ''' <summary>
    ''' Merge reads these fields and passes the spreadsheet and the six table IDs straight to
    ''' PeachtreeCommunicator.Merge.
    ''' </summary>
    Public Spreadsheet As ISpreadsheetModel
    ''' <summary>
    ''' After a merge this fact is cast to IEditableObject, so its object must implement that
    ''' interface or the cast throws.
    ''' </summary>
    Public Accounting As IFact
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
        ' Actuals share Merge with forecasts, passing zero for all three growth rates and
        ' MergeType.Actual.
        Merge(ImportSuccess, StartDate, SalesForecast, ExpenseForecast, 0, 0, 0, PeachtreeCommunicator.MergeType.Actual)
    End Sub

    Public Overrides Sub ImportForecast(ByRef ImportSuccess As Boolean, ByVal StartDate As System.DateTime, _
                                        ByVal SalesForecast As Boolean, ByVal ExpenseForecast As Boolean, _
                                        ByVal SalesGrowth As Decimal, ByVal COGSGrowth As Decimal, ByVal ExpenseGrowth As Decimal)
        ' Forecasts pass the wizard's three growth rates with MergeType.Planned.
        Merge(ImportSuccess, StartDate, SalesForecast, ExpenseForecast, SalesGrowth, COGSGrowth, ExpenseGrowth, PeachtreeCommunicator.MergeType.Planned)
    End Sub

    Private Sub Merge(ByRef ImportSuccess As Boolean, ByVal StartDate As System.DateTime, ByVal SalesForecast As Boolean, ByVal ExpenseForecast As Boolean, _
                      ByVal SalesGrowth As Decimal, ByVal COGSGrowth As Decimal, ByVal ExpenseGrowth As Decimal, ByVal MType As PeachtreeCommunicator.MergeType)
        Dim objSubmit As New PeachtreeCommunicator
        Try
            objSubmit.Merge(StartDate, Spreadsheet, SalesID, ExpensesID, COGSID, _
                            SalesActualID, ExpensesActualID, COGSActualID, SalesForecast, ExpenseForecast, _
                            SalesGrowth, COGSGrowth, ExpenseGrowth, MType)

            ' The fact update runs only if the merge returned without throwing, and the value is
            ' set between BeginEdit and EndEdit.
            With CType(Accounting, IEditableObject)
                .BeginEdit()
                Accounting.Value = True
                .EndEdit()
            End With

            ' ImportSuccess is ByRef and only ever set to True, so it keeps the caller's value
            ' when an ApplicationException is caught.
            ImportSuccess = True

        Catch ex As System.ApplicationException
            ' Only ApplicationException is caught and shown; any other exception, including a
            ' failed cast of Accounting, reaches the caller.
            MessageBox.Show(ex.Message, "Import from Peachtree")
        End Try
    End Sub
#End Region

End Class
