Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Document
Imports Renvetro.Document.Fenbetix
Imports Renvetro.Reports
Imports Renvetro.Tables.Definitions
Imports Xunit

''' <summary>
''' Checks the Reports dialog and the report outlines built from the product's Reports.xml. A
''' Product is built from the Renvetro assembly's resource groups and asked for the reporter, with
''' ProductParts bound as Product so that PrinterDouble receives what the dialog prints, previews
''' and exports. Plans are made directly by NewPlan from the seed files in the source tree. The last
''' test instead runs the whole program, imports an Excel table, and drives the Reports menu, the
''' preview and the export wizard with posted clicks.
''' </summary>
<Collection("Wizard windows")>
Public Class ReportsTests

    ' Stands where the product's printer (024) and exporter (046) are: keeps what it is handed.
    Private Class PrinterDouble
        Implements Renvetro.Core.Print.IPrinter, Renvetro.Core.Export.IExporter
        ''' <summary>
        ''' Each call adds its verb and the outline's titles in the form Titles produces, so one
        ''' string per action is recorded in call order.
        ''' </summary>
        Public Handed As New List(Of String)
        Public Sub Preview(ByVal Document As Renvetro.Document.IDocument, ByVal Parent As Object, Optional ByVal Outline As IOutlineNodeCollection = Nothing) Implements Renvetro.Core.Print.IPrinter.Preview
            Handed.Add("Preview " & Titles(Outline))
        End Sub
        Public Sub Print(ByVal Document As Renvetro.Document.IDocument, ByVal Parent As Object, Optional ByVal Outline As IOutlineNodeCollection = Nothing, Optional ByVal AllowSelection As Boolean = True) Implements Renvetro.Core.Print.IPrinter.Print
            Handed.Add("Print " & Titles(Outline))
        End Sub
        Public Sub Export(ByVal Document As Renvetro.Document.IDocument, ByVal Parent As Object, Optional ByVal Outline As IOutlineNodeCollection = Nothing) Implements Renvetro.Core.Export.IExporter.Export
            Handed.Add("Export " & Titles(Outline))
        End Sub
        Public Function GetPublishDocument(ByVal Document As Renvetro.Document.IDocument, Optional ByVal Outline As IOutlineNodeCollection = Nothing) As Renvetro.Publish.PublishDocument Implements Renvetro.Core.Print.IPrinter.GetPublishDocument
            Return Nothing
        End Function
    End Class

    ' Stands where the Product is in Reports.xml's bindings, with the printer and exporter above.
    Public Class ProductParts
        Public Property Printer As Renvetro.Core.Print.IPrinter
        Public Property Exporter As Renvetro.Core.Export.IExporter
        Public Property HelpSystem As Renvetro.Core.HelpSystem.IHelpSystem
    End Class

    ''' <summary>
    ''' Joins the nodes' titles with commas, following each with its children in parentheses when it
    ''' has any, recursively. Plan Body with the single child Sales Forecast gives Plan Body(Sales
    ''' Forecast).
    ''' </summary>
    Private Shared Function Titles(ByVal Nodes As IOutlineNodeCollection) As String
        Return String.Join(",", Nodes.Cast(Of IOutlineNode).Select(Function(n) n.Title & If(n.Nodes.Count > 0, "(" & Titles(n.Nodes) & ")", "")))
    End Function

    ' A new plan from the shipped seeds, created as the program creates one (DocumentContext).
    Private Shared Function NewPlan(Optional ByVal Seed As Func(Of String, String) = Nothing) As PackagedPlanDocument
        ' Climbs from the test's base folder until it reaches one that holds 007_Renvetro\src,
        ' where the shipped seed resources are.
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not Directory.Exists(Path.Combine(dir.FullName, "007_Renvetro", "src"))
            dir = dir.Parent
        End While
        Dim resources As String = Path.Combine(dir.FullName, "007_Renvetro", "src", "Resources")
        Dim plan As New PackagedPlanDocument With {.SpreadsheetExtension = "xls"}
        ' The document asks for each seed by Id. When Seed is given it rewrites only Default.xml's
        ' text, which is then served from memory; every other seed comes straight from its file.
        AddHandler plan.GetSeedDocument,
            Sub(sender As Object, e As SeedDocumentEventArgs)
                If Seed Is Nothing OrElse e.Id <> "Default.xml" Then
                    e.Stream = File.OpenRead(Path.Combine(resources, e.Id))
                Else
                    e.Stream = New MemoryStream(System.Text.Encoding.UTF8.GetBytes(Seed(File.ReadAllText(Path.Combine(resources, e.Id)))))
                End If
            End Sub
        ' The context hands back this plan whatever the extension, so CreateDocument fills this
        ' very object from the seeds.
        Dim context As New DocumentContext With {.GetDocumentPointer = Function(extension As String) plan}
        context.CreateDocument(String.Empty)
        Return plan
    End Function

    ' The Reports dialog of the product's Reports.xml lists the plan's sections and the item
    ' reports, starts on the report asked for, and hands the chosen report's outline to the
    ' printer and exporter: Monthly Tables (032) holds only the table with monthly views.
    <Fact>
    Public Sub ChosenReportOutlineIsPrintedPreviewedAndExported()
        Dim Product As New Renvetro.Core.Product.Product(Renvetro.Core.Product.Product.GetResourceGroups(Assembly.Load("Renvetro")))
        Dim Printer As New PrinterDouble
        ' The printer and the exporter are the same PrinterDouble, so Handed records printing,
        ' preview and export in one ordered list.
        Dim Reporter As Reporter = CType(Product.GetObject(Of Renvetro.Core.Reports.IReporter)("Reports.xml", Nothing, New Hashtable From {{"Product", New ProductParts With {.Printer = Printer, .Exporter = Printer}}}), Reporter)
        Dim Plan As PackagedPlanDocument = NewPlan()
        For Each Id As String In {"Sales", "Balance"}
            Dim Table As TableItem = CType(Plan.ContentModel.Data.DataGroups("Tables").Add(Id), TableItem)
            Table.Title = Id
            Table.Save()
            ' Views is True only for Sales, which is why Monthly Tables holds Sales alone.
            Plan.TableDefinitions.Add(New ClassicTableDefinition With {.ID = Id, .Views = (Id = "Sales")})
        Next

        Dim Listed As String() = Nothing
        Dim Window = Function() Application.OpenForms.Cast(Of Form).SingleOrDefault(Function(f) f.GetType().Name = "ReportsWindow")
        Dim Press = Sub(Name As String) CType(Window().Controls.Find(Name, True)(0), Button).PerformClick()
        ActivatorTests.Script(
            Function()
                If Window() Is Nothing Then Return False
                Dim List As ListView = CType(Window().Controls.Find("ListView1", True)(0), ListView)
                ' Each entry is the group header, a slash, the item text, and * when selected;
                ' Go's MonthlyTables argument should leave Monthly Tables selected.
                Listed = List.Items.Cast(Of ListViewItem).Select(Function(i) i.Group.Header & "/" & i.Text & If(i.Selected, "*", "")).ToArray()
                ' Printed while Monthly Tables is still selected, giving Print Monthly
                ' Tables(Sales). Selecting item 0, Introduction, then makes Preview and Export
                ' hand over Introduction(Executive Summary).
                Press("ButtonPrint")
                List.Items(0).Selected = True
                Press("ButtonPreview")
                Press("ButtonExport")
                Press("ButtonClose")
                Return True
            End Function)
        ' Shows the dialog starting on MonthlyTables; the scripted step above drives it until
        ' ButtonClose.
        Reporter.Go(Plan, Nothing, "MonthlyTables")

        Assert.Equal({"Outline Reports/Introduction", "Outline Reports/Plan Body", "Outline Reports/Appendix",
                      "Item Reports/All Tables", "Item Reports/Charts", "Item Reports/Monthly Tables*"}, Listed)
        Assert.Equal({"Print Monthly Tables(Sales)", "Preview Introduction(Executive Summary)", "Export Introduction(Executive Summary)"}, Printer.Handed)
    End Sub

    ' All Tables keeps only the sections that hold tables, without numbers, and puts the
    ' tables the outline leaves out into one appendix section named after the report.
    <Fact>
    Public Sub AllItemsReportKeepsSectionsWithItemsAndAppendsTheRest()
        Dim Product As New Renvetro.Core.Product.Product(Renvetro.Core.Product.Product.GetResourceGroups(Assembly.Load("Renvetro")))
        Dim Reporter As Reporter = CType(Product.GetObject(Of Renvetro.Core.Reports.IReporter)("Reports.xml", Nothing, New Hashtable From {{"Product", New ProductParts}}), Reporter)
        ' The seed's Tables gain a Balance table that no outline section holds, so it must land in
        ' the report's appendix section.
        Dim Plan As PackagedPlanDocument = NewPlan(Function(Xml) Xml.Replace("</Tables>", "<TableItem ID=""Balance""><Title>Balance</Title></TableItem></Tables>"))
        Plan.DataItemInfo = Product.DataItemInfo

        ' ReportGroups(1) is Item Reports, the second group the dialog lists, and it holds one
        ' AllItemsReport.
        Dim Report As AllItemsReport = Reporter.ReportGroups(1).OfType(Of AllItemsReport).Single()
        Dim Outline As IOutlineNodeCollection = Report.GetOutline(Plan)

        ' Sales Forecast stays under Plan Body, while Introduction and Appendix drop out because
        ' they hold no tables. Balance goes to a new section titled All Tables.
        Assert.Equal("Plan Body(Sales Forecast),All Tables(Balance)", Titles(Outline))
        Assert.False(CType(Outline(0).GetDataItem(), Renvetro.Data.Sections.SectionItem).Numbering.Visible)
        Assert.Equal("All Tables", CType(Outline(1).GetDataItem(), Renvetro.Data.Sections.SectionItem).Header.TextCenter)
        ' The plan's own Appendix section keeps its title, so the report's appendix is a separate
        ' section.
        Assert.Equal("Appendix", CType(Plan.ContentModel.Data.DataGroups("Sections")("Appendix"), PlanItem).Title)
    End Sub

    ' From the program's start: Reports from the Desktop's menu on a new plan with a table
    ' imported from Excel previews the All Tables report (the seed table and the imported one,
    ' not the topics) and hands it to the export wizard.
    <Fact>
    Public Sub ReportsMenuPreviewsAndExportsAReport()
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Desktop = Function() StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        Dim Window = Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "ReportsWindow" AndAlso Not f.InvokeRequired)
        ' Posts a click on the named button. BeginInvoke's result is never Nothing, so Press
        ' always yields True and can end a step.
        Dim Press = Function(Form As Form, Name As String) Form.BeginInvoke(New MethodInvoker(AddressOf CType(Form.Controls.Find(Name, True)(0), Button).PerformClick)) IsNot Nothing
        Dim Previewed As String = Nothing, Exporting As String = Nothing
        ' The Excel import steps from ImportWizardTests run first and add the imported table; the
        ' Reports steps follow.
        Dim Steps = ImportWizardTests.ImportSteps("Excel", ImportWizardTests.Workbook()).Concat({
            Function()
                If Desktop() Is Nothing Then Return False
                ' The menu text is compared here with its ampersand still in place, unlike in
                ' MenuItem.
                Dim Item = StartupTests.AllControls(Of ToolStrip)(Desktop()).SelectMany(Function(m) m.Items.OfType(Of ToolStripMenuItem)).SelectMany(Function(i) i.DropDownItems.OfType(Of ToolStripMenuItem)).First(Function(i) i.Text = "&Reports")
                Desktop().BeginInvoke(New MethodInvoker(AddressOf Item.PerformClick))
                Return True
            End Function,
            Function()
                If Window() Is Nothing Then Return False
                CType(Window().Controls.Find("ListView1", True)(0), ListView).Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "All Tables").Selected = True
                Return Press(Window(), "ButtonPreview")
            End Function,
            Function()
                Dim Preview = StartupTests.OpenForm(Of Renvetro.Publish.Component1.C1PreviewDialog)()
                ' Also waits for the preview's print document, which is exported to RTF and read
                ' as ASCII text so the tables' titles can be searched for.
                If Preview Is Nothing OrElse Preview.C1PrintDocument Is Nothing Then Return False
                Using Rtf As New MemoryStream
                    Dim Exporter As New C1.C1Preview.Export.RtfExporter With {.Document = Preview.C1PrintDocument}
                    Exporter.Export(Rtf)
                    Previewed = System.Text.Encoding.ASCII.GetString(Rtf.ToArray())
                End Using
                Preview.Close()
                Return Press(Window(), "ButtonExport")
            End Function,
            Function()
                Dim Wizard = StartupTests.OpenForm(Of Renvetro.Wizard.WizardForm)()
                If Wizard Is Nothing Then Return False
                Exporting = Wizard.Text
                Return ActivatorTests.Click(Wizard, "Close")
            End Function,
            Function() StartupTests.OpenForm(Of Renvetro.Wizard.WizardForm)() Is Nothing AndAlso Press(Window(), "ButtonClose"),
            Function() Window() Is Nothing AndAlso StartupTests.Closes(), AddressOf StartupTests.AnswersNo})
        ' StartsAPlan comes first so the import runs on a new plan.
        StartupTests.RunProgram({}, New Func(Of Boolean)() {AddressOf StartupTests.StartsAPlan}.Concat(Steps).ToArray())

        Assert.Contains("Sales Forecast", Previewed)
        Assert.Contains("Wages", Previewed)
        ' The topics are not tables, so Executive Summary must not appear in the preview.
        Assert.DoesNotContain("Executive Summary", Previewed)
        Assert.Equal("Export", Exporting)
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
