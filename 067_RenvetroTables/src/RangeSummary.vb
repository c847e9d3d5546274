''' <summary>
''' Plain description of a worksheet range. The constructor fills only the name, position, size and
''' sheet.
''' </summary>
<CLSCompliant(True)> _
Public Class RangeSummary

    Public Name As String
    Public StartRow As Integer ' The start row of the range in the worksheet (1 based)
    Public StartColumn As Integer ' The start column of the range in the worksheet (1 based)
    Public RowCount As Integer ' The number of rows
    Public ColumnCount As Integer ' The number of columns
    Public WorksheetName As String
    ''' <summary>
    ''' IsRow, IsColumn, IsNamedRange and IsWorksheet stay False until set, since the constructor
    ''' never sets them.
    ''' </summary>
    Public IsRow As Boolean
    Public IsColumn As Boolean
    Public IsNamedRange As Boolean
    Public IsWorksheet As Boolean

    Public Sub New(ByVal name As String,
                   ByVal startRow As Integer,
                   ByVal startColumn As Integer,
                   ByVal rowCount As Integer,
                   ByVal columnCount As Integer,
                   ByVal worksheetName As String)

        Me.Name = name
        Me.StartRow = startRow
        Me.StartColumn = startColumn
        Me.RowCount = rowCount
        Me.ColumnCount = columnCount
        Me.WorksheetName = worksheetName
    End Sub


End Class
