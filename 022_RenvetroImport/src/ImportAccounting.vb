' Offers accounting-data import as a wizard option: depending on the Actuals flag, the option
' hands out either a forecast wizard or a chooser that routes to a forecast or an actuals wizard.
' Each wizard shares one set of checkbox, combo and number controls across its pages, so answers
' given on early pages are read on later ones. On the ready page, Validate raises an Import event.
' The wizard turns that into its own Import event carrying the chosen start date, table flags and,
' for forecasts, growth rates. ImportForecast or ImportActual reports success through a ByRef
' flag, and the completion page then builds its message from that flag.
Imports Renvetro.Views.Common
Imports Renvetro.Wizard
Imports Renvetro.Document
Imports Renvetro.Document.Fenbetix
Imports Renvetro.Wizard.Chooser

''' <summary>
''' Implements IImportOption so the import framework can list it by Name, Key and Description and
''' obtain its wizard; the public fields below configure the wizard and must be set before
''' WizardSteps is first read.
''' </summary>
Public Class ImportAccounting
    Implements IImportOption


    ''' <summary>
    ''' Defaults returned by Description, Key and Name; ToString also returns _Name so a list or
    ''' combo shows the display name.
    ''' </summary>
    Dim _Description As String = "Imports your accounting data."
    Dim _Key As String = "Accounting"
    Dim _Name As String = "Import Accounting Data"

    ''' <summary>
    ''' Actuals selects between the forecast-only wizard and the forecast/actuals chooser in
    ''' GetWizard; the other fields are passed unchanged into each wizard's constructor.
    ''' </summary>
    Public Actuals As Boolean
    Public NonProfit As Boolean
    Public StartingYear As Integer
    Public StartingMonth As Integer
    Public AccountingApp As String
    ''' <summary>
    ''' When False, the expense checkbox and the expense growth box are never placed on their pages,
    ''' so imports run on sales only.
    ''' </summary>
    Public AllowExpense As Boolean = True

    Public Overrides Function ToString() As String
        Return _Name
    End Function

    Public Property Document As IDocument Implements IImportOption.Document
        Get
            Return _Document
        End Get
        Set(ByVal value As IDocument)
            _Document = value
        End Set
    End Property

    Public Property Description As String Implements IImportOption.Description
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    Public Property Key As String Implements IImportOption.Key
        Get
            Return _Key
        End Get
        Set(value As String)
            _Key = value
        End Set
    End Property

    Public Property Name As String Implements IImportOption.Name
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    ''' <summary>
    ''' Built once on first read and cached, so changes to Actuals, NonProfit, the starting month
    ''' and year, AccountingApp or AllowExpense after that read do not reach the wizard.
    ''' </summary>
    Public Property WizardSteps As Wizard.IWizardSteps Implements IImportOption.WizardSteps
        Get
            If _WizardSteps Is Nothing Then
                _WizardSteps = GetWizard()
            End If
            Return _WizardSteps
        End Get
        Set(value As Wizard.IWizardSteps)
            ' Assigning wizard steps from outside is rejected by throwing; the steps only come
            ' from GetWizard.
            Throw New ApplicationException

        End Set
    End Property
    Dim _Document As IPlanDocument
    Dim _WizardSteps As Wizard.IWizardSteps

    ''' <summary>
    ''' Wires each wizard's Import event to ImportForecast or ImportActual, so those overridable
    ''' methods are what actually perform the import and report success.
    ''' </summary>
    Private Function GetWizard() As IWizardSteps
        If Actuals = False Then
            Dim fw = New ForecastWizard(NonProfit, StartingMonth, StartingYear, AccountingApp, AllowExpense)
            AddHandler fw.Import, AddressOf ImportForecast
            Return fw
        Else
            ' With Actuals set, the user first picks on a radio page which wizard to run; both
            ' wizards are built up front and attached to their choices.
            Dim w = New WizardChooser
            w.ChooserStep = New ChooserStep
            With w.ChooserStep
                Dim RadioView = New RadioChooser
                Dim Choices = New List(Of Collections.ISimpleItem)
                Dim ForecastChoice = New WizardChoice
                With ForecastChoice
                    .Key = "Forecast"
                    .Name = "Use my accounting data to create my forecasts"
                    ' Each choice gets its own ForecastWizard instance, separate from the one
                    ' built in the Actuals = False branch.
                    Dim forecastSteps = New ForecastWizard(NonProfit, StartingMonth, StartingYear, AccountingApp, AllowExpense)
                    AddHandler forecastSteps.Import, AddressOf ImportForecast
                    .WizardSteps = forecastSteps
                End With
                Choices.Add(ForecastChoice)
                Dim ActualsChoice = New WizardChoice
                With ActualsChoice
                    .Key = "Actuals"
                    .Name = "Use my accounting data to complete my ""Actual"" financial tables for Plan vs. Actual analysis"
                    Dim actualsSteps = New ActualsWizard(NonProfit, StartingMonth, StartingYear, AccountingApp, AllowExpense)
                    AddHandler actualsSteps.Import, AddressOf ImportActual
                    .WizardSteps = actualsSteps
                End With
                Choices.Add(ActualsChoice)
                With RadioView
                    .Choices = Choices
                    ' The default selection "Forecast" matches ForecastChoice.Key, so the forecast
                    ' path is preselected.
                    .Value = "Forecast"
                    .Init()
                End With
                .View = RadioView
                .Title = "Import From " & AccountingApp
            End With
            Return w
        End If
    End Function

    Public Property StartupInfo As Object Implements IImportOption.StartupInfo

    ''' <summary>
    ''' Handler for ActualsWizard.Import; Overridable so a derived class can supply the import, and
    ''' as written it reports failure by setting ImportSuccess to False, which makes the completion
    ''' page show the error text.
    ''' </summary>
    Public Overridable Sub ImportActual(ByRef ImportSuccess As Boolean, _
        ByVal StartDate As DateTime, _
        ByVal SalesForecast As Boolean, _
        ByVal ExpenseForecast As Boolean)
        ImportSuccess = False
    End Sub

    ''' <summary>
    ''' Handler for ForecastWizard.Import; growth rates arrive as the NumBox values from the growth
    ''' page, and the base body reports failure in the same way as ImportActual.
    ''' </summary>
    Public Overridable Sub ImportForecast(ByRef ImportSuccess As Boolean, ByVal StartDate As DateTime, ByVal SalesForecast As Boolean, ByVal ExpenseForecast As Boolean, ByVal SalesGrowth As Decimal, ByVal COGSGrowth As Decimal, ByVal ExpenseGrowth As Decimal)
        ImportSuccess = False
    End Sub

    Public Property ImportedItemId As String Implements IImportOption.ImportedItemId

    ''' <summary>
    ''' Five-page wizard: table choice, source fiscal year, growth rates, confirmation and
    ''' completion.
    ''' </summary>
    Private Class ForecastWizard
        Inherits SimpleWizardSteps

        ''' <summary>
        ''' ImportSuccess is ByRef so the handler in ImportAccounting can hand the result back to
        ''' the raiser.
        ''' </summary>
        Public Event Import(ByRef ImportSuccess As Boolean, ByVal StartDate As DateTime, ByVal SalesForecast As Boolean, ByVal ExpenseForecast As Boolean, ByVal SalesGrowth As Decimal, ByVal COGSGrowth As Decimal, ByVal ExpenseGrowth As Decimal)

        ''' <summary>
        ''' The setter copies the result into each page, which is how the completion page learns
        ''' whether the import worked.
        ''' </summary>
        Private Property ImportSuccess As Boolean
            Get
                Return _ImportSuccess
            End Get
            Set(value As Boolean)
                For Each item As cImportStep In Items
                    item.ImportSuccess = value
                Next
            End Set
        End Property
        Dim _ImportSuccess As Boolean

        ''' <summary>
        ''' WithEvents so the CheckedChanged handlers below can show or hide the matching growth
        ''' boxes; these instances are handed to every page.
        ''' </summary>
        Public WithEvents SalesForecast As New System.Windows.Forms.CheckBox
        Public WithEvents ExpenseForecast As New System.Windows.Forms.CheckBox

        ''' <summary>
        ''' Shared across pages by the constructor, replacing each page's own default instances.
        ''' </summary>
        Public DateCombo As New ComboBox
        Public ExpenseGrowth As New NumBox
        Public SalesGrowth As New NumBox
        Public COGSGrowth As New NumBox

        Private WithEvents TableOptionStep As New cTableOptionStep
        Private WithEvents YearSelectionStep As New cYearSelectionStep
        Private WithEvents GrowthStep As New cGrowthStep
        Private WithEvents ReadyToImportStep As New cReadyToImportStep
        Private WithEvents ImportCompleteStep As New cImportCompleteStep

        ''' <summary>
        ''' Steps are added in page order, and the loop below then reaches them in that same order.
        ''' </summary>
        Public Sub New(NonProfit As Boolean, StartingMonth As Integer, StartingYear As Integer, AccountingApp As String, AllowExpense As Boolean)
            Add(TableOptionStep)
            Add(YearSelectionStep)
            Add(GrowthStep)
            Add(ReadyToImportStep)
            Add(ImportCompleteStep)
            ' Fields are assigned before DrawControls because drawing reads NonProfit,
            ' AllowExpense, StartingMonth and StartingYear. Setting AccountingApp first also sets
            ' the page title.
            For Each item As cImportStep In Items
                item.AccountingApp = AccountingApp
                item.NonProfit = NonProfit
                item.StartingMonth = StartingMonth
                item.StartingYear = StartingYear
                item.SalesForecast = SalesForecast
                item.ExpenseForecast = ExpenseForecast
                item.DateCombo = DateCombo
                item.ExpenseGrowth = ExpenseGrowth
                item.SalesGrowth = SalesGrowth
                item.COGSGrowth = COGSGrowth
                item.AllowExpense = AllowExpense

                ' A page is drawn as soon as its own fields are set, so the year page's
                ' SelectedIndex = 0 fires only on pages already given the shared combo. Index 0 is
                ' StartingYear itself, so pages wired later still agree.
                item.DrawControls()
            Next
        End Sub

        ''' <summary>
        ''' Common base for this wizard's pages; it holds references to the shared controls and
        ''' per-page copies of the plan settings.
        ''' </summary>
        Private Class cImportStep
            Inherits ControlStacker
            Public Property AccountingApp As String
                Get
                    Return _AccountingApp
                End Get
                Set(value As String)
                    _AccountingApp = value
                    Me.Title = "Import From " & _AccountingApp
                End Set
            End Property
            Private _AccountingApp As String
            Public NonProfit As Boolean
            Public ImportSuccess As Boolean
            Public StartingMonth As Integer
            Private _startingYear As Integer
            Public Property StartingYear As Integer
                Get
                    Return _startingYear
                End Get
                Set(value As Integer)
                    _startingYear = value
                End Set
            End Property
            Public SalesForecast As System.Windows.Forms.CheckBox
            Public ExpenseForecast As System.Windows.Forms.CheckBox
            ''' <summary>
            ''' WithEvents means that when the constructor assigns the shared combo, this page's
            ''' handler is attached to it. Every page that received the combo then updates its own
            ''' StartingYear on a selection change.
            ''' </summary>
            Public WithEvents DateCombo As New ComboBox
            Public ExpenseGrowth As New NumBox
            Public SalesGrowth As New NumBox
            Public COGSGrowth As New NumBox
            Public AllowExpense As Boolean

            ''' <summary>
            ''' Empty base; each page overrides it to stack its controls.
            ''' </summary>
            Public Overridable Sub DrawControls()

            End Sub

            ''' <summary>
            ''' Only the year is taken from the selection; StartingMonth stays at the plan value,
            ''' which matches because every combo entry keeps that month.
            ''' </summary>
            Private Sub DateCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DateCombo.SelectedIndexChanged
                StartingYear = CType(DateCombo.SelectedItem, MonthYear).Value.Year
            End Sub

        End Class

        ''' <summary>
        ''' First page: chooses which forecasts to build; the label says "Funding" instead of
        ''' "Sales" for non-profits.
        ''' </summary>
        Private Class cTableOptionStep
            Inherits cImportStep
            Public Overrides Sub DrawControls()
                MyBase.DrawControls()
                Me.AddToStack(New Label With {.Text = "What forecasts would you like to create?"}, DockStyle.Top)
                If NonProfit Then
                    SalesForecast.Text = "Funding Forecast"
                Else
                    SalesForecast.Text = "Sales Forecast"
                End If
                ' Checking the box raises CheckedChanged, which makes the sales and COGS growth
                ' boxes visible.
                SalesForecast.Checked = True
                Me.AddToStack(SalesForecast, DockStyle.Top)
                ' When expenses are not allowed the expense box stays unchecked and off the page,
                ' so only sales can be imported.
                If AllowExpense Then
                    ExpenseForecast.Text = "Expense Forecast"
                    ExpenseForecast.Checked = True
                    Me.AddToStack(ExpenseForecast, DockStyle.Top)
                End If
                Me.AddToStack(New Label With {.Text = "Click Next to continue"}, DockStyle.Bottom)
            End Sub

            ''' <summary>
            ''' Throwing ValidateException after the message box keeps the user on this page when
            ''' neither table is selected.
            ''' </summary>
            Public Overrides Sub Validate()
                MyBase.Validate()
                If SalesForecast.Checked = False And ExpenseForecast.Checked = False Then
                    MsgBox("One or more import options must be checked to complete an import.")
                    Throw New ValidateException
                End If

            End Sub

        End Class
        ''' <summary>
        ''' Second page: picks which fiscal year of accounting data feeds the first plan year.
        ''' </summary>
        Private Class cYearSelectionStep
            Inherits cImportStep
            Public Overrides Sub DrawControls()
                MyBase.DrawControls()
                Me.AddToStack(New Label With {.Text = "Which fiscal year do you want to use to build the forecast for the 1st year of your plan?"}, DockStyle.Top)
                With DateCombo
                    .DropDownStyle = ComboBoxStyle.DropDownList
                    ' Adds 21 entries, the plan's own year and the 20 before it. For StartingMonth
                    ' 7 and year Y, entry 0 spans July Y to June Y+1, and entry 20 starts in July
                    ' of Y-20.
                    For i As Integer = 0 To 20
                        ' AddYears keeps the month and day 1, so each entry starts in the plan's
                        ' starting month.
                        Dim singledate = New DateTime(StartingYear, StartingMonth, 1).AddYears(-i)

                        Dim item = New MonthYear(New DateTime(singledate.Year, singledate.Month, singledate.Day))
                        .Items.Add(item)
                    Next
                    ' Selecting the first entry raises SelectedIndexChanged, setting StartingYear
                    ' to the plan year on pages already wired to the combo.
                    .SelectedIndex = 0
                End With
                Me.AddToStack(DateCombo, DockStyle.Top)
                Me.AddToStack(New Label With {.Text = "Note: The 12-month period shown here reflects the starting month you chose in the Plan Setup"}, DockStyle.Top)
                Me.AddToStack(New Label With {.Text = "Click Next to continue"}, DockStyle.Bottom)
            End Sub
        End Class

        ''' <summary>
        ''' Third page: growth rates applied to the historical figures before they become forecasts.
        ''' </summary>
        Private Class cGrowthStep
            Inherits cImportStep
            Public Overrides Sub DrawControls()
                MyBase.DrawControls()
                Me.AddToStack(New HtmlContent.HtmlView With {.Html = "This step gives you the opportunity to apply growth rates to the historical data from " & AccountingApp & " that you're about to import. Please select growth rates for each item or select 0% to leave your historical results unchanged."}, DockStyle.Top)
                SalesGrowth.Text = "Sales Forecast Growth Rate"
                ' Each spin step changes the value by 0.01; the values go out unchanged as Decimal
                ' arguments of Import.
                SalesGrowth.Increment = 0.01
                Me.AddToStack(SalesGrowth, DockStyle.Top)
                COGSGrowth.Text = "Cost of Goods Sold Growth Rate"
                COGSGrowth.Increment = 0.01
                Me.AddToStack(COGSGrowth, DockStyle.Top)
                ExpenseGrowth.Text = "Expenses Growth Rate"
                ExpenseGrowth.Increment = 0.01
                ' The expense growth box is created and labelled either way but placed only when
                ' expenses are allowed; its visibility otherwise follows the expense checkbox.
                If AllowExpense Then Me.AddToStack(ExpenseGrowth, DockStyle.Top)
                Me.AddToStack(New Label With {.Text = "Click Next to continue"}, DockStyle.Bottom)
            End Sub
        End Class

        ''' <summary>
        ''' Fourth page: confirmation; moving past it is what triggers the import.
        ''' </summary>
        Private Class cReadyToImportStep
            Inherits cImportStep
            Public Overrides Sub DrawControls()
                MyBase.DrawControls()
                Me.AddToStack(New HtmlContent.HtmlView With {.Html = "We're ready to import the data you requested. Click Next to import, Back to change you selections, or Cancel to exit the wizard."}, DockStyle.Top)

            End Sub

            Public Event Import()
            ''' <summary>
            ''' Raising Import from Validate runs the import synchronously before the wizard moves
            ''' on, so the result is set before the completion page's Show runs.
            ''' </summary>
            Public Overrides Sub Validate()
                MyBase.Validate()
                RaiseEvent Import()
            End Sub

        End Class

        ''' <summary>
        ''' Last page: reports success or failure using the flag pushed in by the wizard's
        ''' ImportSuccess setter.
        ''' </summary>
        Private Class cImportCompleteStep
            Inherits cImportStep

            ''' <summary>
            ''' The message is built in Show instead of DrawControls because the outcome and
            ''' checkbox states are only known after the import.
            ''' </summary>
            Public Overrides Sub Show()
                MyBase.Show()
                If ImportSuccess Then
                    Dim impmsg = ""
                    impmsg = "Imported accounting data will appear in your "
                    If SalesForecast.Checked Then
                        ' IIf returns Object, and concatenation turns it back into text; e.g. a
                        ' non-profit with only the funding box checked gets "...your Funding
                        ' Forecast tables."
                        impmsg = impmsg & IIf(NonProfit, "Funding", "Sales") & " Forecast"
                    End If
                    ' With both boxes checked the result reads "...your Sales Forecast and Profit
                    ' and Loss tables."
                    If SalesForecast.Checked And ExpenseForecast.Checked Then
                        impmsg = impmsg & " and "
                    End If
                    If ExpenseForecast.Checked Then
                        impmsg = impmsg & IIf(NonProfit, "Surplus and Deficit", "Profit and Loss")
                    End If
                    impmsg = impmsg & " tables."
                    HtmlView.Html = "<p>Import Complete! " & impmsg & "</p><p>" & "Click Finish to exit the Import Wizard.</p>"
                Else
                    HtmlView.Html = "<p>Import Error!</p><p>" & "Click Finish to exit the Import Wizard.</p>"
                End If
            End Sub

            ''' <summary>
            ''' One view is kept per page so Show can replace its HTML on each visit.
            ''' </summary>
            Dim HtmlView As New HtmlContent.HtmlView
            Public Overrides Sub DrawControls()
                MyBase.DrawControls()
                Me.AddToStack(HtmlView, DockStyle.Top)
            End Sub
        End Class

        ''' <summary>
        ''' Bridges the page's parameterless event to the wizard's Import event, building the start
        ''' date as day 1 of the page's StartingMonth and combo-updated StartingYear.
        ''' </summary>
        Private Sub ReadyToImportStep_Import() Handles ReadyToImportStep.Import
            Dim ImportSuccess As Boolean
            RaiseEvent Import(ImportSuccess, New DateTime(ReadyToImportStep.StartingYear, ReadyToImportStep.StartingMonth, 1), SalesForecast.Checked, ExpenseForecast.Checked, SalesGrowth.Value, COGSGrowth.Value, ExpenseGrowth.Value)
            ' Pushes the ByRef result to every page through the ImportSuccess setter.
            Me.ImportSuccess = ImportSuccess
        End Sub

        ''' <summary>
        ''' Hides the expense growth box when expense data is not being imported, so an unused rate
        ''' is not offered.
        ''' </summary>
        Private Sub ExpenseForecast_CheckedChanged(sender As Object, e As EventArgs) Handles ExpenseForecast.CheckedChanged
            ExpenseGrowth.Visible = ExpenseForecast.Checked
        End Sub

        ''' <summary>
        ''' Sales growth and COGS growth both depend on the sales table being imported.
        ''' </summary>
        Private Sub SalesForecast_CheckedChanged(sender As Object, e As EventArgs) Handles SalesForecast.CheckedChanged
            SalesGrowth.Visible = SalesForecast.Checked
            COGSGrowth.Visible = SalesForecast.Checked
        End Sub

        ''' <summary>
        ''' Combo item for one fiscal year, keeping its start date in Value for the year handler.
        ''' </summary>
        Private Class MonthYear
            Public Value As Date
            Public Sub New(Value As Date)
                Me.Value = Value
            End Sub
            Public Overrides Function ToString() As String
                ' Shows a 12-month span: the end is 11 months after Value, so a March Y start
                ' displays "March Y - February Y+1", with month names from the current culture.
                Return Format(Value, "MMMM") & " " & Format(Value, "yyyy") & " - " & Format(Value.AddMonths(11), "MMMM") & " " & Format(Value.AddMonths(11), "yyyy")
            End Function
        End Class

    End Class

    ''' <summary>
    ''' Three-page wizard for filling the Actual tables: table choice, confirmation and completion.
    ''' It has no year or growth pages because the plan's own start date is used.
    ''' </summary>
    Private Class ActualsWizard
        Inherits SimpleWizardSteps

        ''' <summary>
        ''' Same ByRef result pattern as the forecast wizard, without growth rates.
        ''' </summary>
        Public Event Import(ByRef ImportSuccess As Boolean, ByVal StartDate As DateTime, ByVal SalesForecast As Boolean, ByVal ExpenseForecast As Boolean)

        Private Property ImportSuccess As Boolean
            Get
                Return _ImportSuccess
            End Get
            Set(value As Boolean)
                For Each item As cImportStep In Items
                    item.ImportSuccess = value
                Next
            End Set
        End Property
        Dim _ImportSuccess As Boolean

        Public WithEvents SalesForecast As New System.Windows.Forms.CheckBox
        Public WithEvents ExpenseForecast As New System.Windows.Forms.CheckBox
        Private WithEvents TableOptionStep As New cTableOptionStep
        Private WithEvents ReadyToImportStep As New cReadyToImportStep
        Private WithEvents ImportCompleteStep As New cImportCompleteStep

        ''' <summary>
        ''' Pages get the plan's StartingMonth and StartingYear directly; no combo exists here to
        ''' change them.
        ''' </summary>
        Public Sub New(NonProfit As Boolean, StartingMonth As Integer, StartingYear As Integer, AccountingApp As String, AllowExpense As Boolean)
            Add(TableOptionStep)
            Add(ReadyToImportStep)
            Add(ImportCompleteStep)
            ' Settings are assigned before DrawControls because drawing reads NonProfit and
            ' AllowExpense.
            For Each item As cImportStep In Items
                item.AccountingApp = AccountingApp
                item.NonProfit = NonProfit
                item.ImportSuccess = ImportSuccess
                item.StartingMonth = StartingMonth
                item.StartingYear = StartingYear
                item.SalesForecast = SalesForecast
                item.ExpenseForecast = ExpenseForecast
                item.ImportSuccess = ImportSuccess
                item.AllowExpense = AllowExpense
                item.DrawControls()
            Next
        End Sub
        ''' <summary>
        ''' First page: chooses whether sales/cost data, expense data or both go to the Actual
        ''' tables.
        ''' </summary>
        Private Class cTableOptionStep
            Inherits cImportStep
            Public Overrides Sub DrawControls()
                MyBase.DrawControls()
                Me.AddToStack(New Label With {.Text = "Select the type of accounting data to import."}, DockStyle.Top)
                ' Sales starts checked, and expenses start checked only when the expense box is
                ' placed on the page.
                SalesForecast.Checked = True
                ' Ties the expense box's checked state to AllowExpense, so when expenses are
                ' hidden the validation below can still pass on sales alone.
                ExpenseForecast.Checked = AllowExpense
                If NonProfit Then
                    SalesForecast.Text = "Funding and Cost of Funding for the Actual Funding Forecast table"
                    ExpenseForecast.Text = "Expenses for the Actual Surplus and Deficit table"
                Else
                    SalesForecast.Text = "Sales and Cost of Sales for the Actual Sales Forecast table"
                    ExpenseForecast.Text = "Expenses for the Actual Profit and Loss table"
                End If
                Me.AddToStack(SalesForecast, DockStyle.Top)
                If AllowExpense Then Me.AddToStack(ExpenseForecast, DockStyle.Top)
                Me.AddToStack(New Label With {.Text = "Click Next to continue"}, DockStyle.Bottom)
            End Sub
            ''' <summary>
            ''' Blocks moving on when nothing is selected, by showing a message and throwing
            ''' ValidateException.
            ''' </summary>
            Public Overrides Sub Validate()
                MyBase.Validate()
                If SalesForecast.Checked = False And ExpenseForecast.Checked = False Then
                    MsgBox("One or more import options must be checked to complete an import.")
                    Throw New ValidateException
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Confirmation page; its Validate starts the import, as in the forecast wizard.
        ''' </summary>
        Private Class cReadyToImportStep
            Inherits cImportStep
            Public Overrides Sub DrawControls()
                MyBase.DrawControls()
                Me.AddToStack(New HtmlContent.HtmlView With {.Html = "<p>We're ready to import the data you requested. We'll use the starting date in your plan to search your accounting data for ""Actual"" financial results.</p><p>Click Next to import, Back to change your selections, or Cancel to exit the wizard.</p>"}, DockStyle.Top)
            End Sub
            Public Event Import()
            ''' <summary>
            ''' Raised from Validate so the import completes before the completion page is shown.
            ''' </summary>
            Public Overrides Sub Validate()
                MyBase.Validate()
                RaiseEvent Import()
            End Sub
        End Class

        ''' <summary>
        ''' Builds day 1 of the plan's starting month and year as the date from which actual results
        ''' are searched.
        ''' </summary>
        Private Sub ReadyToImportStep_Import() Handles ReadyToImportStep.Import
            Dim ImportSuccess As Boolean
            RaiseEvent Import(ImportSuccess, New DateTime(ReadyToImportStep.StartingYear, ReadyToImportStep.StartingMonth, 1), SalesForecast.Checked, ExpenseForecast.Checked)
            Me.ImportSuccess = ImportSuccess
        End Sub

        ''' <summary>
        ''' Last page: reports the outcome and notes that planned tables were left unchanged.
        ''' </summary>
        Private Class cImportCompleteStep
            Inherits cImportStep

            ''' <summary>
            ''' Assembled at display time from the pushed ImportSuccess and the shared checkboxes.
            ''' Both checked for a business gives "...your Actual Sales Forecast table and Actual
            ''' Profit and Loss table ."
            ''' </summary>
            Public Overrides Sub Show()
                MyBase.Show()
                If ImportSuccess Then
                    Dim impmsg = ""
                    impmsg = "Imported accounting data will appear in your "

                    If SalesForecast.Checked Then
                        impmsg = impmsg & "Actual " & IIf(NonProfit, "Funding", "Sales") & " Forecast table"
                    End If
                    If SalesForecast.Checked And ExpenseForecast.Checked Then
                        impmsg = impmsg & " and "
                    End If
                    If ExpenseForecast.Checked Then
                        impmsg = impmsg & "Actual " & IIf(NonProfit, "Surplus and Deficit", "Profit and Loss") & " table"
                    End If
                    ' The period is appended with a leading space, so the sentence ends in " ." as
                    ' shown above.
                    impmsg = impmsg & " ."
                    HtmlView.Html = "<p>Import Complete! " & impmsg & " Your ""Planned"" financial tables were not impacted by this import.</p><p>" & "Click Finish to exit the Import Wizard.</p>"
                Else
                    HtmlView.Html = "<p>Import Error!</p><p>" & "Click Finish to exit the Import Wizard.</p>"
                End If
            End Sub

            Dim HtmlView As New HtmlContent.HtmlView
            Public Overrides Sub DrawControls()
                MyBase.DrawControls()
                Me.AddToStack(HtmlView, DockStyle.Top)
            End Sub
        End Class
        ''' <summary>
        ''' Page base for this wizard, holding plan settings and the two shared checkboxes; the
        ''' AccountingApp setter also sets the page title.
        ''' </summary>
        Private Class cImportStep
            Inherits ControlStacker
            Public Property AccountingApp As String
                Get
                    Return _AccountingApp
                End Get
                Set(value As String)
                    _AccountingApp = value
                    Me.Title = "Import From " & _AccountingApp
                End Set
            End Property
            Private _AccountingApp As String
            Public NonProfit As Boolean
            Public ImportSuccess As Boolean
            Public StartingMonth As Integer
            Public StartingYear As Integer
            Public SalesForecast As System.Windows.Forms.CheckBox
            Public ExpenseForecast As System.Windows.Forms.CheckBox
            Public AllowExpense As Boolean
            Public Overridable Sub DrawControls()
            End Sub
        End Class

    End Class

End Class
