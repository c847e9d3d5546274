Imports System.IO
Imports System.Windows.Forms
Imports NPOI.HSSF.UserModel
Imports SS = NPOI.SS.UserModel
Imports Renvetro.Import
Imports Renvetro.Tables
Imports Renvetro.Tables.SSGear
Imports Renvetro.Import.QuickBooks
Imports Renvetro.Wizard
Imports Xunit

''' <summary>
''' xUnit runs the tests of one named collection one after another, not in parallel.
''' </summary>
<Collection("Wizard windows")>
Public Class QuickBooksImportTests

    ''' <summary>
    ''' A plan workbook with the import's tables: Sales, Cost of Sales and Expenses on a "Plan" and an
    ''' "Actual" sheet, each a row of label, year-to-date and twelve months (unlocked, as input cells
    ''' are), labelled by Labels.
    ''' </summary>
    Friend Shared Function PlanWorkbook(ByVal ParamArray Labels() As String) As SpreadsheetModel
        Dim book As New HSSFWorkbook
        ' One unlocked style is shared by every number cell of both sheets.
        Dim input As SS.ICellStyle = book.CreateCellStyle()
        input.IsLocked = False
        ' Each sheet gets rows 0 to 2, so Labels needs at least three entries. Row r holds
        ' Labels(r) in column A and zeros in columns B to N.
        For Each sheetName As String In {"Plan", "Actual"}
            Dim sheet As SS.ISheet = book.CreateSheet(sheetName)
            Dim tables() As String = {"db_sales", "db_cogs", "db_expenses"}
            For r As Integer = 0 To 2
                Dim row As SS.IRow = sheet.CreateRow(r)
                row.CreateCell(0).SetCellValue(Labels(r))
                For c As Integer = 1 To 13
                    row.CreateCell(c).SetCellValue(0.0)
                    row.GetCell(c).CellStyle = input
                Next
                Dim name As SS.IName = book.CreateName()
                ' For example, r = 1 on the Actual sheet gives db_cogs_actual. In VB, + binds
                ' tighter than &, so the formula is Actual!$A$2:$N$2, a range of 14 cells (label,
                ' year-to-date, twelve months).
                name.NameName = tables(r) & If(sheetName = "Actual", "_actual", "")
                name.RefersToFormula = sheetName & "!$A$" & r + 1 & ":$N$" & r + 1
            Next
        Next
        ' The file gets a unique temp name and is not deleted afterwards.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "AccountingImport-" & Guid.NewGuid().ToString("N") & ".xls")
        Using stream As FileStream = File.Create(path)
            book.Write(stream)
        End Using
        ' The Using has already closed the stream, so the file is complete when XLSDocument opens
        ' it.
        Return New SpreadsheetModel(New XLSDocument(path))
    End Function

    ''' <summary>The label and the first months of a table's row, as the plan holds them.</summary>
    Friend Shared Function Months(ByVal Model As SpreadsheetModel, ByVal Key As String, ByVal Count As Integer) As String
        ' Only the first row of the named range is read.
        Dim row As Row = Model.CurrentWorkbook.GetRangeItem(Key).Rows(0)
        ' Indexes 0 to Count+1, leaving out 1 (year-to-date), give the label and then months 1 to
        ' Count. With Count = 3 the cells read are 0, 2, 3 and 4, for example "Rent|0|0|500". CStr
        ' turns 1200.0 into "1200".
        Return String.Join("|", (From i In Enumerable.Range(0, Count + 2) Where i <> 1 Select CStr(row.Cells(i).Value)).ToArray())
    End Function

    ''' <summary>
    ''' Plays the user through the accounting import wizard keyed "Accounting": picks Choice on the
    ''' chooser page when there is one, sets the sales growth rate, clicks Next up to Finish and
    ''' closes any message box. Returns the message box's text ("" when none showed).
    ''' </summary>
    Friend Shared Function RunWizard(ByVal [Option] As ImportAccounting, ByVal Choice As String, ByVal SalesGrowth As Decimal) As String
        Dim shown As String = ""
        Dim window As Func(Of Form) = Function() Application.OpenForms.OfType(Of WizardForm).SingleOrDefault
        ' The navigator's buttons sit inside its first child control.
        Dim buttons As Func(Of Button()) = Function() window().Controls.Find("WizardNavigator", True)(0).Controls(0).Controls.OfType(Of Button).ToArray()
        ' The collection initializer adds the single option to the importer.
        Dim importer As New Importer From {[Option]}
        Using script As Timer = ActivatorTests.Script(
            Function()
                ' A box is handled before anything else, and the step then returns False. Shown is
                ' overwritten each time, so RunWizard returns the text of the last box only.
                Dim box As Form = ActivatorTests.MessageBox()
                If box IsNot Nothing Then
                    shown = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                    box.Close()
                    Return False
                End If
                If window() Is Nothing Then Return False
                Dim chooser As Renvetro.Views.Common.RadioChooser = ActivatorTests.Find(Of Renvetro.Views.Common.RadioChooser)(window())
                ' The choice is applied to whichever chooser the current page has, on every pass.
                If chooser IsNot Nothing Then chooser.SelectedKey = Choice
                ' Only NumBoxes whose Text is the growth label are set. NumBoxes searches the
                ' whole control tree.
                For Each growth As Renvetro.Views.Common.NumBox In NumBoxes(window()).Where(Function(b) b.Text = "Sales Forecast Growth Rate")
                    growth.Value = SalesGrowth
                Next
                ' Clicking Finish is the only way the step returns True; on any other page it
                ' clicks Next and returns False.
                If buttons().Any(Function(b) b.Text = "Finish") Then Return ActivatorTests.Click(window(), "Finish")
                ActivatorTests.Click(window(), "Next >")
                Return False
            End Function)
            ' Disposing the timer at End Using stops the script once Go has returned.
            importer.Go(Nothing, "Accounting", Nothing)
        End Using
        Return shown
    End Function

    Private Shared Function NumBoxes(ByVal Parent As Control) As IEnumerable(Of Renvetro.Views.Common.NumBox)
        ' The recursion lists a control's direct NumBox children, then those found under each
        ' child control, all the way down.
        Return Parent.Controls.OfType(Of Renvetro.Views.Common.NumBox).Concat(Parent.Controls.Cast(Of Control).SelectMany(Function(c) NumBoxes(c)))
    End Function

    Private Shared Function Company(ByVal Xml As String) As String
        Dim path As String = IO.Path.GetTempFileName()
        ' The given fragment is wrapped in a QBCompany root; the caller receives the temp path.
        File.WriteAllText(path, "<QBCompany>" & Xml & "</QBCompany>")
        Return path
    End Function

    Private Shared Function NewOption(ByVal Model As SpreadsheetModel, ByVal Accounting As Renvetro.Data.SettingItem) As ImportAccounting_QuickBooks
        ' The option imports actuals from January 2024 into the six ranges that PlanWorkbook
        ' names.
        Return New ImportAccounting_QuickBooks With {.Actuals = True, .AccountingApp = "QuickBooks", .StartingMonth = 1, .StartingYear = 2024,
            .Spreadsheet = Model, .Accounting = Accounting, .SalesID = "db_sales", .COGSID = "db_cogs", .ExpensesID = "db_expenses",
            .SalesActualID = "db_sales_actual", .COGSActualID = "db_cogs_actual", .ExpensesActualID = "db_expenses_actual"}
    End Function

    ' Accounting actuals from QuickBooks through the import wizard's "Actual" choice: the
    ' company's monthly profit and loss fills the Actual sales, cost of sales and expense tables
    ' from the plan's start, and the plan is marked as using accounting data.
    <Fact>
    Public Sub ActualsComeFromTheQuickBooksCompanyIntoTheActualTables()
        ' The environment variable is set for the whole process. The tests share it and each one
        ' sets it before running the import.
        Environment.SetEnvironmentVariable("QUICKBOOKS_COMPANY_FILE", Company(
            "<Account name=""Product Sales"" type=""Income""/><Account name=""Product Costs"" type=""CostOfGoodsSold""/><Account name=""Rent"" type=""Expense""/>" &
            "<Transaction account=""Product Sales"" date=""2024-01-15"" amount=""1200.00""/><Transaction account=""Product Sales"" date=""2024-02-10"" amount=""800.00""/>" &
            "<Transaction account=""Product Costs"" date=""2024-01-20"" amount=""300.00""/><Transaction account=""Rent"" date=""2024-03-01"" amount=""500.00""/>"))
        ' The labels equal the account names, so each account's figures go to the row with that
        ' label.
        Dim model As SpreadsheetModel = PlanWorkbook("Product Sales", "Product Costs", "Rent")
        Dim accounting As New Renvetro.Data.SettingItem("Accounting", False)

        ' An empty result means no message box appeared during the import.
        Assert.Equal("", RunWizard(NewOption(model, accounting), "Actuals", 0))

        ' Sales of 1200 on 15 Jan and 800 on 10 Feb fill months 1 and 2. March has no sales, so it
        ' stays 0.
        Assert.Equal("Product Sales|1200|800|0", Months(model, "db_sales_actual", 3))
        Assert.Equal("Product Costs|300|0|0", Months(model, "db_cogs_actual", 3))
        ' Rent dated 1 March lands in the third month, and months 1 and 2 stay 0.
        Assert.Equal("Rent|0|0|500", Months(model, "db_expenses_actual", 3))
        ' The accounting setting starts as False and is True after the import.
        Assert.Equal(True, accounting.Value)
    End Sub

    ' A month whose figure is negative, as a month of refunds, comes into the plan negative.
    <Fact>
    Public Sub ANegativeMonthComesInNegative()
        Environment.SetEnvironmentVariable("QUICKBOOKS_COMPANY_FILE", Company(
            "<Account name=""Product Sales"" type=""Income""/><Account name=""Product Costs"" type=""CostOfGoodsSold""/><Account name=""Rent"" type=""Expense""/>" &
            "<Transaction account=""Product Sales"" date=""2024-01-15"" amount=""1200.00""/><Transaction account=""Product Sales"" date=""2024-02-10"" amount=""-150.00""/>"))
        Dim model As SpreadsheetModel = PlanWorkbook("Product Sales", "Product Costs", "Rent")

        Assert.Equal("", RunWizard(NewOption(model, New Renvetro.Data.SettingItem("Accounting", False)), "Actuals", 0))

        ' The February amount of -150.00 is written as -150, not as its absolute value.
        Assert.Equal("Product Sales|1200|-150|0", Months(model, "db_sales_actual", 3))
    End Sub

    ' On the seed plan, an account that matches no row label gets a new row with its
    ' figures in the monthly table and its Actual twin: the named ranges grow.
    <Fact>
    Public Sub AnAccountWithNoMatchingRowGetsANewRowInTheSeedPlan()
        Dim seed As String = IO.Path.Combine(IO.Path.GetTempPath(), "Seed-" & Guid.NewGuid().ToString("N") & ".xls")
        ' The test works on a copy, so the shipped Default.xls is not changed.
        File.Copy(IO.Path.Combine(FenbetixDesktopTests.ResourcesFolder(), "Default.xls"), seed)
        Environment.SetEnvironmentVariable("QUICKBOOKS_COMPANY_FILE", Company(
            "<Account name=""Sales"" type=""Income""/><Account name=""Consulting"" type=""Income""/>" &
            "<Transaction account=""Sales"" date=""2024-01-15"" amount=""1200.00""/><Transaction account=""Consulting"" date=""2024-02-10"" amount=""700.00""/>" &
            "<Transaction account=""Consulting"" date=""2024-12-10"" amount=""700.00""/>"))
        Dim model As New SpreadsheetModel(New XLSDocument(seed))
        Dim [option] As ImportAccounting_QuickBooks = NewOption(model, New Renvetro.Data.SettingItem("Accounting", False))
        ' The seed plan uses the monthly range names, so all six IDs are pointed at them.
        [option].SalesID = "db_sales_monthly" : [option].COGSID = "db_cogs_monthly" : [option].ExpensesID = "db_expenses_monthly"
        [option].SalesActualID = "db_sales_monthly_actual" : [option].COGSActualID = "db_cogs_monthly_actual" : [option].ExpensesActualID = "db_expenses_monthly_actual"

        Assert.Equal("", RunWizard([option], "Actuals", 0))

        For Each key As String In {"db_sales_monthly", "db_sales_monthly_actual"}
            Dim rows As RowCollection = model.CurrentWorkbook.GetRangeItem(key).Rows
            ' Cells 2 and 3 are January and February. The seed's Sales and Other Sales rows keep
            ' their places. Consulting has no matching label, so it is added as a third row in
            ' both tables. Its December figure lies outside these two cells.
            Assert.Equal({"Sales|1200|0", "Other Sales|0|0", "Consulting|0|700"}, (From r As Row In rows Select String.Join("|", {CStr(r.Cells(0).Value), CStr(r.Cells(2).Value), CStr(r.Cells(3).Value)})).ToArray())
        Next
        ' There are no cost-of-goods accounts, so the Actual cost row keeps its seed label.
        Assert.Equal("Cost of Sales", CStr(model.CurrentWorkbook.GetRangeItem("db_cogs_monthly_actual").Rows(0).Cells(0).Value))

        ' A Peachtree forecast then adds "Widgets" below: the new row holds only its own figures.
        PeachtreeImportTests.OpenCompany("Company.xml", "<PAW_Company><FiscalYearStart>2024-01-01</FiscalYearStart></PAW_Company>",
            "Inventory.xml", "<PAW_Items><PAW_Item><ID>W1</ID><Description>Widgets</Description></PAW_Item></PAW_Items>",
            "Invoices.xml", "<PAW_Invoices><PAW_Invoice><Date>2024-02-15</Date><SalesLines><SalesLine><Item_ID>W1</Item_ID><Amount>-200.00</Amount><Cost_of_Sales_Amount>80.00</Cost_of_Sales_Amount></SalesLine></SalesLines></PAW_Invoice></PAW_Invoices>",
            "Accounts.xml", "<PAW_Accounts><PAW_Account><ID>6000</ID><Description>Rent</Description><Acct_Type_Description>Expenses</Acct_Type_Description></PAW_Account></PAW_Accounts>",
            "GeneralLedger.xml", "<PAW_GeneralLedgerRows><PAW_GeneralLedgerRow><AccountID>6000</AccountID><Date>2024-01-01</Date><Amount>500.00</Amount></PAW_GeneralLedgerRow></PAW_GeneralLedgerRows>")
        ' The Peachtree run passes Nothing as the choice and sets neither Actuals nor the Actual
        ' range IDs.
        Assert.Equal("", RunWizard(New Renvetro.Import.Peachtree.ImportAccounting_Peachtree With {.AccountingApp = "Peachtree", .StartingMonth = 1, .StartingYear = 2024, .Spreadsheet = model,
            .Accounting = New Renvetro.Data.SettingItem("Accounting", False), .SalesID = "db_sales_monthly", .COGSID = "db_cogs_monthly", .ExpensesID = "db_expenses_monthly"}, Nothing, 0))
        ' Rows(3) is the row added after Consulting.
        Dim widgets As Row = model.CurrentWorkbook.GetRangeItem("db_sales_monthly").Rows(3)
        ' The invoice line of -200.00 on 15 Feb appears as 200 in cell 3 (February). Cell 13 stays
        ' empty, so nothing from other rows spills into the new row.
        Assert.Equal("Widgets|200|", String.Join("|", {CStr(widgets.Cells(0).Value), CStr(widgets.Cells(3).Value), CStr(widgets.Cells(13).Value)}))
    End Sub

    ' With no company open in QuickBooks the import stops with QuickBooks' message, writes
    ' nothing and leaves the plan's accounting flag as it was.
    <Fact>
    Public Sub WithNoCompanyOpenTheUserIsToldAndNothingIsImported()
        ' With the variable cleared there is no company file to read.
        Environment.SetEnvironmentVariable("QUICKBOOKS_COMPANY_FILE", Nothing)
        Dim model As SpreadsheetModel = PlanWorkbook("Product Sales", "Product Costs", "Rent")
        Dim accounting As New Renvetro.Data.SettingItem("Accounting", False)

        ' Only part of the message is checked, with the wizard's "Forecast" choice.
        Assert.Contains("company file must be open", RunWizard(NewOption(model, accounting), "Forecast", 0))

        ' The Plan-sheet table still holds its zeros.
        Assert.Equal("Product Sales|0|0", Months(model, "db_sales", 2))
        Assert.Equal(False, accounting.Value)
    End Sub

    ' From the program's start: on a new plan, File > Import lists QuickBooks; its "Actual"
    ' choice fills the seed plan's monthly Actual tables from the plan's start month, as numbers,
    ' and marks the plan as using accounting data.
    <Fact>
    Public Sub FileImportBringsQuickBooksActualsIntoANewPlan()
        ' The activation key is removed before and after the run.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        ' The transaction dates are set relative to the first day of the current month, so they
        ' fall in the new plan's first two months.
        Dim Start As Date = New Date(Now.Year, Now.Month, 1)
        Environment.SetEnvironmentVariable("QUICKBOOKS_COMPANY_FILE", Company(
            "<Account name=""Sales"" type=""Income""/><Account name=""Expenses"" type=""Expense""/>" &
            "<Transaction account=""Sales"" date=""" & Start.AddMonths(1).ToString("yyyy-MM-dd") & """ amount=""900.00""/>" &
            "<Transaction account=""Expenses"" date=""" & Start.ToString("yyyy-MM-dd") & """ amount=""500.00""/>"))
        Dim Desktop = Function() StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        Dim Wizard = Function() StartupTests.OpenForm(Of WizardForm)()
        Dim Sales, Expenses As String, Shown As String = Nothing, Accounting As Object = Nothing, Figure As Object = Nothing
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
            Function()
                If Desktop() Is Nothing Then Return False
                ' Only the direct drop-down items of each top-level menu are searched, and the
                ' text includes the & of the access key.
                Dim Import As ToolStripMenuItem = StartupTests.AllControls(Of MenuStrip)(Desktop()).First().Items.OfType(Of ToolStripMenuItem).SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripMenuItem)).First(Function(i) i.Text = "&Import...")
                ' The click is posted, so this step returns before the import wizard opens.
                Desktop().BeginInvoke(New MethodInvoker(AddressOf Import.PerformClick))
                Return True
            End Function,
            Function()
                If Wizard() Is Nothing OrElse ActivatorTests.Find(Of Renvetro.Views.Common.ListboxChooser)(Wizard()) Is Nothing Then Return False
                ActivatorTests.Find(Of Renvetro.Views.Common.ListboxChooser)(Wizard()).SelectedKey = "QuickBooks"
                Return ActivatorTests.Click(Wizard(), "Next >")
            End Function,
            Function()
                ' A box's text is read here through Text and not through the private field.
                If ActivatorTests.MessageBox() IsNot Nothing Then Shown = ActivatorTests.MessageBox().Text : ActivatorTests.MessageBox().Close()
                ' Once the wizard has closed, this step returns True.
                If Wizard() Is Nothing Then Return True
                Dim Chooser As Renvetro.Views.Common.RadioChooser = ActivatorTests.Find(Of Renvetro.Views.Common.RadioChooser)(Wizard())
                If Chooser IsNot Nothing Then Chooser.SelectedKey = "Actuals"
                ActivatorTests.Click(Wizard(), If(Wizard().Controls.Find("WizardNavigator", True)(0).Controls(0).Controls.OfType(Of Button).Any(Function(b) b.Text = "Finish"), "Finish", "Next >"))
                Return False
            End Function,
            Function()
                ' Row joins the first four cells: label, year-to-date, month 1 and month 2.
                Dim Row = Function(Key As String) String.Join("|", StartupTests.Workbook(Desktop()).GetRangeItem(Key).Rows(0).Cells.Cast(Of Cell).Take(4).Select(Function(c) CStr(c.Value)))
                Sales = Row("db_sales_monthly_actual")
                Figure = StartupTests.Workbook(Desktop()).GetRangeItem("db_sales_monthly_actual").Rows(0).Cells(3).Value
                Expenses = Row("db_expenses_monthly_actual")
                ' The accounting flag is read from the PlanSettings group of the current plan
                ' document.
                Accounting = CType(Desktop().DocumentContext.CurrentDocument, Renvetro.Document.Fenbetix.IPlanDocument).ContentModel.Data.SettingGroups("PlanSettings")("Accounting").Value
                Return StartupTests.Closes()
            End Function, AddressOf StartupTests.AnswersNo)

        Assert.Null(Shown)
        ' The year-to-date cell is empty, the first month is 0, and the 900 dated one month after
        ' Start falls in the second month.
        Assert.Equal("Sales||0|900", Sales)
        Assert.Equal(900.0, Figure) ' a number the workbook sums, not the text "900"
        ' The 500 of expenses is dated on Start itself, so it falls in the first month.
        Assert.Equal("Expenses||500|0", Expenses)
        Assert.Equal(True, Accounting)
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
