Imports System.IO
Imports System.Windows.Forms
Imports NPOI.HSSF.UserModel
Imports SS = NPOI.SS.UserModel
Imports Renvetro.Core.Windows.Desktop.Fenbetix
Imports Xunit

<Collection("Wizard windows")>
Public Class FenbetixDesktopTests

    ''' <summary>
    ''' Find searches all descendants of Parent, OfType keeps the matches of type T, and First
    ''' throws if there are none.
    ''' </summary>
    Private Shared Function Named(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return Parent.Controls.Find(Name, True).OfType(Of T).First()
    End Function

    ' A topic's instructions are edited as text, and its examples are stepped through, each
    ' pasted as shown, with the sample link only for an example that names a sample.
    <Fact>
    Public Sub InstructionsAreEditedAndExamplesSteppedAndPasted()
        Using form As New Form, view As New InstructionView
            form.Controls.Add(view)
            ' The form is shown so the view is driven inside a visible window, and Using disposes
            ' of both afterwards.
            form.Show()
            view.ReadonlyInstructions = False
            ' The text is given with a bare line feed, and it reads back with CR LF, so the view
            ' normalizes line breaks.
            view.InstructionsContent = New Renvetro.HtmlContent.HtmlContent("Say who" & vbLf & "and why")
            Assert.Equal("Say who" & vbCrLf & "and why", view.InstructionsContent.Html)

            Dim pasted As String = Nothing
            ' The handler keeps the last pasted content, so each paste can be checked on its own.
            AddHandler view.PasteExample, Sub(sender, e) pasted = e.ExampleContent
            ' The first example names a sample, with its key and title, and the second does not,
            ' so both link states are shown.
            view.ExamplesContent = New Examples From {
                New Example With {.SampleKey = "bakery", .SampleTitle = "Bakery", .Content = New Renvetro.HtmlContent.HtmlContent("<p>One</p>")},
                New Example With {.Content = New Renvetro.HtmlContent.HtmlContent("<p>Two</p>")}}
            Dim bar As ToolStrip = Named(Of ToolStrip)(view, "ToolStrip1")
            ' Previous is disabled while the first example is showing.
            Assert.False(bar.Items("ToolStripButtonPrevious").Enabled)
            ' The link text is the example's SampleTitle followed by " sample", giving "Bakery
            ' sample" here.
            Assert.Equal("Bakery sample", Named(Of LinkLabel)(view, "SampleLink").Text)
            bar.Items("ToolStripButtonPaste").PerformClick()
            Assert.Equal("<p>One</p>", pasted)

            ' Next moves to the second and last example, so Next becomes disabled, and SamplePanel
            ' hides because that example has no sample.
            bar.Items("ToolStripButtonNext").PerformClick()
            Assert.False(bar.Items("ToolStripButtonNext").Enabled)
            Assert.False(Named(Of Control)(view, "SamplePanel").Visible)
            bar.Items("ToolStripButtonPaste").PerformClick()
            Assert.Equal("<p>Two</p>", pasted)

            ' With an empty example list, the view no longer allows examples.
            view.ExamplesContent = New Examples
            Assert.False(view.AllowExamples)
        End Using
    End Sub

    ''' <summary>
    ''' The plan has one topic with HTML text, an empty tables group, the title "Bakery Plan" and
    ''' template settings whose topic and table choices are both True. The title is what the
    ''' template window should offer.
    ''' </summary>
    Private Const Plan As String =
        "<FenbeTix Ver=""10.0.0""><DataGroups>" &
        "<Topics ID=""Topics""><TopicItem ID=""Market""><Title>Market</Title><Text>&lt;P&gt;Ours&lt;/P&gt;</Text></TopicItem></Topics>" &
        "<Tables ID=""Tables""/></DataGroups><SettingGroups>" &
        "<PlanSettings ID=""PlanSettings""><Setting ID=""Title""><Value Type=""System.String"">Bakery Plan</Value></Setting></PlanSettings>" &
        "<PlanInfo ID=""PlanInfo""><Setting ID=""TemplateTitle""><Value Type=""System.String""></Value></Setting>" &
        "<Setting ID=""TemplateDescription""><Value Type=""System.String""></Value></Setting>" &
        "<Setting ID=""TemplateIncludeTables""><Value Type=""System.Boolean"">True</Value></Setting>" &
        "<Setting ID=""TemplateIncludeTopics""><Value Type=""System.Boolean"">True</Value></Setting></PlanInfo>" &
        "</SettingGroups></FenbeTix>"

    ' Save as Template offers the plan's title; left without topic text, the plan's topics
    ' are emptied and the choices are kept in the plan for next time.
    <Fact>
    Public Sub SaveAsTemplateWithoutTopicTextEmptiesTopicsAndKeepsTheChoices()
        ' GetTempFileName creates an empty file, and WriteAllText then replaces its contents with
        ' the plan.
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllText(file, Plan)
        Dim model As New Renvetro.Data.Fenbetix.FenbeTixModel
        model.OpenDocument(file)
        Dim document As New Renvetro.Document.Fenbetix.PlanDocument With {.ContentModel = model}
        ' SingleOrDefault returns Nothing while no template window is open and throws if more than
        ' one is open.
        Dim window As Func(Of Form) = Function() Application.OpenForms.OfType(Of FormSaveAsTemplate).SingleOrDefault
        Dim offered As String = Nothing
        ' The scripted step returns False until the template window is up. It then reads the
        ' offered title, clears the topic text box and posts OK, so Go can return.
        Using ActivatorTests.Script(
            Function()
                If window() Is Nothing Then Return False
                offered = Named(Of TextBox)(window(), "TextBoxTitle").Text
                Named(Of CheckBox)(window(), "CheckBoxTopicText").Checked = False
                Dim ok As Button = Named(Of Button)(window(), "ButtonOk")
                window().BeginInvoke(New MethodInvoker(AddressOf ok.PerformClick))
                Return True
            End Function)
            Using creator As New FormSaveAsTemplate
                Assert.True(creator.Go(document, Nothing))
            End Using
        End Using
        Assert.Equal("Bakery Plan", offered)
        ' The topic text is emptied to String.Empty rather than dropped, so the Market item still
        ' exists.
        Assert.Equal(String.Empty, CType(model.Data.DataGroups("Topics")("Market"), Renvetro.Data.Fenbetix.TopicItem).Text)
        With model.Data.SettingGroups("PlanInfo")
            ' TemplateTitle was empty in the plan and now holds the accepted title. The topic
            ' choice is saved as False, and the table choice is still True.
            Assert.Equal("Bakery Plan", .Item("TemplateTitle").Value)
            Assert.False(CBool(.Item("TemplateIncludeTopics").Value))
            Assert.True(CBool(.Item("TemplateIncludeTables").Value))
        End With
    End Sub

    ''' <summary>
    ''' Writes values into cells 0 onward of row r. Doubles become numeric cells, and anything else
    ''' is written through CStr as text. For example, Put(data, 1, "Widgets", 10.0, 20.0) gives A2
    ''' "Widgets", B2 10 and C2 20.
    ''' </summary>
    Private Shared Sub Put(ByVal sheet As SS.ISheet, ByVal r As Integer, ByVal ParamArray values() As Object)
        Dim row As SS.IRow = sheet.CreateRow(r)
        For i As Integer = 0 To values.Length - 1
            If TypeOf values(i) Is Double Then row.CreateCell(i).SetCellValue(CDbl(values(i))) Else row.CreateCell(i).SetCellValue(CStr(values(i)))
        Next
    End Sub

    ''' <summary>
    ''' Walks up from the test's base directory, one parent at a time, until it finds one that
    ''' contains 007_Renvetro\src, and returns the Resources folder below it.
    ''' </summary>
    Friend Shared Function ResourcesFolder() As String
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not Directory.Exists(Path.Combine(dir.FullName, "007_Renvetro", "src"))
            dir = dir.Parent
        End While
        Return Path.Combine(dir.FullName, "007_Renvetro", "src", "Resources")
    End Function

    ''' <summary>
    ''' A new plan from the shipped seeds, its workbook holding a sales and a costs table and a
    ''' chart of each on its "Chart Definitions" sheet.
    ''' </summary>
    Private Shared Function PlanWithCharts() As Renvetro.Document.Fenbetix.PackagedPlanDocument
        ' The workbook starts from the shipped Default.xls. The stream is closed once HSSFWorkbook
        ' has read it.
        Dim book As HSSFWorkbook
        Using seed As FileStream = IO.File.OpenRead(Path.Combine(ResourcesFolder(), "Default.xls"))
            book = New HSSFWorkbook(seed)
        End Using
        ' Rows 0 and 1 hold the sales header and the Widgets row, and rows 2 and 3 hold the costs
        ' header and the Rent row.
        Dim data As SS.ISheet = book.CreateSheet("Figures")
        Put(data, 0, "Sales", "Jan", "Feb")
        Put(data, 1, "Widgets", 10.0, 20.0)
        Put(data, 2, "Costs", "Jan", "Feb")
        Put(data, 3, "Rent", 5.0, 5.0)
        ' db_monthsales names A1:C2 and db_costs names A3:C4, so each named range is a header row
        ' plus one data row.
        For Each range As String() In {New String() {"db_monthsales", "Figures!$A$1:$C$2"}, New String() {"db_costs", "Figures!$A$3:$C$4"}}
            Dim name As SS.IName = book.CreateName()
            name.NameName = range(0)
            name.RefersToFormula = range(1)
        Next
        Dim charts As SS.ISheet = book.GetSheet("Chart Definitions")
        ' Chart rows start at 1 on the seed's Chart Definitions sheet. Column A is the title, C
        ' the chart id, E the range name and F the chart format XML.
        Put(charts, 1, "Sales by Month", "", "sales", "", "db_monthsales", "<chartformat><type>clusterbar</type><yformat>#,##0</yformat></chartformat>")
        Put(charts, 2, "Costs by Month", "", "costs", "", "db_costs", "<chartformat><type>line</type><yformat>#,##0</yformat></chartformat>")
        ' A unique temp name keeps each run's workbook apart.
        Dim workbook As String = Path.Combine(Path.GetTempPath(), "Dashboard-" & Guid.NewGuid().ToString("N") & ".xls")
        Using file As FileStream = IO.File.Create(workbook)
            book.Write(file)
        End Using
        Dim plan As New Renvetro.Document.Fenbetix.PackagedPlanDocument With {.SpreadsheetExtension = "xls"}
        ' Any seed id that ends in .xls is served the workbook built above, and every other id is
        ' opened from the resources folder under that id.
        AddHandler plan.GetSeedDocument, Sub(sender As Object, e As Renvetro.Document.SeedDocumentEventArgs) e.Stream = IO.File.OpenRead(If(e.Id.EndsWith(".xls"), workbook, Path.Combine(ResourcesFolder(), e.Id)))
        plan.StartNew(String.Empty)
        Return plan
    End Function

    ' The dashboard, run as its feature, shows its main page with each chart drawn from the
    ' plan's workbook under the plan's chart definition, in the panel of its number.
    <Fact>
    Public Sub DashboardShowsItsMainChartsFromThePlansWorkbook()
        Dim plan As Renvetro.Document.Fenbetix.PackagedPlanDocument = PlanWithCharts()
        ' Chart3Id reuses "sales", so a chart definition may feed more than one panel.
        Dim main As New Dashboard_Main With {.Title = "Overview", .Chart1Id = "sales", .Chart2Id = "costs", .Chart3Id = "sales"}
        Dim feature As New Dashboard With {.Enabled = True, .DashboardComponents = New DashboardComponents From {{"Main", main}}}
        Dim closed As Boolean = False
        ' Shutdown is recorded so the test can check that closing the window ends the feature.
        AddHandler feature.Shutdown, Sub() closed = True
        feature.Go(plan, Nothing)
        ' Single throws unless exactly one dashboard window was opened by Go.
        Dim window As Form = Application.OpenForms.OfType(Of DashboardWindow).Single()
        Try
            Assert.Equal("Overview", Named(Of Control)(window, "LabelTitle").Text)
            Dim first As Renvetro.Charts.CFX.Windows.Forms.ChartEditor = Named(Of Renvetro.Charts.CFX.Windows.Forms.ChartEditor)(main, "Chart1")
            Assert.Equal("Sales by Month", first.Title)
            ' Row 1 of db_monthsales (A1:C2) is the Widgets row, and its cell 0 holds the label.
            Assert.Equal("Widgets", first.RangeDataSource.Rows(1).Cells(0).Value)
            Assert.Equal("Costs by Month", Named(Of Renvetro.Charts.CFX.Windows.Forms.ChartEditor)(main, "Chart2").Title)
        Finally
            ' The window is closed in Finally, so it does not stay open when an assertion fails.
            window.Close()
        End Try
        Assert.True(closed)
        plan.Close()
    End Sub

    ' A dashboard page that asks to go to another place of the plan.
    Private Class NavigatingPage
        Inherits UserControl
        Implements IDashboardComponent, Renvetro.Views.INavigator
        ''' <summary>
        ''' Init does nothing, and NavigateInDashboard is never raised. The page only raises
        ''' Navigate through NavigateTo.
        ''' </summary>
        Public Sub Init(ByVal Document As Renvetro.Document.IDocument) Implements IDashboardComponent.Init
        End Sub
        Public ReadOnly Property Title As String Implements IDashboardComponent.Title
            Get
                Return "Page"
            End Get
        End Property
        Public ReadOnly Property Description As String Implements IDashboardComponent.Description
            Get
                Return String.Empty
            End Get
        End Property
        Public Event NavigateInDashboard(ByVal sender As Object, ByVal e As NavigateInDashboardEventArgs) Implements IDashboardComponent.NavigateInDashboard
        Public Event Navigate As Renvetro.Views.NavigateDelegate Implements Renvetro.Views.INavigator.Navigate
        Public Sub NavigateTo(ByVal Key As String)
            RaiseEvent Navigate(Me, New Renvetro.Views.NavigationEventArgs(Key))
        End Sub
    End Class

    ' A listener that joins the dashboard window after its pages are set hears where the shown
    ' page navigates.
    <Fact>
    Public Sub DashboardWindowPassesNavigationToAListenerThatJoinsLater()
        Dim page As New NavigatingPage
        Dim heard As String = Nothing
        Using window As New DashboardWindow
            ' The pages are set before the handler is added, which is the order this test is
            ' about.
            window.DashboardComponents = New DashboardComponents From {{"Main", page}}
            AddHandler window.Navigate, Sub(sender, e) heard = e.Key
            page.NavigateTo("Tables/SalesForecast")
        End Using
        Assert.Equal("Tables/SalesForecast", heard)
    End Sub

    ''' <summary>
    ''' Payroll is ready when PayPeriod equals Monthly. PayPeriod is qualified by HasEmployees being
    ''' 1, wizard mode starts on and Reviewed starts off.
    ''' </summary>
    Private Const TablePlan As String =
        "<FenbeTix Ver=""10.0.0""><DataGroups><Tables ID=""Tables""><TableItem ID=""Payroll""><Title>Payroll</Title>" &
        "<IsReady><CompareValue FactID=""PlanSettings/PayPeriod"" Value=""Monthly""/></IsReady></TableItem></Tables></DataGroups>" &
        "<SettingGroups><PlanSettings ID=""PlanSettings"">" &
        "<Setting ID=""HasEmployees""><Value Type=""System.Boolean"">true</Value></Setting>" &
        "<Setting ID=""PayPeriod""><Value Type=""System.String"">Monthly</Value>" &
        "<Qualifiers><CompareValue FactID=""PlanSettings/HasEmployees"" Value=""1""/></Qualifiers></Setting>" &
        "<Setting ID=""PayrollWizard""><Value Type=""System.Boolean"">true</Value></Setting>" &
        "<Setting ID=""Reviewed""><Value Type=""System.Boolean"">false</Value></Setting>" &
        "</PlanSettings><TableSettings ID=""TableSettings""/><PlanInfo ID=""PlanInfo""/></SettingGroups></FenbeTix>"

    ' The table wizard walks intro, the table's settings (its ready-check setting qualifies),
    ' the guided steps while wizard mode is on or else the spreadsheet, the review while a review
    ' is offered, and the preview; each step's page is named after the table.
    <Fact>
    Public Sub TableWizardStepsFollowWizardModeAndReviews()
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllText(file, TablePlan)
        Dim model As New Renvetro.Data.Fenbetix.FenbeTixModel
        model.OpenDocument(file)
        ' The expert model is built before the factory is called, because the factory takes it.
        model.InitializeExpertModel()
        Dim table As Renvetro.Data.Fenbetix.TableItem = CType(model.Data.DataGroups("Tables")("Payroll"), Renvetro.Data.Fenbetix.TableItem)
        Dim setting As Func(Of String, Renvetro.Data.SettingItemQualify) =
            Function(id) CType(model.Data.SettingGroups("PlanSettings")(id), Renvetro.Data.SettingItemQualify)
        Dim wizardMode As Renvetro.Data.SettingItemQualify = setting("PayrollWizard")
        ' The wizard-mode and review settings get refresh handlers before the wizard is built. The
        ' test later changes them with Value and Save and expects the steps' Enabled to follow.
        wizardMode.AddHandlerForRefresh()
        Dim reviewed As Renvetro.Data.SettingItemQualify = setting("Reviewed")
        reviewed.AddHandlerForRefresh()
        ' The review is enabled by the Reviewed setting.
        Dim review As New Renvetro.Review.Review With {.EnabledCondition = reviewed}

        Dim steps As DataItemWizard = CType(TableWizardFactory.Create(table, New Renvetro.Wizard.WizardSteps, model.ExpertModel, wizardMode, {review}), DataItemWizard)
        ' Both the guided Wizard step and the Spreadsheet step are listed, and only one of them is
        ' enabled at a time.
        Assert.Equal({"Introduction", "Table Settings", "Wizard", "Spreadsheet", "Review", "Preview"}, steps.Select(Function(s) s.Title).ToArray())
        ' Each view name is the table's ID plus "Views:" and the step's name, for example
        ' "PayrollViews:Intro".
        Assert.Equal({"PayrollViews:Intro", "PayrollViews:Spreadsheet", "PayrollViews:Review", "PayrollViews:Preview"},
                     {steps.IntroStep, steps.WYSIWYGStep, steps.ReviewStep, steps.PreviewStep}.Select(Function(s) CStr(s.View)).ToArray())
        ' With wizard mode True and Reviewed False, only the guided step is on; the spreadsheet
        ' and the review are off.
        Assert.True(steps.WizardModeStep.Enabled)
        Assert.False(steps.WYSIWYGStep.Enabled)
        Assert.False(steps.ReviewStep.Enabled)

        ' Each change is saved, and after saving, the enabled states swap: the spreadsheet and the
        ' review come on, and the guided step goes off.
        wizardMode.Value = False
        wizardMode.Save()
        reviewed.Value = True
        reviewed.Save()
        Assert.False(steps.WizardModeStep.Enabled)
        Assert.True(steps.WYSIWYGStep.Enabled)
        Assert.True(steps.ReviewStep.Enabled)
    End Sub

End Class
