Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports Renvetro.Tables
Imports Renvetro.Charts
Imports Renvetro.Charts.Definitions
Imports Renvetro.Charts.Fenbetix
Imports Renvetro.Views.AlternateViews
Imports Xunit

''' <summary>
''' Tests chart definitions against a workbook faked with RealProxy. InMemoryWorkbook answers
''' IWorkbook calls from a dictionary of ranges. Model answers ISpreadsheetModel by returning that
''' workbook as CurrentWorkbook. Each call arrives as a message whose method name and argument count
''' choose the answer. The test reads the definitions and checks their parsing and grouping. It then
''' renames one chart, saves it, and reads it again through a new factory.
''' </summary>
Public Class ChartDefinitionsTests

    ''' <summary>
    ''' An IWorkbook holding named ranges in memory: whole ranges, single cells read and written
    ''' back by row and column. Other members are not called here.
    ''' </summary>
    Private Class InMemoryWorkbook
        Inherits RealProxy

        ''' <summary>
        ''' Ranges are keyed by ID; a duplicate ID in the constructor makes Add throw.
        ''' </summary>
        Private ReadOnly _ranges As New Dictionary(Of String, RangeItem)

        Public Sub New(ByVal ParamArray ranges() As RangeItem)
            ' GetTransparentProxy on this object then yields an IWorkbook whose calls all go to
            ' Invoke.
            MyBase.New(GetType(IWorkbook))
            For Each range As RangeItem In ranges
                _ranges.Add(range.ID, range)
            Next
        End Sub

        Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
            Dim c As IMethodCallMessage = CType(msg, IMethodCallMessage)
            Dim a() As Object = c.Args
            Dim result As Object = Nothing
            ' With two arguments the whole range is returned by its ID; an unknown ID throws
            ' KeyNotFoundException.
            If c.MethodName = "GetRangeItem" AndAlso a.Length = 2 Then
                result = _ranges(a(0))
            ElseIf c.MethodName = "GetRangeItem" AndAlso a.Length = 4 AndAlso TypeOf a(1) Is Long Then
                Dim cell As New RangeItem(a(0))
                cell.Rows.Add().Cells.Add().Value = _ranges(a(0)).Rows(a(1)).Cells(a(2)).Value
                result = cell
            ElseIf c.MethodName = "SaveRangeItem" AndAlso a.Length = 3 Then
                ' The saved item carries its range ID and the new value; the row and column pick
                ' the cell of the stored range to overwrite.
                _ranges(a(0).ID).Rows(a(1)).Cells(a(2)).Value = a(0).Value
            ElseIf c.MethodName <> "NotifyUpdateDataItem" Then
                Throw New NotSupportedException(c.MethodName)
            End If
            ' The result goes back with no out arguments, and it is Nothing for the save and
            ' notify calls.
            Return New ReturnMessage(result, Nothing, 0, c.LogicalCallContext, c)
        End Function
    End Class

    Private Class Model
        Inherits RealProxy
        Private ReadOnly _workbook As IWorkbook
        Public Sub New(ByVal workbook As IWorkbook)
            MyBase.New(GetType(ISpreadsheetModel))
            _workbook = workbook
        End Sub
        Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
            Dim c As IMethodCallMessage = CType(msg, IMethodCallMessage)
            ' Every call other than the CurrentWorkbook getter returns Nothing.
            Return New ReturnMessage(If(c.MethodName = "get_CurrentWorkbook", _workbook, Nothing), Nothing, 0, c.LogicalCallContext, c)
        End Function
    End Class

    ''' <summary>
    ''' Builds a range from rows of values, with one cell per value, in order.
    ''' </summary>
    Private Shared Function Range(ByVal id As String, ByVal ParamArray rows()() As Object) As RangeItem
        Dim item As New RangeItem(id)
        For Each values() As Object In rows
            Dim row As Row = item.Rows.Add()
            For Each value As Object In values
                row.Cells.Add().Value = value
            Next
        Next
        Return item
    End Function

    ' Definition side: the plan's charts are read from the "Chart Definitions" range
    ' (header skipped, format XML applied, a bad row dropped, alternate views grouped), and a
    ' renamed chart is saved back into its own row.
    <Fact>
    Public Sub ChartDefinitionsAreReadFromTheWorkbookAndSavedBack()
        ' The first row is the header. Columns 0, 2, 4, 5, 6 and 7 hold the title, ID, data range,
        ' format XML, group and view.
        Dim defsRange As RangeItem = Range("Chart Definitions", _
            New Object() {"Title", "", "ID", "", "Data", "Format", "Group", "View"}, _
            New Object() {"Sales by Month", "", "monthly", "", "db_sales", "<chartformat><type>pie</type><dimensions>2</dimensions><legend>false</legend><yformat>#,##0_);[Red](#,##0)</yformat></chartformat>", "sales", "Monthly"}, _
            New Object() {"Sales again", "", "monthly", "", "db_sales", Nothing, Nothing, Nothing}, _
            New Object() {"Sales by Year", "", "yearly", "", "db_salesyear", Nothing, "sales", "Yearly"})
        Dim workbook As IWorkbook = CType(New InMemoryWorkbook(defsRange).GetTransparentProxy(), IWorkbook)
        Dim model As ISpreadsheetModel = CType(New Model(workbook).GetTransparentProxy(), ISpreadsheetModel)

        Dim defs As ChartDefinitions = New ChartDefinitionsModel(model).GetDefinitions(New FACTChartDefinitionsStrategy)

        ' The header is skipped and the repeated "monthly" row is not kept; the first row with
        ' that ID wins, as its pie format shows.
        Assert.Equal(New String() {"monthly", "yearly"}, (From d In defs Select d.ID).ToArray())
        Dim monthly As ChartDefinition = defs("monthly")
        Assert.Equal(ChartTypeEnum.pie, monthly.ChartType)
        Assert.Equal(ChartDimensionsEnum.two, monthly.Dimensions)
        Assert.False(monthly.UseLegend)
        ' The "_)" padding and "[Red]" colour code are stripped, so "#,##0_);[Red](#,##0)" becomes
        ' "#,##0;(#,##0)".
        Assert.Equal("#,##0;(#,##0)", monthly.YFormat)
        Assert.Equal("db_sales", monthly.DataSourceRange)
        ' Without format XML, yearly gets clustered bars.
        Assert.Equal(ChartTypeEnum.clusterbar, defs("yearly").ChartType)
        ' Both charts are in the "sales" group, so they share one AlternateViews collection with
        ' two entries.
        Assert.Same(CType(monthly, IAlternateView).AlternateViews, CType(defs("yearly"), IAlternateView).AlternateViews)
        Assert.Equal(2, CType(monthly, IAlternateView).AlternateViews.Count)

        defs("yearly").Title = "Yearly Sales"
        defs("yearly").SaveDefinition(workbook)

        ' Row 3 is yearly's own row, and cell 0 is its title.
        Assert.Equal("Yearly Sales", defsRange.Rows(3).Cells(0).Value)
        ' The repeated row between them is left as it was.
        Assert.Equal("Sales again", defsRange.Rows(2).Cells(0).Value)
        ' A new factory reading the same proxy model sees the saved title.
        Assert.Equal("Yearly Sales", New ChartDefinitionsFactory().CreateDefinitions(model)("yearly").Title)
    End Sub

End Class
