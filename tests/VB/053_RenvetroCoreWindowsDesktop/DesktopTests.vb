Imports System.Reflection
Imports System.Windows.Forms
Imports Renvetro.Core.Product
Imports Renvetro.Core.Windows
Imports Renvetro.Core.Windows.Desktop
Imports Renvetro.Data
Imports Renvetro.Views
Imports Xunit

Public Class DesktopTests

    ' The desktop is built from the product's menu and toolbar lists, shows a new plan's
    ' outline and counted tasks, and an item status chosen from the navigation bar reaches the plan item.
    <Fact>
    Public Sub ItemStatusChosenOnTheDesktopReachesThePlanItem()
        ' The product's resources as the main program embeds them.
        Dim Product As New Product(Product.GetResourceGroups(Assembly.Load("Renvetro")))
        Product.SerialNumber = New Renvetro.Editions.SerialHelper(Function(Code) False, "Renvetro")
        Dim App As New Renvetro.Core.Windows.Application(Product)
        Using Desktop As New Desktop(App)
            ' The application's own document context, as its startup hands it to the desktop.
            Dim Context = CType(GetType(Renvetro.Core.Windows.Application).GetField("_DocumentContext", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(App), Renvetro.Document.DocumentContext)
            Desktop.DocumentContext = Context
            Assert.True(Context.CreateDocument(String.Empty))
            Dim Menu As MenuStrip = CType(Desktop.Controls.Find("MenuStrip", True)(0), MenuStrip)
            Assert.Equal({"FileToolStripMenuItem", "EditToolStripMenuItem", "ViewToolStripMenuItem", "InsertToolStripMenuItem", "ToolsToolStripMenuItem", "HelpToolStripMenuItem"}, Menu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Name).ToArray())
            ' The product's task list counts its Plan Setup task until the plan's title is set.
            Dim Progress As Control = Desktop.Controls.Find("TaskWizard", True)(0).Controls("ProgressBar")
            Assert.Equal("1 Tasks Remaining", Progress.Text)
            With CType(Context.CurrentDocument.ContentModel.Data.SettingGroups("PlanSettings")("Title"), SettingItemQualify)
                .IsModified = True
                .SaveInternal()
            End With
            Assert.Equal("0 Tasks Remaining", Progress.Text)
            Dim Bar As ToolStrip = CType(Desktop.Controls.Find("NavigationToolStrip", True)(0), ToolStrip)
            Dim Status As ToolStripDropDownButton = CType(Bar.Items("StatusDropDown"), ToolStripDropDownButton)

            ' A topic is shown from the outline's key; its status comes up on the navigation bar.
            CType(Desktop, INavigationObserver).NavigationHandler(App, New NavigationEventArgs("Topics/ExecutiveSummary", New Panel, "Executive Summary"))
            Assert.True(Status.Available)
            Assert.Equal("Not Started", Status.Text)
            Status.DropDownItems("CompleteToolStripMenuItem").PerformClick()
            Dim Topics As IDataItemCollection = Context.CurrentDocument.ContentModel.Data.DataGroups("Topics")
            Assert.Contains("<Status>Completed</Status>", Topics.Serialize())
            Assert.Equal("Complete", Status.Text)
            ' Not started stays as chosen: saving the item does not turn it into In progress.
            Status.DropDownItems("NotStartedToolStripMenuItem").PerformClick()
            Assert.Contains("<Status>NotStarted</Status>", Topics.Serialize())

            ' A section has no status.
            CType(Desktop, INavigationObserver).NavigationHandler(App, New NavigationEventArgs("Sections/PlanBody", New Panel, "Plan Body"))
            Assert.False(Status.Available)
        End Using
    End Sub

    ' A desktop disposed before any plan reached it is disposed with its outline, which never
    ' drew one.
    <Fact>
    Public Sub DesktopWithoutAPlanIsDisposed()
        Dim Product As New Product(Product.GetResourceGroups(Assembly.Load("Renvetro")))
        Product.SerialNumber = New Renvetro.Editions.SerialHelper(Function(Code) False, "Renvetro")
        Dim Desktop As New Desktop(New Renvetro.Core.Windows.Application(Product))
        Desktop.Dispose()
        Assert.True(Desktop.IsDisposed)
    End Sub

    ' The File menu lists each recent plan but the open one, newest first, in its numbered slots.
    <Fact>
    Public Sub FileMenuListsEveryRecentPlan()
        Dim Product As New Product(Product.GetResourceGroups(Assembly.Load("Renvetro")))
        Product.SerialNumber = New Renvetro.Editions.SerialHelper(Function(Code) False, "Renvetro")
        Dim App As New Renvetro.Core.Windows.Application(Product)
        Using Desktop As New Desktop(App)
            Desktop.DocumentContext = CType(GetType(Renvetro.Core.Windows.Application).GetField("_DocumentContext", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(App), Renvetro.Document.DocumentContext)
            Desktop.UserSettings = New UserSettings
            Desktop.UserSettings.Mru.Clear()
            For Each Name As String In {"a", "b", "c"}
                Desktop.UserSettings.Mru.AddItem("/plans/" & Name & ".bpdx")
            Next
            Dim File As ToolStripMenuItem = CType(CType(Desktop.Controls.Find("MenuStrip", True)(0), MenuStrip).Items("FileToolStripMenuItem"), ToolStripMenuItem)
            File.ShowDropDown()
            File.HideDropDown()
            Assert.Equal({"&1 c.bpdx", "&2 b.bpdx", "&3 a.bpdx"}, File.DropDownItems.OfType(Of ToolStripMenuItem).Where(Function(i) i.Name.StartsWith("Mru") AndAlso i.Available).Select(Function(i) i.Text).ToArray())
        End Using
    End Sub

End Class
