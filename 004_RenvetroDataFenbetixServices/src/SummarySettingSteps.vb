' Wizard step collection that, when SummaryItem is set, appends one SummaryStep per fact ID
' returned by the item's IsReady. Each step is loaded from PlanSummaryWizard.xml by matching the
' SummaryId attribute to the ID's long form.
Imports Renvetro.Wizard
Imports Renvetro.Data
Imports Renvetro.Data.Services
Imports Renvetro.Fact
Imports Renvetro.Factory
Imports Renvetro.Behaviors
Imports Renvetro.Tables
Imports Renvetro.Expert

Public Class SummarySettingSteps
    Inherits Renvetro.Wizard.WizardSteps

    Property SummaryItem As Renvetro.Data.DataItemQualify
        Get
            Return _Item
        End Get
        Set(ByVal value As Renvetro.Data.DataItemQualify)
            _Item = value
            ' ExpertModel and ResourceFactory must be set before SummaryItem; repeat assignments
            ' append more steps.
            For Each sumid In _Item.IsReady.GetFactIDs(ExpertModel.ActionServicehandler).Values
                Dim step1 = ResourceFactory.GetObject(Of SummaryStep)("PlanSummaryWizard.xml", "/WizardSteps/SummaryStep[@SummaryId='" & sumid.GetLongID & "']", Nothing)
                Me.Add(step1)
            Next
        End Set
    End Property
    Dim _item As Renvetro.Data.DataItemQualify

    Public ExpertModel As ExpertModel

    Public ResourceFactory As IResourceFactory
End Class
