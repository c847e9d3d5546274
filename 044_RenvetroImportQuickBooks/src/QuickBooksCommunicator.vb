' Pulls monthly profit-and-loss figures from QuickBooks through the QBXML request processor and
' writes them into spreadsheet range items. Merge first fetches one XML response holding three
' report queries (income, expense, cost of sales) covering five years from the starting date.
' RangeMerge then reads each report's rows by section name and rebuilds them as a 60-month
' financial model. It reshapes that model into a fixed row layout and merges it into the planned
' range, and for actual imports into the actual range as well. The XPath helpers turn each ColData
' element into a name, a month and year, and a growth-scaled value.
Imports System.Xml
Imports Renvetro.Tables
Imports Renvetro.Accounting
Imports Renvetro.Data
Imports Renvetro.Tables.SpreadsheetModel
Public Class QuickBooksCommunicator

    Public Sub Merge(ByVal StartingDate As Date, ByVal Spreadsheet As ISpreadsheetModel, ByVal dbSalesID As String, ByVal dbExpenseID As String, ByVal dbCogsID As String, _
                     ByVal dbSalesActualID As String, ByVal dbExpenseActualid As String, ByVal dbCogsActualID As String, ByVal SalesForecast As Boolean, ByVal ExpenseForecast As Boolean, ByVal SalesGrowth As Decimal, _
                     ByVal COGSGrowth As Decimal, ByVal ExpenseGrowth As Decimal, ByVal MergeType As MergeType)

        'Sales
        Dim xdoc As XmlDocument

        ' Failures to reach QuickBooks are rethrown as ApplicationException so the caller's
        ' handler can show them; errors raised later while merging are not converted here.
        Try
            xdoc = AllXmlData(StartingDate)

        Catch fex As System.IO.FileNotFoundException

            Throw New System.ApplicationException("Could not find a supported version of QuickBooks, the import cannot continue")

        Catch cex As System.Runtime.InteropServices.COMException
            Throw New System.ApplicationException("Could not find a supported version of QuickBooks, the import cannot continue")
        End Try

        ' Income and cost of goods sold are both driven by SalesForecast, and each report name
        ' must match the section label that GetDataRows looks for.
        If SalesForecast Then
            RangeMerge(StartingDate, xdoc, "Income", Spreadsheet, dbSalesID, dbSalesActualID, SalesGrowth, MergeType)
            RangeMerge(StartingDate, xdoc, "Cost of Goods Sold", Spreadsheet, dbCogsID, dbCogsActualID, COGSGrowth, MergeType)
        End If

        'Expense
        If ExpenseForecast Then
            RangeMerge(StartingDate, xdoc, "Expense", Spreadsheet, dbExpenseID, dbExpenseActualid, ExpenseGrowth, MergeType)
        End If

    End Sub

    ''' <summary>
    ''' The same XmlDocument is reused for every section, so each Merge makes only one QuickBooks
    ''' round trip.
    ''' </summary>
    Private Sub RangeMerge(ByVal StartingDate As Date, ByVal XmlDoc As XmlDocument, ByVal ReportName As String, ByVal Spreadsheet As ISpreadsheetModel, _
                       ByVal PlannedRangeID As String, ByVal ActualRangeID As String, ByVal GrowthRate As Decimal, ByVal MergeType As MergeType)

        'adds the items from the xml into the model
        Dim Model As New FinancialsModel


        For Each XmlRow As XmlElement In GetDataRows(XmlDoc, ReportName)
            ' GetColData(..., 1) selects colIDs 2 through 62; colID 1 holds the account name,
            ' which GetRowName reads separately.
            For Each col As XmlElement In GetColData(XmlRow, 1) 'the first col that has data is col 2
                ' Each column becomes one entry keyed by row name, with its month and year derived
                ' from its colID, so colID 2 lands in the month of StartingDate.
                Model.Actual.Sales.Add(GetRowName(XmlRow), GetValue(col, GrowthRate), GetStartingMonth(col, StartingDate), GetStartingYear(col, StartingDate))
            Next
        Next

        ' ok Model is a financial model that has its actuals set with the data from the xml

        'now create a range item
        Dim RangeItem As Tables.RangeItem = Model.Actual.Sales.CreateRangeItem(StartingDate.Month, StartingDate.Year, 60)

        ' Each row of ri60 gets 33 cells: the label, a blank, months 1-12, two blanks, months
        ' 13-24, a blank, then the yearly totals for years 2 to 5.
        Dim ri60 As New RangeItem

        ' Source indexes up to 60 are read, so each source row must hold at least 61 cells: the
        ' label plus 60 months.
        For Each SourceRow As Row In RangeItem.Rows
            Dim NewRow As Row = ri60.Rows.Add
            Dim LabelCell As Cell = NewRow.Cells.Add
            LabelCell.Value = SourceRow.Cells(0).Value
            NewRow.Cells.Add() '1 year plus
            For I As Integer = 1 To 12
                NewRow.Cells.Add(SourceRow.Cells(I))
            Next
            NewRow.Cells.Add()
            NewRow.Cells.Add()
            ' Months 13-24 are both copied and summed, so year 2 appears monthly and as a total;
            ' with 100 in every month, yr2 is 1200.
            Dim yr2 As Decimal = 0
            For I As Integer = 13 To 24
                Dim c As Cell = SourceRow.Cells(I)
                yr2 += CDec(c.Value)
                NewRow.Cells.Add(c)
            Next
            NewRow.Cells.Add()
            Dim yr2Cell As Cell = NewRow.Cells.Add
            yr2Cell.Value = yr2
            Dim yr3 As Decimal = 0
            ' Years 3 to 5 are only totalled, and their monthly cells are not copied into ri60.
            For I As Integer = 25 To 36
                Dim c As Cell = SourceRow.Cells(I)
                yr3 += CDec(c.Value)
            Next
            Dim yr3cell As Cell = NewRow.Cells.Add
            yr3cell.Value = yr3
            Dim yr4 As Decimal = 0
            For I As Integer = 37 To 48
                Dim c As Cell = SourceRow.Cells(I)
                yr4 += CDec(c.Value)
            Next
            Dim yr4Cell As Cell = NewRow.Cells.Add
            yr4Cell.Value = yr4
            Dim yr5 As Decimal = 0
            For I As Integer = 49 To 60
                Dim c As Cell = SourceRow.Cells(I)
                yr5 += CDec(c.Value)
            Next
            Dim yr5cell As Cell = NewRow.Cells.Add
            yr5cell.Value = yr5
        Next

        'now merge that into the spreadsheet
        Dim ExisitngRangeItem As RangeItem = Spreadsheet.CurrentWorkbook.GetRangeItem(PlannedRangeID, False)
        ' For actuals, the same rows first replace the planned range with labels and then the
        ' actual range, which also receives the planned range item as its extra merge argument;
        ' each range is saved on its own.
        If MergeType = QuickBooksCommunicator.MergeType.Actual Then
            ' this is a mess of a hack but until the whole actuals vs forecast is handled correctly this'll do

            ExisitngRangeItem.Merge(ri60, TableRangeMergeAction.Replace, TableRangeMergeLabelsAction.IncludeLabels)
            CType(ExisitngRangeItem, DataItem).Save()

            'actuals..

            Dim RangeItemActual As RangeItem = Spreadsheet.CurrentWorkbook.GetRangeItem(ActualRangeID, False)
            RangeItemActual.Merge(ri60, TableRangeMergeAction.Replace, TableRangeMergeLabelsAction.IncludeLabels, ExisitngRangeItem)
            CType(RangeItemActual, DataItem).Save()

        Else
            ' this is a forecast
            ExisitngRangeItem.Merge(ri60, TableRangeMergeAction.Replace)
            ' The forecast path passes no labels action and leaves the actual range untouched.
            CType(ExisitngRangeItem, DataItem).Save()
        End If


    End Sub

    ''' <summary>
    ''' Chooses in RangeMerge whether the actual range is written as well; ImportForecast passes
    ''' Planned.
    ''' </summary>
    Public Enum MergeType
        Planned = 0
        Actual = 1
    End Enum

    ''' <summary>
    ''' The connection is closed in Finally even when the session, the request or the parse fails.
    ''' </summary>
    Private Function AllXmlData(ByVal StartingDate As Date) As XmlDocument
        'returns the whole dom from the qb income statement query

        Dim xdoc As New XmlDocument

        'open a connection
        Dim Rp As New Interop.QBXMLRP2.RequestProcessor2
        Rp.OpenConnection("Renvetro.Import.QuickBooks.dll", "Example Vendor QuickBooks Import Component")
        Try
            'begin a session
            Dim Ticket As String
            Try
                ' An empty file name with qbFileOpenDoNotCare attaches to whichever company file
                ' QuickBooks already has open.
                Ticket = Rp.BeginSession("", Interop.QBXMLRP2.QBFileMode.qbFileOpenDoNotCare)
            Catch ex As System.Runtime.InteropServices.COMException
                ' One specific COM error code maps to the open-dialog message; every other
                ' BeginSession COM failure is reported as the company file not being open.
                If ex.ErrorCode = -2147220460 Then
                    Throw New System.ApplicationException("A dialog window in QuickBooks must be closed before the import can continue")
                Else
                    Throw New System.ApplicationException("Your QuickBooks company file must be open before the import can continue")
                End If
            End Try

            Dim sdate As Object = StartingDate.ToString("yyyy-MM-dd")

            ' The period ends one day short of five years, so a start on the first of a month ends
            ' on the last day of the previous month five years on, giving 60 monthly columns.
            Dim dta As Date = StartingDate.AddYears(5).AddDays(-1)

            Dim edate As Object = dta.ToString("yyyy-MM-dd")


            'get the query
            Dim Request As String = ""

            Request &= vbCrLf & "<QBXML>"
            ' continueOnError lets QuickBooks answer the remaining queries if one of them fails.
            Request &= vbCrLf & "<QBXMLMsgsRq onError=""continueOnError"">"

            Request &= vbCrLf & "<GeneralSummaryReportQueryRq>"
            Request &= vbCrLf & "<GeneralSummaryReportType>ProfitAndLossStandard</GeneralSummaryReportType>"
            Request &= vbCrLf & "<ReportPeriod>" & "<FromReportDate>" & sdate & "</FromReportDate>" & "<ToReportDate>" & edate & "</ToReportDate>" & "</ReportPeriod>"
            ' Each query is a monthly profit-and-loss report restricted to one account type, and
            ' all three share the same period.
            Request &= vbCrLf & "<ReportAccountFilter><AccountTypeFilter>OrdinaryIncome</AccountTypeFilter></ReportAccountFilter>"
            Request &= vbCrLf & "<SummarizeColumnsBy>Month</SummarizeColumnsBy>"
            Request &= vbCrLf & "</GeneralSummaryReportQueryRq>"

            Request &= vbCrLf & "<GeneralSummaryReportQueryRq>"
            Request &= vbCrLf & "<GeneralSummaryReportType>ProfitAndLossStandard</GeneralSummaryReportType>"
            Request &= vbCrLf & "<ReportPeriod>" & "<FromReportDate>" & sdate & "</FromReportDate>" & "<ToReportDate>" & edate & "</ToReportDate>" & "</ReportPeriod>"
            Request &= vbCrLf & "<ReportAccountFilter><AccountTypeFilter>OrdinaryExpense</AccountTypeFilter></ReportAccountFilter>"
            Request &= vbCrLf & "<SummarizeColumnsBy>Month</SummarizeColumnsBy>"
            Request &= vbCrLf & "</GeneralSummaryReportQueryRq>"

            Request &= vbCrLf & "<GeneralSummaryReportQueryRq>"
            Request &= vbCrLf & "<GeneralSummaryReportType>ProfitAndLossStandard</GeneralSummaryReportType>"
            Request &= vbCrLf & "<ReportPeriod>" & "<FromReportDate>" & sdate & "</FromReportDate>" & "<ToReportDate>" & edate & "</ToReportDate>" & "</ReportPeriod>"
            Request &= vbCrLf & "<ReportAccountFilter><AccountTypeFilter>CostOfSales</AccountTypeFilter></ReportAccountFilter>"
            Request &= vbCrLf & "<SummarizeColumnsBy>Month</SummarizeColumnsBy>"
            Request &= vbCrLf & "</GeneralSummaryReportQueryRq>"

            Request &= vbCrLf & "</QBXMLMsgsRq>"
            Request &= vbCrLf & "</QBXML>"
         

            'get the version
            Dim Version As String = GetVersion(Ticket, Rp)

            ' GetVersion returns the version used in the qbxml header of this request.
            Dim ResponseString As String = ProcessRequestByVersion(Version, Request, Ticket, Rp)

            ' LoadXml throws on a malformed response, and Finally still closes the connection.
            xdoc.LoadXml(ResponseString)
        Finally
            Rp.CloseConnection()
        End Try

        Return xdoc
    End Function

    Private Function ProcessRequestByVersion(ByVal Version As String, ByVal RequestXML As String, ByVal qbXMLTicket As String, ByVal qbXMLCOM As Interop.QBXMLRP2.RequestProcessor2) As String
        'adds the headers to the string and passes it to qbxml to be processed, returns the response


        Dim AddMe As String = "<?qbxml version=""" & Version & """?>"
        Dim Request As String

        Request = RequestXML
        Request = AddMe & vbCrLf & Request
        ' The xml declaration is prepended last so that it sits ahead of the qbxml processing
        ' instruction, as an XML declaration must come first.
        Request = "<?xml version=""1.0""?>" & vbCrLf & Request

        Dim qbXMLResponse As String = qbXMLCOM.ProcessRequest(qbXMLTicket, Request)
        Return qbXMLResponse

    End Function

    Private Function GetVersion(ByVal qbXMLTicket As String, ByVal qbXMLCOM As Interop.QBXMLRP2.RequestProcessor2) As String
        'which version of qbws are we going to use?
        Dim Versions() As String = qbXMLCOM.QBXMLVersionsForSession(qbXMLTicket)
        Dim Version As String = "2.0" 'this'll be the default

        ' Versions are tried in the order QuickBooks returns them, and the first one at or above
        ' 2.0 wins. Strings that GetDouble cannot parse are skipped by the empty Catch, and "2.0"
        ' is kept if none qualifies.
        For Each v As String In Versions
            Try

                If GetDouble(v) >= 2.0 Then 'we dont really want 1.0
                    Version = v
                    Exit For
                End If
            Catch ex As Exception

            End Try
        Next

        Return Version
    End Function

    ''' <summary>
    ''' Keeps only digits, '-', '.' and the culture's decimal separator; text with no digits makes CDbl
    ''' throw.
    ''' </summary>
    Private Function GetDouble(ByVal Text As String) As Double
        ' Under a culture whose separator is '.', "1,234.50" keeps "1234.50" and parses to 1234.5.
        Dim DecSep As String = Globalization.NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator

        Dim l As String = ""

        For Each X As Char In Text.ToCharArray
            If (X >= "0" And X <= "9") Or X = "-" Or X = "." Or X = DecSep Then
                l = l & X
            End If
        Next

        ' Under a culture whose separator is ',', "12.5" becomes "12,5", so CDbl, which parses
        ' with the current culture, reads 12.5.
        l = l.Replace(".", DecSep)
        Return CDbl(l)
    End Function

    Private Function GetDataRows(ByVal XmlDoc As XmlDocument, ByVal ReportName As String) As XmlNodeList

        ' Selects the DataRow elements of each ReportData whose second TextRow carries the section
        ' name; a name with no match yields an empty list, and RangeMerge then adds no entries.
        Return XmlDoc.SelectNodes("/QBXML/QBXMLMsgsRs/GeneralSummaryReportQueryRs/ReportRet/ReportData[TextRow[@rowNumber='2' and @value='" & ReportName & "']]/DataRow")

    End Function

    Private Function GetRowName(ByVal DataRow As XmlElement) As String
        ' The account name is the value attribute of the colID 1 column, the one GetColData leaves
        ' out.
        Return DataRow.SelectSingleNode("ColData[@colID='1']/@value").Value
    End Function

    Private Function GetStartingMonth(ByVal ColData As XmlElement, ByVal StartingDate As Date) As Integer
        ' Because colID 2 is the first month, colID minus 2 months are added: with StartingDate in
        ' March, colID 5 gives June and colID 12 rolls into the next January.
        Dim colid As Integer = ColData.SelectSingleNode("@colID").Value
        Dim Start As Date = StartingDate.AddMonths(colid - 2)
        Return Start.Month
    End Function

    Private Function GetStartingYear(ByVal ColData As XmlElement, ByVal StartingDate As Date) As Integer
        'returns the year
        Dim colid As Integer = ColData.SelectSingleNode("@colID").Value
        ' This uses the same offset as GetStartingMonth, so the year rolls over together with the
        ' month.
        Dim Start As Date = StartingDate.AddMonths(colid - 2)
        Return Start.Year
    End Function

    Private Function GetValue(ByVal ColData As Xml.XmlElement, ByVal GrowthRate As decimal) As Double
        Dim val As Decimal = GetDouble(ColData.SelectSingleNode("@value").Value)
        ' The value is scaled by 1 plus the rate, so 100 with a GrowthRate of 0.05 gives 105, and
        ' a rate of 0 returns it unchanged.
        Return val * (1 + GrowthRate)
    End Function

    Private Function GetColData(ByVal DataRow As XmlElement, ByVal Start As Integer) As XmlNodeList
        ' The caller passes the last non-data column, so selection starts one past it.
        Start += 1

        ' XPath 1.0 compares the quoted bounds numerically under >= and <=, so a Start of 2
        ' selects colIDs 2 to 62.
        Return DataRow.SelectNodes("ColData[(@colID >= '" & Start & "' and @colID <= '" & Start + 60 & "')]")

    End Function


End Class
