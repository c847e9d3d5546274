''' <summary>
''' A table's wizard steps where the product's resources name them (the task list): the steps
''' TableWizardFactory makes for the table, with what is given here.
''' </summary>
Public Class TableWizard
    Implements Renvetro.Xamlish.IMarkupExtension

    Public TableItem As Renvetro.Data.Fenbetix.TableItem
    Public WizardModeSteps As Renvetro.Wizard.IWizardSteps
    Public ExpertModel As Renvetro.Expert.ExpertModel
    Public WizardModeSetting As Renvetro.Fact.ISimpleFact
    Public Reviews As IList(Of Renvetro.Review.Review)

    ''' <summary>
    ''' The task pane knows a step by its key: each step gets the name of its page, or the
    ''' table's ID with its title where it has no page of its own.
    ''' </summary>
    Public Function ProvideValue() As Object Implements Renvetro.Xamlish.IMarkupExtension.ProvideValue
        Dim Steps As Renvetro.Wizard.WizardSteps = TableWizardFactory.Create(TableItem, WizardModeSteps, ExpertModel, WizardModeSetting, Reviews)
        For Each [Step] As Renvetro.Wizard.WizardStep In Steps
            If [Step].Key Is Nothing Then [Step].Key = If(TypeOf [Step].View Is String, CStr([Step].View), TableItem.LongID & ":" & [Step].Title)
        Next
        Return Steps
    End Function

End Class
