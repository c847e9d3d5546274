Imports System.IO
Imports Renvetro.Import.Peachtree
Imports Renvetro.Tables.SSGear
Imports Xunit

<Collection("Wizard windows")>
Public Class PeachtreeImportTests

    ''' <summary>A Peachtree company folder holding the given XML files, named by the setting's variable.</summary>
    Friend Shared Sub OpenCompany(ByVal ParamArray Files() As String)
        Dim folder As String = Path.Combine(Path.GetTempPath(), "Peachtree-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        For i As Integer = 0 To Files.Length - 1 Step 2
            File.WriteAllText(Path.Combine(folder, Files(i)), Files(i + 1))
        Next
        Environment.SetEnvironmentVariable("PEACHTREE_COMPANY_FOLDER", folder)
    End Sub

    ' A forecast built from Peachtree through the import wizard: the chosen fiscal year's
    ' invoices (sales shown negative in Peachtree, cost of sales per line, by inventory item's
    ' description) and expense-account ledger rows fill the plan's first year, sales raised by the
    ' growth rate typed in the wizard; the next open year's rows go to the later years.
    <Fact>
    Public Sub ForecastComesFromThePeachtreeCompanyWithGrowth()
        OpenCompany("Company.xml", "<PAW_Company><FiscalYearStart>2024-01-01</FiscalYearStart></PAW_Company>",
            "Inventory.xml", "<PAW_Items><PAW_Item><ID>W1</ID><Description>Widgets</Description></PAW_Item></PAW_Items>",
            "Invoices.xml", "<PAW_Invoices><PAW_Invoice><Date>2024-02-15</Date><SalesLines><SalesLine><Item_ID>W1</Item_ID><Amount>-200.00</Amount><Cost_of_Sales_Amount>80.00</Cost_of_Sales_Amount></SalesLine></SalesLines></PAW_Invoice></PAW_Invoices>",
            "Accounts.xml", "<PAW_Accounts><PAW_Account><ID>6000</ID><Description>Rent</Description><Acct_Type_Description>Expenses</Acct_Type_Description></PAW_Account>" &
                "<PAW_Account><ID>4000</ID><Description>Sales</Description><Acct_Type_Description>Income</Acct_Type_Description></PAW_Account></PAW_Accounts>",
            "GeneralLedger.xml", "<PAW_GeneralLedgerRows><PAW_GeneralLedgerRow><AccountID>6000</AccountID><Date>2024-01-01</Date><Amount>500.00</Amount></PAW_GeneralLedgerRow>" &
                "<PAW_GeneralLedgerRow><AccountID>6000</AccountID><Date>2025-01-01</Date><Amount>600.00</Amount></PAW_GeneralLedgerRow>" &
                "<PAW_GeneralLedgerRow><AccountID>4000</AccountID><Date>2024-01-01</Date><Amount>900.00</Amount></PAW_GeneralLedgerRow></PAW_GeneralLedgerRows>")
        Dim model As SpreadsheetModel = QuickBooksImportTests.PlanWorkbook("Widgets", "Widgets", "Rent")
        Dim accounting As New Renvetro.Data.SettingItem("Accounting", False)
        Dim [option] As New ImportAccounting_Peachtree With {.AccountingApp = "Peachtree", .StartingMonth = 1, .StartingYear = 2024,
            .Spreadsheet = model, .Accounting = accounting, .SalesID = "db_sales", .COGSID = "db_cogs", .ExpensesID = "db_expenses"}

        Assert.Equal("", QuickBooksImportTests.RunWizard([option], Nothing, 0.1D))

        Assert.Equal("Widgets|0|220|0", QuickBooksImportTests.Months(model, "db_sales", 3))
        Assert.Equal("Widgets|0|80|0", QuickBooksImportTests.Months(model, "db_cogs", 3))
        Assert.Equal("Rent|500|0|0", QuickBooksImportTests.Months(model, "db_expenses", 3))
        Assert.Equal(True, accounting.Value)
    End Sub

End Class
