' Builds the wizard for a table item by adding steps in a fixed order: introduction, an optional
' settings step, an optional wizard-mode step, spreadsheet, an optional review step and preview.
' The settings step appears only when some setting fact's qualifiers evaluate true against the
' expert model. The wizard-mode and spreadsheet steps are tied to the mode setting and to its
' negation, and the review step to the reviews' Enabled facts.
Imports Renvetro.Wizard
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Data.Services
Public Class TableWizardFactory
    Public Shared Function Create(ByVal TableItem As TableItem, _
                            ByVal WizardModeSteps As IWizardSteps, _
                            ByVal ExpertModel As Renvetro.Expert.ExpertModel, _
                            ByVal WizardModeSetting As Renvetro.Fact.ISimpleFact, _
                            ByVal Reviews As IList(Of Renvetro.Review.Review)) As WizardSteps

        Dim Wizard As New DataItemWizard()
        Wizard.DataItem = TableItem
        Wizard.WizardModeSetting = WizardModeSetting

        Wizard.IntroStep = New WizardStep()
        Wizard.IntroStep.Title = "Introduction"
        ' The view key is the item ID followed directly by the suffix, with no separator, so an ID
        ' of "T1" gives "T1Views:Intro".
        Wizard.IntroStep.View = TableItem.ID + "Views:Intro"
        Wizard.Add(Wizard.IntroStep)

        ' If the number of setting is greater then 0,
        ' iterate the first settingItem that qualfies
        ' and add a settings step, then break

        Dim SettingIDs As Generic.Dictionary(Of String, Renvetro.Fact.ParseLongID) = TableItem.IsReady.GetFactIDs(ExpertModel.ActionServicehandler)
        If SettingIDs.Values.Count > 0 Then
            For Each kvp As Generic.KeyValuePair(Of String, Renvetro.Fact.ParseLongID) In SettingIDs
                ' CType throws InvalidCastException if the fact for this ID is not a
                ' SettingItemQualify.
                Dim Condition As Expert.ConditionCollection = CType(ExpertModel.GetFact(kvp.Value.GetLongID), Renvetro.Data.SettingItemQualify).Qualifiers
                Dim containedIDs As Generic.Dictionary(Of String, Renvetro.Fact.ParseLongID) = Condition.GetFactIDs(ExpertModel.ActionServicehandler)
                Dim result As Boolean = Condition.Evaluate(ExpertModel.ActionServicehandler)
                If result Then
                    ' Set the Settings step
                    Wizard.SettingsStep = New Renvetro.Data.Fenbetix.Services.TableSettingsStep(TableItem, ExpertModel)
                    Wizard.Add(Wizard.SettingsStep)
                    ' Stops at the first qualifying setting, so at most one settings step is added
                    ' even when several qualify.
                    Exit For
                End If
            Next
        End If

        ' if the wizardmode steps are set, then create a wizardmode step
        ' using the WizardModeSetting condition.
        If WizardModeSteps IsNot Nothing Then
            ' CreateStep receives the mode setting here and its negation for the spreadsheet step,
            ' so the two steps take opposite values of the same setting.
            Wizard.WizardModeStep = Renvetro.Data.Services.DataItemStepFactory.CreateStep(TableItem, ExpertModel, WizardModeSetting, Nothing)
            Wizard.WizardModeStep.Title = "Wizard"
            Wizard.WizardModeStep.Children = WizardModeSteps
            Wizard.Add(Wizard.WizardModeStep)
        End If

        ' Create a layout step using a fact that proxies the
        ' negation of WizardModeSetting => !WizardModeSetting
        Dim NegatedWizardMode As Renvetro.Fact.ISimpleFact = Nothing
        ' Without wizard-mode steps the negation stays Nothing, so the spreadsheet step is created
        ' with no mode fact.
        If WizardModeSteps IsNot Nothing Then
            NegatedWizardMode = New Renvetro.Data.Services.NotFact(WizardModeSetting)
        End If

        Wizard.WYSIWYGStep = Renvetro.Data.Services.DataItemStepFactory.CreateStep(TableItem, ExpertModel, NegatedWizardMode, Nothing)
        Wizard.WYSIWYGStep.Title = "Spreadsheet"
        Wizard.WYSIWYGStep.View = TableItem.ID + "Views:Spreadsheet"
        Wizard.Add(Wizard.WYSIWYGStep)

        ' Create Review step
        If Reviews IsNot Nothing Then
            ' Create factExpression and use it for the review step
            Dim factExpression As New Renvetro.Data.Services.FactExpression
            ' The Any comparison joins the Enabled facts of the reviews, so one enabled review is
            ' enough for the expression.
            factExpression.Comparison = Data.ItemComparision.Any
            For Each review As Renvetro.Review.Review In Reviews
                factExpression.Add(New DynamicFact(review, "Enabled"))
            Next
            Wizard.ReviewStep = Renvetro.Data.Services.DataItemStepFactory.CreateStep(TableItem, ExpertModel, Nothing, factExpression)
            Wizard.ReviewStep.Title = "Review"
            Wizard.ReviewStep.View = TableItem.ID + "Views:Review"
            Wizard.Add(Wizard.ReviewStep)
        End If

        ' Preview is always added last and gets Nothing for both fact arguments.
        Wizard.PreviewStep = Renvetro.Data.Services.DataItemStepFactory.CreateStep(TableItem, ExpertModel, Nothing, Nothing)
        Wizard.PreviewStep.Title = "Preview"
        Wizard.PreviewStep.View = TableItem.ID + "Views:Preview"
        Wizard.Add(Wizard.PreviewStep)
        ' The steps are added in order, so intro comes first and preview last.
        Return Wizard
    End Function
End Class
