Namespace Global.Renvetro.Editor
    ''' <summary>
    ''' An editor that shows a spreadsheet model in a SpreadsheetGear workbook view.
    ''' </summary>
    Public Interface ISpreadsheetControl
        ReadOnly Property WorkbookView() As SpreadsheetGear.Windows.Forms.WorkbookView
        Property SpreadsheetModel() As Renvetro.Tables.ISpreadsheetModel
    End Interface
End Namespace
