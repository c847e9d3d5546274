Imports System.IO
Imports System.Windows.Forms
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
    ''' A new plan from the shipped seeds; its workbook holds the cash charted for each year.
    ''' </summary>
    Private Shared Function NewPlan() As PackagedPlanDocument
        Dim plan As New PackagedPlanDocument With {.SpreadsheetExtension = "xls"}
        AddHandler plan.GetSeedDocument, Sub(sender As Object, e As Renvetro.Document.SeedDocumentEventArgs) e.Stream = IO.File.OpenRead(Path.Combine(ResourcesFolder(), e.Id))
        plan.StartNew(String.Empty)
        Return plan
    End Function

    ' Cash Pilot: the what-if shows the plan's cash charts, saves a changed input into the
    ' plan's settings at once and Reset puts the opening values back.
    <Fact>
    Public Sub CashPilotSavesWhatIfInputsAndResetRestoresThem()
        Dim plan As PackagedPlanDocument = NewPlan()
        With plan.ContentModel.Data.SettingGroups("PlanSettings").Item("Inventory") : .Value = False : .Save() : End With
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

    ' Archive and Roll Forward, Open Archive: after Yes the plan is archived as it stood, the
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

    ' An archive kept in a plan that was saved and opened again is saved as Open
    ' Archive saves it ("<guid>.temp") and opened by the program from its command line with its
    ' own figures; the copy is used up.
    <Fact>
    Public Sub AnArchiveOpensInTheProgramWithItsFigures()
        Dim plan As PackagedPlanDocument = NewPlan()
        With plan.SpreadsheetModel.CurrentWorkbook
            Dim range As Renvetro.Tables.RangeItem = .GetRangeItem("db_sales")
            range.Rows(1).Cells(1).Value = 55000.0
            .SaveRangeItem(range)
        End With
        plan.Archive(Now.ToString("s"))
        Dim file As String = Path.Combine(Path.GetTempPath(), "Archived-" & Guid.NewGuid().ToString("N") & ".bpdx")
        plan.Save(file)
        plan.Close()
        Dim reopened As New PackagedPlanDocument With {.SpreadsheetExtension = "xls"}
        reopened.Open(file)
        Dim copy As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".temp")
        reopened.GetArchive(reopened.GetArchiveKeys().Single()).Save(copy)
        reopened.Close()

        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Sales As Object = Nothing
        StartupTests.RunProgram({copy},
            Function()
                Dim Desktop = StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
                If Desktop Is Nothing Then Return False
                Sales = StartupTests.Workbook(Desktop).GetRangeItem("db_sales").Rows(1).Cells(1).Value
                Return StartupTests.Closes()
            End Function, AddressOf StartupTests.AnswersNo)

        Assert.Equal(55000.0, CDbl(Sales))
        Assert.False(IO.File.Exists(copy))
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    Private Shared Sub Choose(ByVal Desktop As Form, ByVal Text As String)
        Dim Item As ToolStripMenuItem = StartupTests.AllControls(Of MenuStrip)(Desktop).SelectMany(Function(m) m.Items.OfType(Of ToolStripMenuItem)) _
            .SelectMany(Function(i) i.DropDownItems.OfType(Of ToolStripMenuItem)).First(Function(i) i.Text.Replace("&", "") = Text)
        Desktop.BeginInvoke(New MethodInvoker(AddressOf Item.PerformClick))
    End Sub

    ' From the program's start, on a new plan from the seed: Tools > Cash Pilot charts the
    ' cash that the seed's workbook computes from the plan's settings (collections after 60
    ' days on a quarter of the sales on credit); Tools > Archive and Roll Forward keeps an
    ' archive, moves the starting year on and shifts the sales a year to the left (the total's
    ' formula stays); Tools > Open Archive lists the archive.
    <Fact>
    Public Sub ToolsMenuRunsCashPilotRollForwardAndOpenArchive()
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Desktop = Function() StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        Dim Pilot = Function() StartupTests.OpenForm(Of CashPilotWindow)()
        Dim Collected As Object = Nothing, WhatIf As Object = Nothing, Year As Object = Nothing, Sales As Object = Nothing, Listed As Integer = -1
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
            Function()
                If Desktop() Is Nothing Then Return False
                Choose(Desktop(), "Cash Pilot...")
                Return True
            End Function,
            Function()
                If Pilot() Is Nothing Then Return False
                Collected = CType(Named(Of Renvetro.Charts.CFX.Windows.Forms.ChartEditor)(Pilot(), "ChartDisplayAdjusted").RangeDataSource, Renvetro.Tables.RangeItem).Rows(2).Cells(1).Value
                Named(Of NumericUpDown)(Pilot(), "CollectionDays").Value = 45
                Return True
            End Function,
            Function()
                ' The adjusted chart is drawn again from the recomputed cash once the what-if settles.
                WhatIf = CType(Named(Of Renvetro.Charts.CFX.Windows.Forms.ChartEditor)(Pilot(), "ChartDisplayAdjusted").RangeDataSource, Renvetro.Tables.RangeItem).Rows(2).Cells(1).Value
                If CDbl(WhatIf) = CDbl(Collected) Then Return False
                Pilot().Close()
                Choose(Desktop(), "Archive and Roll Forward...")
                Return True
            End Function,
            Function()
                Dim Ask = StartupTests.OpenForm(Of Renvetro.GUI.SuperMessageBox)()
                If Ask Is Nothing Then Return False
                Named(Of Button)(Ask, "Button1").PerformClick()
                Return True
            End Function,
            Function()
                Dim Box As Form = ActivatorTests.MessageBox()
                If Box Is Nothing Then Return False
                Box.Close()
                Year = Desktop().DocumentContext.CurrentDocument.ContentModel.Data.SettingGroups("PlanSettings").Item("StartingYear").Value
                Sales = StartupTests.Workbook(Desktop()).GetRangeItem("db_sales").Rows(3).Cells(1).Value
                Choose(Desktop(), "Open Archive...")
                Return True
            End Function,
            Function()
                Dim Archives = StartupTests.OpenForm(Of OpenArchiveWindow)()
                If Archives Is Nothing Then Return False
                Listed = Named(Of ListView)(Archives, "ListView1").Items.Count
                Archives.Close()
                Return True
            End Function,
            AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)

        Assert.Equal(70000 * 0.25 * (1 - 60 / 365), CDbl(Collected), 2)
        Assert.Equal(70000 * 0.25 * (1 - 45 / 365), CDbl(WhatIf), 2)
        Assert.Equal(Date.Now.Year + 1, Year)
        Assert.Equal(91000.0, CDbl(Sales))
        Assert.Equal(1, Listed)
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
