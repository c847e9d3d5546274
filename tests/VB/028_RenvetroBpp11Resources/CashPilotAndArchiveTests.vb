Imports System.IO
Imports System.Windows.Forms
Imports NPOI.HSSF.UserModel
Imports SS = NPOI.SS.UserModel
Imports Renvetro.Bpp11.Resources
Imports Renvetro.Document.Fenbetix
Imports Xunit

<Collection("Wizard windows")>
Public Class CashPilotAndArchiveTests

    Private Shared Function Named(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return Parent.Controls.Find(Name, True).OfType(Of T).First()
    End Function

    Private Shared Function Opened(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).SingleOrDefault(Function(f) Not f.InvokeRequired)
    End Function

    Private Shared Function ResourcesFolder() As String
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not Directory.Exists(Path.Combine(dir.FullName, "007_Renvetro", "src"))
            dir = dir.Parent
        End While
        Return Path.Combine(dir.FullName, "007_Renvetro", "src", "Resources")
    End Function

    ''' <summary>
    ''' A new plan from the shipped seeds; its workbook holds a cash table charted for each year.
    ''' </summary>
    Private Shared Function NewPlan() As PackagedPlanDocument
        Dim book As HSSFWorkbook
        Using seed As FileStream = File.OpenRead(Path.Combine(ResourcesFolder(), "Default.xls"))
            book = New HSSFWorkbook(seed)
        End Using
        Dim data As SS.ISheet = book.CreateSheet("Cash")
        Dim row As SS.IRow = data.CreateRow(0)
        row.CreateCell(0).SetCellValue("Cash") : row.CreateCell(1).SetCellValue("Jan")
        row = data.CreateRow(1)
        row.CreateCell(0).SetCellValue("Balance") : row.CreateCell(1).SetCellValue(100.0)
        Dim name As SS.IName = book.CreateName()
        name.NameName = "db_cash"
        name.RefersToFormula = "Cash!$A$1:$B$2"
        Dim charts As SS.ISheet = book.GetSheet("Chart Definitions")
        For Each chart As String() In {New String() {"Cash Year 1", "Cash"}, New String() {"Cash Year 2", "Cash2ndYear"}}
            row = charts.CreateRow(charts.LastRowNum + 1)
            For Each cell As String In {chart(0), "", chart(1), "", "db_cash", "<chartformat><type>clusterbar</type><yformat>#,##0</yformat></chartformat>"}
                row.CreateCell(row.Cells.Count).SetCellValue(cell)
            Next
        Next
        Dim workbook As String = Path.Combine(Path.GetTempPath(), "CashPilot-" & Guid.NewGuid().ToString("N") & ".xls")
        Using file As FileStream = IO.File.Create(workbook)
            book.Write(file)
        End Using
        Dim plan As New PackagedPlanDocument With {.SpreadsheetExtension = "xls"}
        AddHandler plan.GetSeedDocument, Sub(sender As Object, e As Renvetro.Document.SeedDocumentEventArgs) e.Stream = IO.File.OpenRead(If(e.Id.EndsWith(".xls"), workbook, Path.Combine(ResourcesFolder(), e.Id)))
        plan.StartNew(String.Empty)
        Return plan
    End Function

    ' J15 Cash Pilot: the what-if shows the plan's cash charts, saves a changed input into the
    ' plan's settings at once and Reset puts the opening values back.
    <Fact>
    Public Sub CashPilotSavesWhatIfInputsAndResetRestoresThem()
        Dim plan As PackagedPlanDocument = NewPlan()
        With plan.ContentModel.Data.SettingGroups("PlanSettings")
            .Add("Accrual", True) : .Add("Inventory", False) : .Add("Receivables", True)
            .Add("CollectionDays", 60) : .Add("SalesOnCreditPercent", 0.25) : .Add("PaymentDelay", 30)
            .Add("InventoryOnHand", 1.0) : .Add("InventoryPurchase", 1000)
        End With
        Dim collection As Func(Of Object) = Function() plan.ContentModel.Data.SettingGroups("PlanSettings").Item("CollectionDays").Value
        Dim seen As New List(Of Object)
        Dim title As String = Nothing, inventoryOn As Boolean = True
        Dim shown As CashPilotWindow = Nothing
        Using ActivatorTests.Script(
            Function()
                Dim window As CashPilotWindow = Opened(Of CashPilotWindow)()
                If window Is Nothing OrElse Not window.Visible Then Return False
                shown = window
                title = Named(Of Renvetro.Charts.CFX.Windows.Forms.ChartEditor)(window, "ChartDisplayAdjusted").Title
                inventoryOn = Named(Of Control)(window, "InventoryOnHand").Enabled
                Named(Of NumericUpDown)(window, "CollectionDays").Value = 45
                seen.Add(collection())
                Named(Of Button)(window, "ButtonReset").PerformClick()
                seen.Add(collection())
                window.Close()
                Return True
            End Function)
            Dim feature As New CashPilot With {.Enabled = True}
            feature.Go(plan, Nothing)
        End Using
        ' The closed dialog's what-if timer must not tick on into later tests.
        If shown IsNot Nothing Then shown.Dispose()
        Assert.Equal("Cash Year 1", title)
        Assert.False(inventoryOn)
        Assert.Equal(New Object() {45, 60}, seen.ToArray())
        plan.Close()
    End Sub

    ' J15 Archive and Roll Forward, Open Archive: after Yes the plan is archived as it stood, the
    ' roll-forward action then changes the plan, the archive is saved in the package and the
    ' Open Archive window lists it again from the reopened plan.
    <Fact>
    Public Sub RollForwardArchivesThePlanAndOpenArchiveListsIt()
        Dim plan As PackagedPlanDocument = NewPlan()
        plan.ContentModel.Data.SettingGroups("PlanSettings").Add("LastYearNote", "kept")
        Dim roll As New Renvetro.Document.RemoveSettings With {.GroupId = "PlanSettings"}
        roll.Add(New Renvetro.Document.RemoveSettings.MatchSetting With {.Exact = True, .Text = "LastYearNote"})
        Dim done As Boolean = False
        Using ActivatorTests.Script(
            Function()
                Dim ask As Renvetro.GUI.SuperMessageBox = Opened(Of Renvetro.GUI.SuperMessageBox)()
                If ask Is Nothing OrElse Not ask.Visible Then Return False
                Named(Of Button)(ask, "Button1").PerformClick()
                Return True
            End Function,
            Function()
                Dim box As Form = ActivatorTests.MessageBox()
                If box Is Nothing Then Return False
                box.Close()
                Return True
            End Function)
            Dim feature As New RollForward With {.DocumentAction = roll}
            AddHandler feature.Shutdown, Sub() done = True
            feature.Go(plan, Nothing)
        End Using
        Assert.True(done)
        Assert.False(plan.ContentModel.Data.SettingGroups("PlanSettings").Contains("LastYearNote"))
        Dim file As String = Path.Combine(Path.GetTempPath(), "Rolled-" & Guid.NewGuid().ToString("N") & ".bpdx")
        plan.Save(file)
        plan.Close()

        Dim reopened As New PackagedPlanDocument With {.SpreadsheetExtension = "xls"}
        reopened.Open(file)
        Dim key As String = reopened.GetArchiveKeys().Single()
        Assert.Equal("kept", reopened.GetArchive(key).ContentModel.Data.SettingGroups("PlanSettings").Item("LastYearNote").Value)
        Dim listed As String = Nothing
        Using ActivatorTests.Script(
            Function()
                Dim window As OpenArchiveWindow = Opened(Of OpenArchiveWindow)()
                If window Is Nothing OrElse Not window.Visible Then Return False
                listed = Named(Of ListView)(window, "ListView1").Items.Cast(Of ListViewItem).Single().Name
                window.Close()
                Return True
            End Function)
            Call New OpenArchive().Go(reopened, Nothing)
        End Using
        Assert.Equal(key, listed)
        reopened.Close()
    End Sub

End Class
