Imports System.IO
Imports System.Windows.Forms
Imports Renvetro.Data
Imports Renvetro.Import
Imports Renvetro.Wizard
Imports Xunit

''' <summary>
''' xUnit runs the tests of one collection one after another, so the tests here that open wizard
''' windows and search Application.OpenForms never overlap.
''' </summary>
<Collection("Wizard windows")>
Public Class ImportWizardTests

    ''' <summary>
    ''' Plan template for String.Format: {0} adds topic items to the Topics group after Market, and
    ''' {1} adds relation nodes under Sections/PlanBody after Topics/Market. Formatting with two
    ''' empty strings gives a plan whose only topic is Market.
    ''' </summary>
    Private Const Plan As String = _
        "<FenbeTix Ver=""10.0.0""><DataGroups><Sections ID=""Sections""><SectionItem ID=""PlanBody""><Title>Plan Body</Title></SectionItem></Sections>" & _
        "<Topics ID=""Topics""><TopicItem ID=""Market""><Title>Market</Title></TopicItem>{0}</Topics></DataGroups>" & _
        "<SettingGroups><PlanSettings ID=""PlanSettings""><Setting ID=""DocumentType""><Value Type=""System.String"">Main</Value></Setting></PlanSettings>" & _
        "<TableSettings ID=""TableSettings""/><PlanInfo ID=""PlanInfo""/></SettingGroups>" & _
        "<RelationshipGroups><Relationships ID=""Main""><RelationNode ID=""Sections/PlanBody""><RelationNode ID=""Topics/Market""/>{1}</RelationNode></Relationships></RelationshipGroups></FenbeTix>"

    Private Shared Function NewType(ByVal Id As String) As Renvetro.Document.DataType
        ' The first = in CanBecomeUserAdded assigns and the second compares, so only the "Topics"
        ' type can become user added; NewType("Sections") gives False. Each type is named by its
        ' Id and gets a blank 16×16 image.
        Return New Renvetro.Document.DataType With {.Id = Id, .Name = Id, .SmallImage = New Drawing.Bitmap(16, 16), .CanBecomeUserAdded = Id = "Topics"}
    End Function

    ' The import wizard, keyed "Document" with a plan file as the program starts it, lists
    ' that plan's items; the one checked is added to the current plan as a new user item, in the
    ' outline under the section that holds it in the other plan.
    <Fact>
    Public Sub CheckedItemOfAnotherPlanIsAddedToTheCurrentPlan()
        Dim source As String = Path.GetTempFileName()
        ' The source plan also holds Pricing, related under PlanBody after Market; its Text is
        ' XML-escaped and reads back as <P>Ours</P>.
        File.WriteAllText(source, String.Format(Plan, "<TopicItem ID=""Pricing""><Title>Pricing</Title><Text>&lt;P&gt;Ours&lt;/P&gt;</Text></TopicItem>", "<RelationNode ID=""Topics/Pricing""/>"))
        Dim target As String = Path.GetTempFileName()
        ' The target plan has only Market, so any Pricing found in it afterwards came from the
        ' import.
        File.WriteAllText(target, String.Format(Plan, "", ""))
        Dim model As New Renvetro.Data.Fenbetix.FenbeTixModel
        model.OpenDocument(target)
        ' The current document wraps the model opened from the target file, so whatever the import
        ' adds is read back through model.Data.
        Dim current As New Renvetro.Document.Fenbetix.PlanDocument With {.ContentModel = model, .DataItemInfo = New Renvetro.Document.DataItemInfo}
        current.DataItemInfo.DataTypes = New Renvetro.Document.DataTypes From {NewType("Sections"), NewType("Topics")}

        ' The importer holds a single ImportDocument option, and Go selects it by the key
        ' "Document".
        Dim importer As New Importer From {New ImportDocument}
        importer.TargetDocument = current
        ' The window is looked up again on each call, since it opens and closes during the script.
        ' Nothing means no wizard is open; InvokeRequired False keeps only a form made on this
        ' thread, and SingleOrDefault throws if two such forms are open.
        Dim window As Func(Of Form) = Function() Application.OpenForms.OfType(Of WizardForm).SingleOrDefault(Function(f) Not f.InvokeRequired)
        Using ActivatorTests.Script(
                  Function()
                      ' Each script step returns False while its page is not up yet, and True once
                      ' it has acted.
                      Dim selector As Renvetro.Outline.NodeSelector = If(window() Is Nothing, Nothing, ActivatorTests.Find(Of Renvetro.Outline.NodeSelector)(window()))
                      If selector Is Nothing Then Return False
                      ' AllItems is turned off before a single node is checked.
                      selector.AllItems = False
                      ' Node 0 is Sections/PlanBody. Its children follow the relation order of the
                      ' template, Market at index 0 and Pricing at index 1, so this checks
                      ' Pricing.
                      selector.SimpleOutline.Nodes(0).Nodes(1).Checked = True
                      Return ActivatorTests.Click(window(), "Next >")
                  End Function,
                  Function() ActivatorTests.Find(Of Renvetro.Wizard.Views.FinishImport)(window()) IsNot Nothing AndAlso ActivatorTests.Click(window(), "Finish"),
                  Function() window() Is Nothing OrElse ActivatorTests.Click(window(), "Close")) ' a failed finish leaves it open
            ' Go returns the long ID of the item it added, here the group and item ID joined as
            ' "Topics/Pricing".
            Assert.Equal("Topics/Pricing", importer.Go(Nothing, "Document", source))
        End Using
        ' The item is read from the target's own model, which proves it was written into the
        ' current plan and not into the source.
        Dim added As Fenbetix.TopicItem = CType(model.Data.DataGroups("Topics")("Pricing"), Fenbetix.TopicItem)
        Assert.Equal("<P>Ours</P>", added.Text)
        Assert.True(added.IsUserAdded)
        ' The relation in Main puts the added topic under the same section it had in the source
        ' plan.
        Assert.Equal("Sections/PlanBody", model.Data.RelationshipGroups("Main").SelectSingleNodeByLongID("Topics/Pricing").ParentNode.LongID)
        File.Delete(source)
        File.Delete(target)
    End Sub

    ' A workbook of one sheet, Budget, with a row of label and two yearly figures.
    Friend Shared Function Workbook() As String
        ' A GUID in "N" format gives 32 hex digits with no hyphens, so the name is unique. HSSF
        ' writes the binary workbook format that matches the .xls extension.
        Dim Book As New NPOI.HSSF.UserModel.HSSFWorkbook, Name As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xls")
        Dim Row = Book.CreateSheet("Budget").CreateRow(0)
        ' Row 0 of the sheet holds A1 "Wages", B1 5000 and C1 5500.
        Row.CreateCell(0).SetCellValue("Wages") : Row.CreateCell(1).SetCellValue(5000) : Row.CreateCell(2).SetCellValue(5500)
        ' The Using block closes the stream, so the file is complete before its name is returned.
        Using Stream As FileStream = File.Create(Name)
            Book.Write(Stream)
        End Using
        Return Name
    End Function

    ' The desktop's File > Import: the option keyed Key and the file Name, then Next up to Finish.
    Friend Shared Function ImportSteps(ByVal Key As String, ByVal Name As String) As Func(Of Boolean)()
        ' Both lambdas query the open forms again on each call, because the desktop and the wizard
        ' appear only after the program starts.
        Dim Desktop = Function() StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        Dim Window = Function() StartupTests.OpenForm(Of WizardForm)()
        ' The three steps run in order: open File > Import, pick the option by Key, then fill in
        ' the file and go on to Finish.
        Return {Function()
                    If Desktop() Is Nothing Then Return False
                    ' The menu item is found as the first drop-down item, under any top-level item
                    ' of the first MenuStrip, whose text is "&Import..." (the & marks the access
                    ' key). The click is posted with BeginInvoke, so it runs from the desktop's
                    ' message loop after this step has returned True.
                    Desktop().BeginInvoke(New MethodInvoker(AddressOf StartupTests.AllControls(Of MenuStrip)(Desktop()).First().Items.OfType(Of ToolStripMenuItem).SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripMenuItem)).First(Function(i) i.Text = "&Import...").PerformClick))
                    Return True
                End Function,
                Function()
                    ' The step waits until the wizard shows its option chooser.
                    If Window() Is Nothing OrElse ActivatorTests.Find(Of Renvetro.Views.Common.ListboxChooser)(Window()) Is Nothing Then Return False
                    ActivatorTests.Find(Of Renvetro.Views.Common.ListboxChooser)(Window()).SelectedKey = Key
                    Return ActivatorTests.Click(Window(), "Next >")
                End Function,
                Function()
                    ' The step finishes only once the wizard has closed; until then it returns
                    ' False and is called again.
                    If Window() Is Nothing Then Return True
                    ' Only on the file page is the first TextBox in the wizard given the file
                    ' name.
                    If ActivatorTests.Find(Of Renvetro.Wizard.Views.SelectFile)(Window()) IsNot Nothing Then ActivatorTests.Find(Of TextBox)(Window()).Text = Name
                    ' The step clicks Next until the FinishImport view appears, then clicks
                    ' Finish.
                    ActivatorTests.Click(Window(), If(ActivatorTests.Find(Of Renvetro.Wizard.Views.FinishImport)(Window()) Is Nothing, "Next >", "Finish"))
                    Return False
                End Function}
    End Function

    ' A sheet imported from Excel is listed at once in All Items and the document
    ' outline, and the jump to it shows its page under its title.
    <Fact>
    Public Sub ImportedTableIsListedAtOnceAndShown()
        ' Passing False makes DeleteSubKeyTree do nothing when the key is absent. The activation
        ' key is cleared before and after the run, so each run starts from the same state.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Desktop = Function() StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        Dim Listed, Outlined As Boolean, Shown As String = Nothing
        ' The steps run in this order: start a plan, the three Excel import steps on a new
        ' workbook, then one step that records what is shown.
        StartupTests.RunProgram({}, New Func(Of Boolean)() {AddressOf StartupTests.StartsAPlan}.Concat(ImportSteps("Excel", Workbook())).Concat({
            Function()
                ' The sheet's name becomes the item's title. Single throws unless exactly one item
                ' in Tables is titled "Budget".
                Dim Item = CType(Desktop().DocumentContext.CurrentDocument, Renvetro.Document.Fenbetix.IPlanDocument).ContentModel.Data.DataGroups("Tables").Cast(Of PlanItem).Single(Function(i) i.Title = "Budget")
                ' Outline nodes are keyed by group and ID joined with "/", for example "Tables/"
                ' followed by the item's ID.
                Listed = StartupTests.AllControls(Of Renvetro.Outline.AllItemsAllTypes)(Desktop()).First().GetNodeById("Tables/" & Item.ID) IsNot Nothing
                Outlined = StartupTests.AllControls(Of Renvetro.Outline.DocumentOutline)(Desktop()).First().GetNodeById("Tables/" & Item.ID) IsNot Nothing
                ' Joins the title of the current editor page's item with the text of LabelTitle,
                ' so "Budget|Budget" means both show the sheet.
                Shown = CType(CType(Desktop().CurrentView, Renvetro.Core.Editor.EditorPage).DataItem, PlanItem).Title & "|" & Desktop().Controls.Find("LabelTitle", True)(0).Text
                ' ExitThread ends this thread's message loop, so the run stops once the values are
                ' captured.
                Application.ExitThread()
                Return True
            End Function}).ToArray())

        Assert.True(Listed)
        Assert.True(Outlined)
        Assert.Equal("Budget|Budget", Shown)
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' From the program's start: File > Import's add-in option reads the chosen add-in file
    ' through the product (an AddIn with the document's actions) and applies it to the current
    ' plan on Finish; a file that holds no planning data, chosen after going back from a good one,
    ' keeps the user on the file page with the product's message.
    <Fact>
    Public Sub FileImportRunsAnAddinAndRefusesOtherFiles()
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Addin As String = Path.GetTempFileName(), NotAddin As String = Path.GetTempFileName()
        ' The add-in declares family "Plan" and version "11" in its supported lists. It holds two
        ' actions: retitle Topics/ExecutiveSummary, and merge a new Milestones topic into the
        ' Topics group.
        File.WriteAllText(Addin, "<AddIn FamilyId=""Plan"" Version=""11""><AddIn.ResourceFactory><Product /></AddIn.ResourceFactory>" &
            "<AddIn.SupportedFamilyIds><ListOf Type=""System.String"">Plan</ListOf></AddIn.SupportedFamilyIds><AddIn.SupportedVersions><ListOf Type=""System.String"">11</ListOf></AddIn.SupportedVersions>" &
            "<DocumentActions><UpdateTitle ItemKey=""Topics/ExecutiveSummary"" Title=""Summary at a Glance"" />" &
            "<MergeDataItems><TopicItem ID=""Milestones"" Title=""Milestones""><TopicItem.DataGroup><DataGroupEnum ID=""Topics"" /></TopicItem.DataGroup></TopicItem></MergeDataItems></DocumentActions></AddIn>")
        ' Plain text that is not XML, for the refusal path.
        File.WriteAllText(NotAddin, "not planning data")
        Dim Desktop = Function() StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        Dim Window = Function() StartupTests.OpenForm(Of WizardForm)()
        ' Types the name into the first TextBox of the wizard and tries to go on with Next.
        Dim Choose = Function(Name As String)
                         ActivatorTests.Find(Of TextBox)(Window()).Text = Name
                         Return ActivatorTests.Click(Window(), "Next >")
                     End Function
        Dim Refused As New List(Of String), Title As String = Nothing, Merged As String = Nothing
        ' ImportSteps is called again for each element used, and each call builds a new array. The
        ' order is: open Import, pick the add-in option, choose the add-in, go back from the
        ' finish page, choose the plain file, collect the messages, then finish with the add-in.
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan, ImportSteps("Addin", Addin)(0), ImportSteps("Addin", Addin)(1),
            Function() ActivatorTests.Find(Of Renvetro.Wizard.Views.SelectFile)(Window()) IsNot Nothing AndAlso Choose(Addin),
            Function() ActivatorTests.Find(Of Renvetro.Wizard.Views.FinishImport)(Window()) IsNot Nothing AndAlso ActivatorTests.Click(Window(), "< Back"),
            Function() ActivatorTests.Find(Of Renvetro.Wizard.Views.SelectFile)(Window()) IsNot Nothing AndAlso Choose(NotAddin),
            Function()
                ' With no message box up, the step ends once two refusals are recorded, or if the
                ' wizard has reached its finish page.
                If ActivatorTests.MessageBox() Is Nothing Then Return Refused.Count = 2 OrElse ActivatorTests.Find(Of Renvetro.Wizard.Views.FinishImport)(Window()) IsNot Nothing
                ' The box's text is read through reflection from its non-public instance field
                ' msgbox_text.
                Refused.Add(CStr(ActivatorTests.MessageBox().GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(ActivatorTests.MessageBox())))
                ' The box is closed and the step returns False, so it runs again and sees any
                ' further message.
                ActivatorTests.MessageBox().Close()
                Return False
            End Function,
            ImportSteps("Addin", Addin)(2),
            Function()
                Title = CType(CType(Desktop().DocumentContext.CurrentDocument, Renvetro.Document.Fenbetix.IPlanDocument).ContentModel.Data.DataGroups("Topics")("ExecutiveSummary"), PlanItem).Title
                ' The ?. leaves Merged as Nothing when the lookup yields Nothing, so a missing
                ' Milestones topic fails the assertion below instead of throwing in the step.
                Merged = CType(CType(Desktop().DocumentContext.CurrentDocument, Renvetro.Document.Fenbetix.IPlanDocument).ContentModel.Data.DataGroups("Topics")("Milestones"), PlanItem)?.Title
                Return StartupTests.Closes()
            End Function, AddressOf StartupTests.AnswersNo)

        ' The same refusal message is expected twice for the one bad file.
        Assert.Equal({"You must select a file containing planning data to continue.", "You must select a file containing planning data to continue."}, Refused)
        Assert.Equal("Summary at a Glance", Title)
        Assert.Equal("Milestones", Merged)
        File.Delete(Addin)
        File.Delete(NotAddin)
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' A plan whose Sales Forecast was edited (its block saved as the table editor saves
    ' it) and saved, then File > Import of it into a new plan, all items, "Yes to All" to overwrite
    ' them: the overwritten Sales Forecast holds the saved plan's figures, not the new plan's.
    <Fact>
    Public Sub OverwritingTableBringsItsFigures()
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        ' The saved plan goes to a uniquely named .bpdx file in the temp folder, built as in
        ' Workbook.
        Dim E1 As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".bpdx"), Sales As String = Nothing
        Dim Desktop = Function() StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
            Function()
                If Desktop() Is Nothing Then Return False
                Dim Range As Renvetro.Tables.RangeItem = StartupTests.Workbook(Desktop()).GetRangeItem("db_sales")
                ' Row 1 of db_sales is given 55000 in cell 1 and 30000 in cell 2.
                Range.Rows(1).Cells(1).Value = 55000.0 : Range.Rows(1).Cells(2).Value = 30000.0
                ' The range is saved before the document, so the file written next carries the new
                ' figures.
                Range.Save()
                Desktop().DocumentContext.CurrentDocument.Save(E1)
                Return True
            End Function, AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)
        ' The same three steps serve the second run, and Steps(2) is used both inside the prompt
        ' step and after it.
        Dim Steps = ImportSteps("Document", E1)
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan, Steps(0), Steps(1),
            Function()
                Dim Ask As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) TypeOf f Is Renvetro.Document.YesNoAll AndAlso f.Visible)
                ' While no Yes/No/All prompt is visible, this step drives the wizard the way
                ' Steps(2) does.
                If Ask Is Nothing Then Return Steps(2)()
                ' The click is posted to the prompt's own message loop, so this step can return at
                ' once.
                Ask.BeginInvoke(New MethodInvoker(AddressOf CType(Ask.Controls.Find("YesAllB", True)(0), Button).PerformClick))
                Return True
            End Function, Steps(2),
            Function()
                With StartupTests.Workbook(Desktop()).GetRangeItem("db_sales").Rows(1)
                    ' Concatenating the Doubles with & formats 55000.0 as "55000", so the expected
                    ' text is "55000/30000".
                    Sales = .Cells(1).Value & "/" & .Cells(2).Value
                End With
                Return StartupTests.Closes()
            End Function, AddressOf StartupTests.AnswersNo)

        ' The file is deleted before the assertion, so it is removed even when the assertion
        ' fails.
        File.Delete(E1)
        Assert.Equal("55000/30000", Sales)
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' An accounting import that records what it is asked to bring in.
    Private Class RecordingImport
        Inherits ImportAccounting
        ''' <summary>
        ''' Nullable, so it stays Nothing until ImportActual runs; a False value therefore proves
        ''' the call was made with ExpenseForecast False.
        ''' </summary>
        Public Expenses As Boolean?
        ''' <summary>
        ''' The override brings nothing in. It only records the expense flag and reports success, so
        ''' the wizard completes.
        ''' </summary>
        Public Overrides Sub ImportActual(ByRef ImportSuccess As Boolean, ByVal StartDate As DateTime, ByVal SalesForecast As Boolean, ByVal ExpenseForecast As Boolean)
            Expenses = ExpenseForecast
            ImportSuccess = True
        End Sub
    End Class

    ' Where the plan allows no expense import, the "Actual" wizard offers sales only and
    ' imports no expenses.
    <Fact>
    Public Sub ActualsImportBringsNoExpensesWhereNoneAreAllowed()
        Dim [option] As New RecordingImport With {.Actuals = True, .AllowExpense = False, .AccountingApp = "Books", .StartingMonth = 1, .StartingYear = 2024}

        ' The wizard run is expected to return an empty string.
        Assert.Equal("", QuickBooksImportTests.RunWizard([option], "Actuals", 0))

        ' Assert.Equal against the nullable passes only when Expenses has the value False, not
        ' when it is Nothing.
        Assert.Equal(False, [option].Expenses)
    End Sub

    ' The import options' chooser, given a new list of options, lists only those and selects
    ' the first of them.
    <Fact>
    Public Sub OptionsChooserGivenNewChoicesListsOnlyThose()
        Dim Chooser As New Renvetro.Views.Common.ListboxChooser
        Chooser.Choices = {New Renvetro.Collections.SimpleItem With {.Key = "Excel", .Name = "Excel"}}
        ' The second assignment replaces the whole list, so only the Addin choice remains and it
        ' becomes selected.
        Chooser.Choices = {New Renvetro.Collections.SimpleItem With {.Key = "Addin", .Name = "Add-in"}}
        Assert.Equal("Addin", Chooser.SelectedKey)
    End Sub

End Class
