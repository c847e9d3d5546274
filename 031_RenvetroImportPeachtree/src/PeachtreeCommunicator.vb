' Pulls figures out of a Peachtree company through the PeachtreeAccounting SDK and writes them
' into a Renvetro spreadsheet, either as planned figures or as actuals. Merge stores its arguments
' in fields and then calls AccountingSpecificMerge. That method gets the application, opens the
' last company if none is open, and builds an item-ID-to-description map. It then loads invoice
' lines (sales and cost of sales) and general ledger rows on expense accounts into the shared
' FinancialsModel. Each load exports to a temporary XML file, reads it back and deletes it. The
' model is then cut into 60-month range items, reshaped by Get5YearForecast and merged into the
' workbook ranges named by the ID fields.
Imports System.Xml
Imports PeachtreeAccounting

Public Class PeachtreeCommunicator
    ''' <summary>
    ''' Set by AccountingSpecificMerge from Login.GetApplication; every load and period helper below
    ''' calls into it, so none of them may run before a merge has started.
    ''' </summary>
    Private App As PeachtreeAccounting.Application
    Private Login As PeachtreeAccounting.Login

    Private Const sName = "YOUR_SDK_APPLICATION_NAME"
    Private Const sPassword = "YOUR_SDK_PASSWORD"

    ''' <summary>
    ''' Scratch objects shared by the load methods: each one creates a fresh exporter and overwrites
    ''' reader, so the values only hold meaning inside the method that set them.
    ''' </summary>
    Private exporter As PeachtreeAccounting.Export
    Private reader As System.Xml.XmlNodeList

    ''' <summary>
    ''' Maps inventory item ID to description; LoadSalesandCogs uses it to label sales and
    ''' cost-of-sales rows, so it must be filled first.
    ''' </summary>
    Private InventoryDescriptions As Dictionary(Of String, String)

    'information about accounting periods
    Public acctPers(3, 0)
    ''' <summary>
    ''' Both are filled by reference through getAcctPeriods; they hold nothing until one of the day
    ''' helpers has run.
    ''' </summary>
    Public periodsPerYear As Integer
    Public CurrentPeriod As Integer

    Private StartingDate As DateTime
    Private Spreadsheet As Renvetro.Tables.ISpreadsheetModel

    ''' <summary>
    ''' Names of workbook ranges handed to GetRangeItem; the plain IDs receive every merge, and the
    ''' Actual IDs are used only when MType is Actual.
    ''' </summary>
    Private dbSalesID, dbExpenseID, dbCogsID, dbSalesActualID, dbExpenseActualID, dbCogsActualID As String
    Private SalesForecast As Boolean
    Private ExpenseForecast As Boolean
    ''' <summary>
    ''' Growth rates are fractions added to 1 before multiplying, so 0.1 turns a 500 line into 550
    ''' and 0 leaves figures unchanged.
    ''' </summary>
    Private SalesGrowth As Decimal
    Private COGSGrowth As Decimal
    Private ExpenseGrowth As Decimal
    ''' <summary>
    ''' Chooses both which half of Model figures go into (ModelAdd, ModelCreateRangeItem) and how
    ''' Import merges them into the workbook.
    ''' </summary>
    Private MType As MergeType
    ''' <summary>
    ''' Created once per instance and never cleared, so figures from every Merge call on the same
    ''' instance accumulate in it.
    ''' </summary>
    Private Model As New Renvetro.Accounting.FinancialsModel
    Public Enum MergeType
        Planned
        Actual
    End Enum
    Private Enum DataType
        Sales
        Cogs
        Expense
    End Enum

    ''' <summary>
    ''' Drives the whole import once Merge has set the fields: load into Model, check for data, then
    ''' write to the workbook.
    ''' </summary>
    Private Sub AccountingSpecificMerge()
        Dim bOpenCompany As Boolean

        Login = New PeachtreeAccounting.Login
        Try


            ' An UnauthorizedAccessException from here or any later step is turned into the
            ' ApplicationException at the bottom of this method.
            App = Login.GetApplication(sName, sPassword)

            If Not App.CompanyIsOpen Then
                Try
                    ' bOpenCompany records that this method opened the company itself, so only a
                    ' company it opened is closed again afterwards; one the user already had open
                    ' stays open.
                    App.OpenPreviousCompany()
                    bOpenCompany = True
                Catch ex As System.Runtime.InteropServices.COMException
                    ' For these two COM error codes the user is told and the method carries on;
                    ' CompanyIsOpen is then still false, so nothing is loaded or imported. Any
                    ' other COM error propagates.
                    If (ex.ErrorCode = &H800436E6) OrElse (ex.ErrorCode = &H800436E5) Then
                        MessageBox.Show("Unable to complete the request at this time. This may be due to a required action within the Peachtree application. Please confirm that you are able to open your company file at this time.", "Import from Peachtree")
                    Else
                        Throw ex
                    End If
                Catch ex As System.TypeInitializationException
                    MessageBox.Show("Unable to complete the request at this time. This may be due to a required action within the Peachtree application. Please confirm that you are able to open your company file at this time.", "Import from Peachtree")
                End Try
            End If
            If App.CompanyIsOpen Then
                Try
                    ' Must run before LoadSalesandCogs, which looks line items up in this map.
                    InventoryDescriptions = getInventoryDescriptions()

                    If SalesForecast Then
                        LoadSalesandCogs()
                    End If

                    If ExpenseForecast Then
                        LoadExpense()
                    End If

                Finally
                    ' The Finally closes a company this method opened even when a load throws; the
                    ' range items below are built from Model only and need no open company.
                    If bOpenCompany Then
                        App.CloseCompany()
                    End If
                End Try

                Dim salesRange, cogsRange, expenseRange As Renvetro.Tables.RangeItem
                ' All three ranges are built whatever the forecast flags are, so the emptiness
                ' test below looks at every data type.
                salesRange = ModelCreateRangeItem(DataType.Sales)
                cogsRange = ModelCreateRangeItem(DataType.Cogs)
                expenseRange = ModelCreateRangeItem(DataType.Expense)

                If salesRange.Rows.Count = 0 AndAlso cogsRange.Rows.Count = 0 AndAlso expenseRange.Rows.Count = 0 Then
                    Throw New ApplicationException("No financials figures found for the specified year.")
                End If

                If SalesForecast Then
                    ' Cost of sales comes from the same invoice lines as sales, so both follow
                    ' SalesForecast; ExpenseForecast has no effect on them.
                    Import(salesRange, DataType.Sales)
                    Import(cogsRange, DataType.Cogs)
                End If

                If ExpenseForecast Then
                    Import(expenseRange, DataType.Expense)
                End If
            End If
        Catch ex As UnauthorizedAccessException
            Throw New ApplicationException("Access to Peachtree data was denied. In the Peachtree application confirm that the Global Options, Peachtree Partner Security Settings are set to Medium or Low. If set to Medium you may be prompted each time you import from Peachtree.")
        End Try
    End Sub

    ''' <summary>
    ''' Exports inventory items to XML and pairs each item's ID with its Description. A pair is
    ''' added when the Description element is reached, using the last ID seen in that item, so ID
    ''' must come before Description in the export.
    ''' </summary>
    Private Function getInventoryDescriptions() As Dictionary(Of String, String)
        Dim tmpFileName As String
        Dim xmlDoc As System.Xml.XmlDocument
        Dim Accountings As Dictionary(Of String, String)

        exporter = App.CreateExporter(PeachwIEObj.PeachwIEObj_Inventory)

        ' Define the export itself and get the results

        tmpFileName = System.IO.Path.GetTempFileName

        With exporter
            Call .ClearExportFieldList()

            Call .AddToExportFieldList(1)
            Call .AddToExportFieldList(0)

            Call .SetFilename(tmpFileName)
            Call .SetFileType(PeachwIEFileType.PeachwIEFileType_XML)
            Call .Export()

        End With

        ' Load the results
        xmlDoc = New XmlDocument
        Call xmlDoc.Load(tmpFileName)
        ' The file is deleted once its contents are in memory; nothing later reads it again.
        System.IO.File.Delete(tmpFileName)

        reader = xmlDoc.GetElementsByTagName("PAW_Item")

        Accountings = New Dictionary(Of String, String)
        For intAcct = 0 To reader.Count - 1
            Dim strAcctNo As String = ""
            Dim strAcctName As String = ""

            For Each child As System.Xml.XmlNode In reader.Item(intAcct).ChildNodes
                Select Case child.Name
                    Case "ID"
                        strAcctNo = child.InnerText
                    Case "Description"
                        strAcctName = child.InnerText
                        Accountings.Add(strAcctNo, strAcctName)
                End Select
            Next
        Next

        xmlDoc = Nothing
        exporter = Nothing
        Return Accountings


    End Function

    ''' <summary>
    ''' Loads general ledger rows first, then the chart of accounts, and for each account whose type
    ''' description is "Expenses" adds every positive ledger amount on that account to Model,
    ''' labelled with the account description. For example, 200 with ExpenseGrowth 0.05 is added as
    ''' 210 in the month and year of the row's Date.
    ''' </summary>
    Private Sub LoadExpense()
        Dim d As System.Xml.XmlElement
        Dim Description, AccountID, Amount As String

        Dim tmpxmlDoc2 As Xml.XmlDocument
        Dim transxml As Xml.XmlDocument
        Dim tmpFileName2 As String
        Dim tmpFileName3 As String
        Dim tmpxmlDocnode As System.Xml.XmlElement
        Dim tmpDate As DateTime

        exporter = App.CreateExporter(PeachwIEObj.PeachwIEObj_GL)

        ' Define the export itself and get the results

        tmpFileName3 = System.IO.Path.GetTempFileName

        With exporter
            Call .ClearExportFieldList()

            Call .AddToExportFieldList(3)
            Call .AddToExportFieldList(9)
            Call .AddToExportFieldList(6)
            Call .AddToExportFieldList(11)
            Call .AddToExportFieldList(2)
            Call .AddToExportFieldList(10)
            Call .AddToExportFieldList(13)
            Call .AddToExportFieldList(12)
            Call .AddToExportFieldList(7)
            Call .AddToExportFieldList(0)
            Call .AddToExportFieldList(1)
            Call .AddToExportFieldList(8)
            Call .AddToExportFieldList(5)
            Call .AddToExportFieldList(4)

            Call .SetFilename(tmpFileName3)
            Call .SetFileType(PeachwIEFileType.PeachwIEFileType_XML)
            Call .Export()

        End With

        exporter = Nothing

        ' Load the results
        transxml = New XmlDocument
        ' The whole ledger is held in memory so the per-account XPath queries below can search it
        ' repeatedly after the file is gone.
        Call transxml.Load(tmpFileName3)
        System.IO.File.Delete(tmpFileName3)


        'Handel Expense Data First
        exporter = App.CreateExporter(PeachwIEObj.PeachwIEObj_Account)

        tmpFileName2 = System.IO.Path.GetTempFileName

        With exporter
            Call .ClearExportFieldList()


            Call .AddToExportFieldList(208)
            Call .AddToExportFieldList(166)
            Call .AddToExportFieldList(1)
            Call .AddToExportFieldList(0)
            Call .AddToExportFieldList(2)
            Call .AddToExportFieldList(3)

            Call .SetFilename(tmpFileName2)
            Call .SetFileType(PeachwIEFileType.PeachwIEFileType_XML)
            Call .Export()

        End With

        ' Load the results
        tmpxmlDoc2 = New XmlDocument

        Call tmpxmlDoc2.Load(tmpFileName2)
        System.IO.File.Delete(tmpFileName2)

        'First lets get our expense accountID's
        For Each d In tmpxmlDoc2.SelectNodes("/PAW_Accounts/PAW_Account[Acct_Type_Description/text()='Expenses']")
            AccountID = d.SelectSingleNode("ID").InnerText

            Description = d.SelectSingleNode("Description").InnerText

            For Each tmpxmlDocnode In transxml.SelectNodes("/PAW_GeneralLedgerRows/PAW_GeneralLedgerRow[AccountID/text()='" & AccountID & "']")
                ' Dates and amounts are parsed with en-US culture so the result does not depend on
                ' the machine's regional settings.
                tmpDate = System.Convert.ToDateTime(tmpxmlDocnode.SelectSingleNode("Date").InnerText, New System.Globalization.CultureInfo("en-us"))

                Amount = System.Convert.ToDecimal(tmpxmlDocnode.SelectSingleNode("Amount").InnerText, New System.Globalization.CultureInfo("en-us"))
                If Amount > 0 Then
                    ModelAdd(DataType.Expense, Description, Amount * (ExpenseGrowth + 1), tmpDate)
                End If
            Next
        Next

        tmpxmlDoc2 = Nothing
        transxml = Nothing
        exporter = Nothing
    End Sub

    ''' <summary>
    ''' Exports invoices dated between the first and last open day and adds each sales line to Model
    ''' twice: its amount as sales and its cost-of-sales amount as COGS, both labelled with the item
    ''' description.
    ''' </summary>
    Private Sub LoadSalesandCogs()
        Dim accountTuple(2, 0) As String
        Dim tmpCOGS As Decimal
        Dim tmpAmount As Decimal
        Dim xmlDoc As Xml.XmlDocument

        exporter = App.CreateExporter(PeachwIEObj.PeachwIEObj_Invoice)

        ' Define the export itself and get the results

        Dim tmpFileName = System.IO.Path.GetTempFileName

        With exporter
            Call .ClearExportFieldList()


            Call .AddToExportFieldList(PeachwInvoiceFields.PeachwInvoiceFields_Ref_Num)
            Call .AddToExportFieldList(PeachwInvoiceFields.PeachwInvoiceFields_ClientID)
            Call .AddToExportFieldList(PeachwInvoiceFields.PeachwInvoiceFields_Date)
            Call .AddToExportFieldList(PeachwInvoiceFields.PeachwInvoiceFields_LineItems_Item_ID)
            Call .AddToExportFieldList(PeachwInvoiceFields.PeachwInvoiceFields_LineItems_Amount)
            Call .AddToExportFieldList(PeachwInvoiceFields.PeachwInvoiceFields_LineItems_Cost_of_Sales_Amount)
            Call .AddToExportFieldList(PeachwInvoiceFields.PeachwInvoiceFields_SalesTaxCode)

            ' getFirstOpenDay and getLastOpenDay each refresh the accounting periods from App, so
            ' the open company is required here.
            Call .SetDateFilterValue(PeachwIEDateFilterOperation.PeachwIEDateFilterOperation_Between,
                                         CDate(getFirstOpenDay()),
                                         CDate(getLastOpenDay))

            Call .SetFilename(tmpFileName)
            Call .SetFileType(PeachwIEFileType.PeachwIEFileType_XML)
            Call .Export()

        End With

        ' Load the results
        xmlDoc = New XmlDocument
        Call xmlDoc.Load(tmpFileName)
        System.IO.File.Delete(tmpFileName)

        ' Sales lines sit two levels below each invoice's SalesLines element; the invoice Date
        ' read earlier in the same invoice dates every line.
        reader = xmlDoc.GetElementsByTagName("PAW_Invoice")

        For intaccountTuple = 0 To reader.Count - 1
            Dim tmpDate As DateTime
            Dim tmpItmID As String = ""

            For Each child As System.Xml.XmlNode In reader.Item(intaccountTuple).ChildNodes
                Select Case child.Name
                    Case "Date"
                        tmpDate = System.Convert.ToDateTime(child.InnerText, New System.Globalization.CultureInfo("en-us"))
                    Case "SalesLines"
                        For Each childB As System.Xml.XmlNode In child.ChildNodes
                            For Each childc As System.Xml.XmlNode In childB.ChildNodes
                                Select Case childc.Name
                                    Case "Item_ID"
                                        tmpItmID = childc.InnerText
                                    Case "Amount"
                                        ' The exported line amount is negated, so "-150.00"
                                        ' becomes 150 and passes the check below, while a line
                                        ' exported as positive is skipped as sales.
                                        tmpAmount = System.Convert.ToDecimal(childc.InnerText, New System.Globalization.CultureInfo("en-us")) * -1
                                    ' A line is recorded only when its Cost_of_Sales_Amount
                                    ' element is reached, using the Item_ID and Amount met before
                                    ' it in document order; lines without an item ID are ignored.
                                    Case "Cost_of_Sales_Amount"
                                        tmpCOGS = System.Convert.ToDecimal(childc.InnerText, New System.Globalization.CultureInfo("en-us"))
                                        If Not String.IsNullOrEmpty(tmpItmID) Then
                                            If tmpAmount > 0 Then
                                                ' Sales and COGS are tested separately: a line with
                                                ' amount 150 and cost 0 adds only the sales figure,
                                                ' 150 × (SalesGrowth + 1).
                                                ModelAdd(DataType.Sales, InventoryDescriptions(tmpItmID), tmpAmount * (SalesGrowth + 1), tmpDate)
                                            End If
                                            If tmpCOGS > 0 Then
                                                ModelAdd(DataType.Cogs, InventoryDescriptions(tmpItmID), tmpCOGS * (COGSGrowth + 1), tmpDate)
                                            End If
                                        End If
                                End Select
                            Next
                        Next
                End Select
            Next
        Next

        xmlDoc = Nothing
        exporter = Nothing
    End Sub

    ''' <summary>
    ''' Reads element 0 of the first array that GetAccountingPeriods writes into acctPers(0, 0).
    ''' </summary>
    Function getFirstOpenDay() As String
        Call getAcctPeriods()
        Return acctPers(0, 0)(0)
    End Function

    ''' <summary>
    ''' Reads element periodsPerYear + 13 of the second array in acctPers(1, 0); with 12 periods per
    ''' year that is index 25.
    ''' </summary>
    Function getLastOpenDay() As String
        Call getAcctPeriods()
        Return acctPers(1, 0)(periodsPerYear + 13)
    End Function

    Sub getAcctPeriods()
        ' Fills periodsPerYear and CurrentPeriod and stores two arrays in acctPers(0, 0) and
        ' acctPers(1, 0), all by reference.
        App.GetAccountingPeriods(periodsPerYear, CurrentPeriod, acctPers(0, 0), acctPers(1, 0))
    End Sub


    ''' <summary>
    ''' Public entry point. Each argument is copied into the field of the same name before
    ''' AccountingSpecificMerge runs, because every later step reads the fields rather than
    ''' parameters.
    ''' </summary>
    Public Sub Merge(ByVal StartingDate As DateTime, ByVal Spreadsheet As Renvetro.Tables.ISpreadsheetModel, ByVal dbSalesID As String, ByVal dbExpenseID As String, ByVal dbCogsID As String, ByVal dbSalesActualID As String, ByVal dbExpenseActualID As String, ByVal dbCogsActualID As String, ByVal SalesForecast As Boolean, ByVal ExpenseForecast As Boolean, ByVal SalesGrowth As Decimal, ByVal COGSGrowth As Decimal, ByVal ExpenseGrowth As Decimal, ByVal MType As MergeType)
        Me.StartingDate = StartingDate
        Me.Spreadsheet = Spreadsheet

        Me.dbSalesID = dbSalesID
        Me.dbExpenseID = dbExpenseID
        Me.dbCogsID = dbCogsID
        Me.dbSalesActualID = dbSalesActualID
        Me.dbExpenseActualID = dbExpenseActualID
        Me.dbCogsActualID = dbCogsActualID
        Me.SalesForecast = SalesForecast
        Me.ExpenseForecast = ExpenseForecast
        Me.SalesGrowth = SalesGrowth
        Me.COGSGrowth = COGSGrowth
        Me.ExpenseGrowth = ExpenseGrowth
        Me.MType = MType

        AccountingSpecificMerge()
    End Sub


    ''' <summary>
    ''' Reshapes one model range with Get5YearForecast and merges it into the workbook range for its
    ''' data type, replacing what is there, then saves.
    ''' </summary>
    Private Sub Import(ByVal ModelRangeItem As Renvetro.Tables.RangeItem, ByVal DType As DataType)
        Dim InputRangeItem As Renvetro.Tables.RangeItem
        Dim OutputRangeItem As Renvetro.Tables.RangeItem

        InputRangeItem = Get5YearForecast(ModelRangeItem)

        Select Case DType
            Case DataType.Cogs
                OutputRangeItem = Spreadsheet.CurrentWorkbook.GetRangeItem(dbCogsID)
            Case DataType.Expense
                OutputRangeItem = Spreadsheet.CurrentWorkbook.GetRangeItem(dbExpenseID)
            Case DataType.Sales
                OutputRangeItem = Spreadsheet.CurrentWorkbook.GetRangeItem(dbSalesID)
            Case Else
                OutputRangeItem = Nothing
        End Select

        Select Case MType
            Case MergeType.Actual
                ' For actuals the data goes first into the forecast range with labels, and then
                ' into the matching actuals range.
                OutputRangeItem.Merge(InputRangeItem, Renvetro.Tables.TableRangeMergeAction.Replace, Renvetro.Tables.TableRangeMergeLabelsAction.IncludeLabels)
                OutputRangeItem.Save()


                Dim ActualRangeItem As Renvetro.Tables.RangeItem
                Select Case DType
                    Case DataType.Cogs
                        ActualRangeItem = Spreadsheet.CurrentWorkbook.GetRangeItem(dbCogsActualID)
                    Case DataType.Expense
                        ActualRangeItem = Spreadsheet.CurrentWorkbook.GetRangeItem(dbExpenseActualID)
                    Case DataType.Sales
                        ActualRangeItem = Spreadsheet.CurrentWorkbook.GetRangeItem(dbSalesActualID)
                    Case Else
                        ActualRangeItem = Nothing
                End Select

                ' OutputRangeItem, already merged and saved above, is passed as the extra argument
                ' of this second merge.
                ActualRangeItem.Merge(InputRangeItem, Renvetro.Tables.TableRangeMergeAction.Replace, Renvetro.Tables.TableRangeMergeLabelsAction.IncludeLabels, OutputRangeItem)
                ActualRangeItem.Save()
            Case MergeType.Planned
                ' Planned merges replace values without the labels argument that the Actual branch
                ' passes.
                OutputRangeItem.Merge(InputRangeItem, Renvetro.Tables.TableRangeMergeAction.Replace)
                OutputRangeItem.Save()
        End Select

    End Sub

    ''' <summary>
    ''' Sends one figure to the Planned or Actual section of Model, chosen by MType, under the given
    ''' description. Only the month and year of OutputDate are kept, so all days in a month land in
    ''' the same period.
    ''' </summary>
    Private Sub ModelAdd(ByVal DType As DataType, ByVal Description As String, ByVal Amount As Decimal, ByVal OutputDate As DateTime)
        Select Case MType
            Case MergeType.Planned
                Select Case DType
                    Case DataType.Cogs
                        Model.Planned.CostOfSales.Add(Description, Amount, OutputDate.Month, OutputDate.Year)
                    Case DataType.Expense
                        Model.Planned.Expenses.Add(Description, Amount, OutputDate.Month, OutputDate.Year)
                    Case DataType.Sales
                        Model.Planned.Sales.Add(Description, Amount, OutputDate.Month, OutputDate.Year)
                End Select
            Case MergeType.Actual
                Select Case DType
                    Case DataType.Cogs
                        Model.Actual.CostOfSales.Add(Description, Amount, OutputDate.Month, OutputDate.Year)
                    Case DataType.Expense
                        Model.Actual.Expenses.Add(Description, Amount, OutputDate.Month, OutputDate.Year)
                    Case DataType.Sales
                        Model.Actual.Sales.Add(Description, Amount, OutputDate.Month, OutputDate.Year)
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Builds a range of 60 monthly columns starting at StartingDate's month and year from the
    ''' section that matches MType and DType; it returns Nothing only for values outside both enums.
    ''' </summary>
    Private Function ModelCreateRangeItem(ByVal DType As DataType) As Renvetro.Tables.RangeItem
        Select Case MType
            Case MergeType.Planned
                Select Case DType
                    Case DataType.Cogs
                        Return Model.Planned.CostOfSales.CreateRangeItem(StartingDate.Month, StartingDate.Year, 60)
                    Case DataType.Expense
                        Return Model.Planned.Expenses.CreateRangeItem(StartingDate.Month, StartingDate.Year, 60)
                    Case DataType.Sales
                        Return Model.Planned.Sales.CreateRangeItem(StartingDate.Month, StartingDate.Year, 60)
                End Select
            Case MergeType.Actual
                Select Case DType
                    Case DataType.Cogs
                        Return Model.Actual.CostOfSales.CreateRangeItem(StartingDate.Month, StartingDate.Year, 60)
                    Case DataType.Expense
                        Return Model.Actual.Expenses.CreateRangeItem(StartingDate.Month, StartingDate.Year, 60)
                    Case DataType.Sales
                        Return Model.Actual.Sales.CreateRangeItem(StartingDate.Month, StartingDate.Year, 60)
                End Select
        End Select

        Return Nothing
    End Function


    ''' <summary>
    ''' Turns each 60-month row into 33 cells: label, blank, months 1–12, two blanks, months 13–24,
    ''' blank, the total of months 13–24, then single totals for months 25–36, 37–48 and 49–60. So
    ''' the first year stays monthly without a total, the second stays monthly with a total, and
    ''' later years become one total each.
    ''' </summary>
    Private Function Get5YearForecast(ByVal ModelRangeItem As Renvetro.Tables.RangeItem) As Renvetro.Tables.RangeItem
        Dim xRangeItem As New Renvetro.Tables.RangeItem

        For Each Row As Renvetro.Tables.Row In ModelRangeItem.Rows
            Dim xRow As Renvetro.Tables.Row = xRangeItem.Rows.Add
            Dim xCell As Renvetro.Tables.Cell

            xCell = xRow.Cells.Add
            ' Cell 0 of the model row is taken as the label; cells 1 to 60 are read below as
            ' months.
            xCell.Value = Row.Cells(0).Value

            'Leave a period for the YTD
            xRow.Cells.Add.Value = ""


            For i As Integer = 1 To 12
                ' The model's own Cell objects are added, so months 1–12 keep their values as they
                ' were.
                xRow.Cells.Add(Row.Cells(i))
            Next

            'Leave a period for the YTD
            xRow.Cells.Add()
            xRow.Cells.Add.Value = ""

            Dim ValueTotal As Decimal = 0
            Dim ValueCell As Renvetro.Tables.Cell

            For Year As Integer = 13 To 24
                ValueCell = Row.Cells(Year)
                If Not ValueCell.Value Is Nothing Then
                    ' Non-empty cells hold the figure as FinancialsModel writes it (text), so
                    ' it is converted; empty cells (Nothing) count as zero.
                    ValueTotal += CDbl(ValueCell.Value)
                End If
                xRow.Cells.Add(ValueCell)
            Next

            xRow.Cells.Add()
            xCell = xRow.Cells.Add
            ' Sum of months 13–24; if each of those twelve cells holds "100", this cell gets 1200.
            xCell.Value = ValueTotal

            Dim AnnualTotal As Decimal = 0
            Dim AnnualCell As Renvetro.Tables.Cell

            For Year As Integer = 25 To 36
                AnnualCell = Row.Cells(Year)
                If Not AnnualCell.Value Is Nothing Then
                    ' Same summing as above for months 25–36; empty cells add nothing, so a year
                    ' with no entries gives 0.
                    AnnualTotal += CDbl(AnnualCell.Value)
                End If
            Next

            xCell = xRow.Cells.Add
            xCell.Value = AnnualTotal

            Dim FiveYearTotal As Decimal = 0
            Dim FiveYearCell As Renvetro.Tables.Cell

            For Year As Integer = 37 To 48
                FiveYearCell = Row.Cells(Year)
                If Not FiveYearCell.Value Is Nothing Then
                    FiveYearTotal += CDbl(FiveYearCell.Value)
                End If
            Next


            xCell = xRow.Cells.Add
            ' Months 37–48, the fourth year after StartingDate.
            xCell.Value = FiveYearTotal

            Dim LastYearTotal As Decimal = 0
            Dim LastYearCell As Renvetro.Tables.Cell

            For Year As Integer = 49 To 60
                LastYearCell = Row.Cells(Year)
                If Not LastYearCell.Value Is Nothing Then
                    LastYearTotal += CDbl(LastYearCell.Value)
                End If
            Next

            xCell = xRow.Cells.Add
            ' Months 49–60, the last of the 60 months that ModelCreateRangeItem produced; a model
            ' row with fewer cells would fail on these indexes.
            xCell.Value = LastYearTotal

        Next

        Return xRangeItem

    End Function

End Class
