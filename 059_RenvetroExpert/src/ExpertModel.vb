Imports Renvetro.Fact

''' <summary>
''' The rule engine of a document: its facts, rules and triggers, and the services that evaluate
''' them. Conditions and actions reach the services through ActionServiceHandler. A changed fact
''' (NotifyFactChanged) runs the triggers watching it.
''' </summary>
Public Class ExpertModel

    Private _factGroups As New FactGroupCollection
    Private _ruleGroups As New RuleGroupCollection
    Private _triggerGroups As New TriggerGroupCollection
    Private _actionServices As New Dictionary(Of String, ActionService)
    Private _actionServiceHandler As ActionServiceHandler

    Public Sub New()
        ' The dispatcher hands each request to the service registered under the request's type
        ' name; the services pass nested requests back to it.
        Dim dispatcher As New ActionService(Me)
        _actionServiceHandler = dispatcher.ActionServiceHandler

        Dim conditions As New ConditionService(Me, _actionServiceHandler)
        For Each name As String In New String() {"ConditionCollection", "CompareValue", "CompareValueTree", "CompareFacts", "CompareFactsTree", "EvaluateRule"}
            _actionServices.Add(name, conditions)
        Next
        Dim grouping As New ConditionGroupingService(Me, _actionServiceHandler)
        _actionServices.Add("ConditionGrouping", grouping)
        _actionServices.Add("CaseElse", grouping)
        _actionServices.Add("GetEvaluateRuleFactIDs", New EvaluateRuleGetFactIDsService(Me, _actionServiceHandler))
        _actionServices.Add("Rule", New RuleService(Me, _actionServiceHandler))
        _actionServices.Add("SelectCase", New SelectCaseService(Me, _actionServiceHandler))
        _actionServices.Add("SetProperty", New SetPropertyService(Me, _actionServiceHandler))
        Dim triggers As New TriggerService(Me, _actionServiceHandler)
        _actionServices.Add("Trigger", triggers)
        _actionServices.Add("PerformTrigger", triggers)
    End Sub

    Public ReadOnly Property FactGroups() As FactGroupCollection
        Get
            Return _factGroups
        End Get
    End Property

    Public ReadOnly Property RuleGroups() As RuleGroupCollection
        Get
            Return _ruleGroups
        End Get
    End Property

    Public ReadOnly Property TriggerGroups() As TriggerGroupCollection
        Get
            Return _triggerGroups
        End Get
    End Property

    Public ReadOnly Property ActionServices() As Dictionary(Of String, ActionService)
        Get
            Return _actionServices
        End Get
    End Property

    Public ReadOnly Property ActionServiceHandler() As ActionServiceHandler
        Get
            Return _actionServiceHandler
        End Get
    End Property

    ''' <summary>
    ''' "group/id" or a bare id searched in every group; Nothing when not found.
    ''' </summary>
    Public Function GetFact(ByVal longFactId As String) As IFact
        Return _factGroups.GetFact(longFactId)
    End Function

    ''' <summary>
    ''' Runs every trigger whose FactID is the changed fact, as "group/id" or as the bare id.
    ''' </summary>
    Public Sub NotifyFactChanged(ByVal sender As Object, ByVal e As FactChangedEventArgs)
        If e.Item Is Nothing OrElse _triggerGroups.Count = 0 Then Return
        Dim service As ActionService = _actionServices("Trigger")
        Dim allTriggers As ITriggerCollection = _triggerGroups(TriggerGroupsUnion.ALLGROUPS)
        Dim ids As New List(Of String)
        If e.GroupID IsNot Nothing Then ids.Add(ParseLongID.GetLongID(e.GroupID, e.Item.ID))
        ids.Add(e.Item.ID)
        For Each id As String In ids
            Dim found As ITrigger() = allTriggers.Items(id)
            If found Is Nothing Then Continue For
            For Each trigger As ITrigger In found
                service.Process(trigger)
            Next
        Next
    End Sub

End Class
