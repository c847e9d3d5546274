' Extends a document with its spreadsheet model, its table and chart definitions, and a workbook
' reset that is announced through WorkbookChanged.
Imports Renvetro.Tables
Imports Renvetro.Charts.Definitions
Imports Renvetro.Tables.Definitions

Public Interface IPlanDocument
    Inherits IDocument

    Event WorkbookChanged(ByVal sender As Object, ByVal e As EventArgs)
    Sub ResetWorkbook()

    ReadOnly Property SpreadsheetModel As ISpreadsheetModel
    ReadOnly Property TableDefinitions As TableDefinitions
    ReadOnly Property ChartDefinitions As ChartDefinitions

End Interface
