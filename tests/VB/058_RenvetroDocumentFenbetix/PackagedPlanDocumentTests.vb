Imports System.IO
Imports Renvetro.Document
Imports Renvetro.Document.Fenbetix
Imports Renvetro.Tables
Imports Xunit

Public Class PackagedPlanDocumentTests

    ' The seed plan and seed workbook as the main program ships them.
    Private Shared Function ResourcesFolder() As String
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not Directory.Exists(Path.Combine(dir.FullName, "007_Renvetro", "src"))
            dir = dir.Parent
        End While
        Return Path.Combine(dir.FullName, "007_Renvetro", "src", "Resources")
    End Function

    Private Shared Function NewPlan() As PackagedPlanDocument
        Dim plan As New PackagedPlanDocument With {.SpreadsheetExtension = "xls"}
        AddHandler plan.GetSeedDocument, Sub(sender As Object, e As SeedDocumentEventArgs) e.Stream = File.OpenRead(Path.Combine(ResourcesFolder(), e.Id))
        plan.StartNew(String.Empty)
        Return plan
    End Function

    Private Shared Function Setting(ByVal plan As IPlanDocument, ByVal group As String, ByVal id As String) As Object
        Return plan.ContentModel.Data.SettingGroups(group).Item(id).Value
    End Function

    Private Shared Function TempFile(ByVal extension As String) As String
        Return Path.Combine(Path.GetTempPath(), "PackagedPlan-" & Guid.NewGuid().ToString("N") & extension)
    End Function

    ' A new plan from the seeds is saved as one package (Fenbetix.xml and Workbook.xls) and
    ' opened again, without any seed, with its own data and its own workbook.
    <Fact>
    Public Sub PlanIsSavedAsOnePackageAndOpenedWithItsWorkbook()
        Dim plan As PackagedPlanDocument = NewPlan()
        Assert.Equal("10.0.0", Setting(plan, "PlanInfo", "WorkbookVersion"))
        plan.ContentModel.Data.SettingGroups("PlanSettings").Add("CompanyName", "Acme")
        With plan.SpreadsheetModel.CurrentWorkbook
            Dim release As RangeItem = .GetRangeItem("release", False)
            release.Value = "10.1.0"
            .OverwriteLockedCells = True
            .SaveRangeItem(release)
        End With
        Dim file As String = TempFile(".bpdx")
        plan.Save(file)
        plan.Close()

        Dim pack As Renvetro.Packaging.Package = Renvetro.Packaging.Package.Open(file, FileAccess.Read)
        Assert.Equal(New String() {"Fenbetix.xml", "Workbook.xls"}, pack.Partnames.OrderBy(Function(n) n).ToArray())
        pack.Close()

        Dim opened As New PackagedPlanDocument With {.SpreadsheetExtension = "xls"}
        opened.Open(file)
        Assert.Equal("Acme", Setting(opened, "PlanSettings", "CompanyName"))
        Assert.Equal("10.1.0", Setting(opened, "PlanInfo", "WorkbookVersion"))
        Assert.Single(opened.TableDefinitions)
        Assert.False(opened.ArchiveExists("VersionA"))
        opened.Close()
    End Sub

    ' Archive and Roll Forward: an archived copy keeps the plan as it was, is written into
    ' the same package under its key and read back from it.
    <Fact>
    Public Sub ArchiveIsWrittenIntoThePackageAndReadBack()
        Dim plan As PackagedPlanDocument = NewPlan()
        plan.ContentModel.Data.SettingGroups("PlanSettings").Add("CompanyName", "Before")
        plan.Archive("VersionA")
        plan.ContentModel.Data.SettingGroups("PlanSettings").Add("CompanyName", "After")
        Dim file As String = TempFile(".bpdx")
        plan.Save(file)
        plan.Close()

        Dim opened As New PackagedPlanDocument With {.SpreadsheetExtension = "xls"}
        opened.Open(file)
        Assert.Equal(New String() {"VersionA"}, opened.GetArchiveKeys().ToArray())
        Assert.Equal("After", Setting(opened, "PlanSettings", "CompanyName"))
        Dim archived As IDocument = opened.GetArchive("VersionA")
        Assert.Equal("Before", archived.ContentModel.Data.SettingGroups("PlanSettings").Item("CompanyName").Value)
        opened.Close()
    End Sub

    ' Archive and Roll Forward: a copy of each row's twelve months moves every month, the
    ' second year's January to December into the first year's.
    <Fact>
    Public Sub RollCopiesEachRowsTwelveMonths()
        Dim plan As PackagedPlanDocument = NewPlan()
        Dim workbook As IWorkbook = plan.SpreadsheetModel.CurrentWorkbook
        Dim monthly As RangeItem = workbook.GetRangeItem("db_sales_monthly", False)
        For m As Integer = 0 To 11
            monthly.Rows(0).Cells(13 + m).Value = 100.0 + m
        Next
        workbook.OverwriteLockedCells = True
        workbook.SaveRangeItem(monthly)
        plan.ContentModel.InitializeExpertModel()
        Dim facts As Object = plan.ContentModel.ExpertModel.FactGroups
        Dim roll As New RollFinancials2
        roll.Startup = CType(New Renvetro.Data.Services.Fact With {.FactId = "PlanSettings/Startup", .Type = "System.Boolean", .DefaultValue = "1", .Facts = facts}.GetFact(), Renvetro.Fact.IValue)
        roll.StartingYear = CType(New Renvetro.Data.Services.Fact With {.FactId = "PlanSettings/StartingYear", .Type = "System.Int32", .DefaultValue = "2024", .Facts = facts}.GetFact(), Renvetro.Fact.IValue)
        roll.Add(New RollFinancials2.CopyCellValueForEachRowAction With {.RangeItemID = "db_sales_monthly", .TargetColumnIndex = 1, .SourceColumnIndex = 13})
        roll.Run(New DocumentEventArgs(plan))
        Dim row As Row = workbook.GetRangeItem("db_sales_monthly", False).Rows(0)
        Assert.Equal(Enumerable.Range(100, 12).Select(Function(v) CDbl(v)).ToArray(), Enumerable.Range(1, 12).Select(Function(c) CDbl(row.Cells(c).Value)).ToArray())
        plan.Close()
    End Sub

    ' A file that is no plan is refused; without a Jet provider it can't be a legacy plan.
    <Fact>
    Public Sub FileThatIsNoPlanIsRefusedAsNotLegacy()
        Dim file As String = TempFile(".bpd")
        IO.File.WriteAllText(file, "not a plan")
        Dim plan As New HybridPlanDocument With {.SpreadsheetExtension = "xls"}
        Dim e As DocumentOpeningError = Assert.Throws(Of DocumentOpeningError)(Sub() plan.Open(file))
        Assert.False(e.IsLegacy)
    End Sub

End Class
