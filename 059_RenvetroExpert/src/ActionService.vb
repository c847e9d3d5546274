' Routes action requests to services keyed by action type name. An action raises CallService, and
' the handler stores the result of Process in the event arguments. The base Process finds the
' service registered in the expert model under the request's runtime class name and delegates to
' it. Each subclass handles one family of actions (conditions, grouped conditions, rules,
' select-case blocks, property updates and triggers). Each keeps the handler passed to it, so
' nested actions it evaluates are routed back through the same dispatch. Results come back as
' boxed Booleans or Nothing, depending on the service.
Imports System.Reflection

Public Class ActionService
    Private _expertModel As ExpertModel
    Public ActionServiceHandler As ActionServiceHandler

    Public Sub New(ByVal expertModel As ExpertModel)
        _expertModel = expertModel
        ' Defaults the handler to this instance's own dispatcher. Every subclass constructor
        ' overwrites it right away with the handler it is given.
        ActionServiceHandler = AddressOf NotifyActionServiceRequest
    End Sub

    Public Property ExpertModel() As ExpertModel
        Get
            Return _expertModel
        End Get
        Set(ByVal Value As ExpertModel)
            _expertModel = Value
        End Set
    End Property

    ''' <summary>
    ''' The result goes back by being written into the event arguments, because an event handler has
    ''' no return value.
    ''' </summary>
    Public Sub NotifyActionServiceRequest(ByVal sender As Object, ByVal e As CallServiceEventArgs)
        e.ReturnObject = Process(e.ServiceRequest)
    End Sub

    ''' <summary>
    ''' Dispatch uses the request's runtime class name, so a SetProperty request goes to the service
    ''' stored under "SetProperty". The request must be an Action, or the cast throws
    ''' InvalidCastException.
    ''' </summary>
    Public Overridable Function Process(ByVal RequestInfo As Object) As Object
        Dim requestedAction As Action
        requestedAction = CType(RequestInfo, Action)
        Dim actionName As String = requestedAction.GetType().Name
        Dim service As ActionService = _expertModel.ActionServices.Item(actionName)

        Return service.Process(RequestInfo)

    End Function

End Class

Public Class CallServiceEventArgs
    Inherits EventArgs
    Private _serviceRequest As Object
    Private _context As Object
    Private _returnObject As Object

    ''' <summary>
    ''' Neither constructor sets Context, so it stays Nothing until assigned.
    ''' </summary>
    Public Sub New()
        _serviceRequest = Nothing
        _returnObject = Nothing
    End Sub

    Public Sub New(ByVal serviceRequest As Object)
        _serviceRequest = serviceRequest
        _returnObject = Nothing
    End Sub

    Public Property ServiceRequest() As Object
        Get
            Return _serviceRequest
        End Get
        Set(ByVal Value As Object)
            _serviceRequest = Value
        End Set
    End Property

    ''' <summary>
    ''' The handling service writes this. It stays Nothing for services that return nothing, such as
    ''' property updates and triggers.
    ''' </summary>
    Public Property ReturnObject() As Object
        Get
            Return _returnObject
        End Get
        Set(ByVal Value As Object)
            _returnObject = Value
        End Set
    End Property

    Public Property Context() As Object
        Get
            Return _context
        End Get
        Set(ByVal Value As Object)
            _context = Value
        End Set
    End Property

End Class

'=================================================================================================
#Region "GroupingConditions"
''' <summary>
''' Evaluates a condition group and, when it holds, runs its child actions. Returns the Boolean
''' outcome.
''' </summary>
Public Class ConditionGroupingService
    Inherits ActionService
    Public Sub New(ByVal expertModel As ExpertModel, ByVal actionServiceHandler As ActionServiceHandler)
        MyBase.New(expertModel)
        Me.ActionServiceHandler = actionServiceHandler
    End Sub
    Public Overrides Function Process(ByVal RequestInfo As Object) As Object
        Dim currentCondition As Condition = CType(RequestInfo, Condition)
        Dim returnValue As Boolean = currentCondition.Evaluate(Me.ActionServiceHandler)
        ' Children run only after a True evaluation and only for ConditionActionTree instances;
        ' any other Condition just reports its result.
        If returnValue AndAlso TypeOf currentCondition Is ConditionActionTree Then
            CType(currentCondition, ConditionActionTree).ProcessChildren(ActionServiceHandler)
        End If
        Return returnValue

    End Function
End Class
#End Region

#Region "Conditions"
''' <summary>
''' Evaluates single conditions, choosing which fact collections each one sees, and runs tree
''' children when the condition holds.
''' </summary>
Public Class ConditionService
    Inherits ActionService
    Public Sub New(ByVal expertModel As ExpertModel, ByVal actionServiceHandler As ActionServiceHandler)
        MyBase.New(expertModel)
        Me.ActionServiceHandler = actionServiceHandler
    End Sub

    ''' <summary>
    ''' A Nothing group on either side widens that side to the union of all fact groups. Example:
    ''' FactGroup "A" with FactGroup2 Nothing compares facts from group A against facts from every
    ''' group.
    ''' </summary>
    Private Function ProcessCompareFacts(ByVal currentCondition As Condition) As Boolean
        Dim factComparison As CompareFacts = CType(currentCondition, CompareFacts)
        ' Note: null means ALL fact groups
        If factComparison.FactGroup Is Nothing And factComparison.FactGroup2 Is Nothing Then
            Return factComparison.Evaluate(ExpertModel.FactGroups(Renvetro.Fact.FactGroupsUnion.ALLGROUPS), ExpertModel.FactGroups(Renvetro.Fact.FactGroupsUnion.ALLGROUPS), ActionServiceHandler)
        ElseIf factComparison.FactGroup Is Nothing Then
            Return factComparison.Evaluate(ExpertModel.FactGroups(Renvetro.Fact.FactGroupsUnion.ALLGROUPS), ExpertModel.FactGroups.Item(factComparison.FactGroup2), ActionServiceHandler)
        ElseIf factComparison.FactGroup2 Is Nothing Then
            Return factComparison.Evaluate(ExpertModel.FactGroups(factComparison.FactGroup), ExpertModel.FactGroups(Renvetro.Fact.FactGroupsUnion.ALLGROUPS), ActionServiceHandler)
        Else
            Return factComparison.Evaluate(ExpertModel.FactGroups(factComparison.FactGroup), ExpertModel.FactGroups(factComparison.FactGroup2), ActionServiceHandler)
        End If

    End Function

    ''' <summary>
    ''' Finds the rule named by RuleID, in the given group or across all groups when RuleGroup is
    ''' Nothing, and returns that rule's evaluation.
    ''' </summary>
    Private Function PreprocessForEvaluateRule(ByVal currentCondition As Condition) As Boolean
        Dim ruleEvaluation As EvaluateRule
        Dim foundRule As Rule = Nothing

        'Find the rule to be tested; call the rule to evaluate its conditions
        ruleEvaluation = DirectCast(currentCondition, EvaluateRule)
        If ruleEvaluation.RuleGroup Is Nothing Then
            ' The all-groups union returns Nothing for an unknown ID, and that case is handled
            ' below.
            foundRule = CType(ExpertModel.RuleGroups(RuleGroupsUnion.ALLGROUPS)(ruleEvaluation.RuleID), Rule)
        ElseIf ExpertModel.RuleGroups.Contains(ruleEvaluation.RuleGroup) Then
            foundRule = CType(ExpertModel.RuleGroups(ruleEvaluation.RuleGroup)(ruleEvaluation.RuleID), Rule)
        Else
            ' Return Nothing in a Boolean function yields False, so an unknown group or a missing
            ' rule makes the condition fail rather than throw.
            Return Nothing
        End If
        ' rule may not exist yet (is incomplete?)
        If foundRule Is Nothing Then Return Nothing

        Return foundRule.Evaluate(ActionServiceHandler)

    End Function

    ''' <summary>
    ''' Chooses the fact scope by kind of condition. CompareFacts and EvaluateRule have their own
    ''' paths, a ConditionCollection gets Nothing as its fact collection, and any other condition is
    ''' scoped by its optional FactGroup property.
    ''' </summary>
    Public Overrides Function Process(ByVal RequestInfo As Object) As Object
        Dim currentCondition As Condition = CType(RequestInfo, Condition)
        Dim returnValue As Boolean

        If TypeOf currentCondition Is CompareFacts Then
            returnValue = ProcessCompareFacts(currentCondition)
        ElseIf TypeOf currentCondition Is EvaluateRule Then
            returnValue = PreprocessForEvaluateRule(currentCondition)
        ElseIf TypeOf currentCondition Is ConditionCollection Then
            Dim factGroupCollection As Renvetro.Fact.IFactCollection = Nothing
            returnValue = currentCondition.Evaluate(factGroupCollection, Me.ActionServiceHandler)
        Else
            Dim factGroupCollection As Renvetro.Fact.IFactCollection
            ' FactGroup is read by reflection, so any condition class can opt into group scoping
            ' by declaring a property of that name. A missing property or a Nothing value means
            ' all groups, and any other value must convert to String.
            Dim prop As PropertyInfo = currentCondition.GetType.GetProperty("FactGroup")
            If prop Is Nothing Then
                factGroupCollection = ExpertModel.FactGroups(Renvetro.Fact.FactGroupsUnion.ALLGROUPS)
            Else
                Dim fg As Object = prop.GetValue(currentCondition, Nothing)
                If fg Is Nothing Then
                    factGroupCollection = ExpertModel.FactGroups(Renvetro.Fact.FactGroupsUnion.ALLGROUPS)
                Else
                    factGroupCollection = ExpertModel.FactGroups(CType(fg, String))
                End If
            End If

            returnValue = currentCondition.Evaluate(factGroupCollection, Me.ActionServiceHandler)
        End If
        ' Tree children run only on True, after whichever branch above produced the result.
        If returnValue AndAlso TypeOf currentCondition Is ConditionActionTree Then
            CType(currentCondition, ConditionActionTree).ProcessChildren(ActionServiceHandler)
        End If
        Return returnValue


    End Function
End Class
#End Region

#Region "Rule"
''' <summary>
''' Answers a GetEvaluateRuleFactIDs request with the fact IDs used by the referenced rule's
''' conditions, or Nothing when the long rule ID matches no rule.
''' </summary>
Public Class EvaluateRuleGetFactIDsService
    Inherits ActionService
    Public Sub New(ByVal expertModel As ExpertModel, ByVal actionServiceHandler As ActionServiceHandler)
        MyBase.New(expertModel)
        Me.ActionServiceHandler = actionServiceHandler
    End Sub
    Public Overrides Function Process(ByVal RequestInfo As Object) As Object
        Dim ruleEvaluation As EvaluateRule = CType(RequestInfo, GetEvaluateRuleFactIDs).EvaluateRule
        ' GetRule returns Nothing rather than throwing when either the group or the rule is
        ' unknown.
        Dim foundRule As Rule = CType(ExpertModel.RuleGroups.GetRule(ruleEvaluation.LongRuleID), Rule)
        If foundRule Is Nothing Then Return Nothing
        Return foundRule.Conditions.GetFactIDs
    End Function

End Class

''' <summary>
''' Evaluates IRule requests through the shared handler.
''' </summary>
Public Class RuleService
    Inherits ActionService
    Public Sub New(ByVal expertModel As ExpertModel, ByVal actionServiceHandler As ActionServiceHandler)
        MyBase.New(expertModel)
        Me.ActionServiceHandler = actionServiceHandler
    End Sub
    Public Overrides Function Process(ByVal RequestInfo As Object) As Object
        If TypeOf RequestInfo Is IRule Then
            Return CType(RequestInfo, IRule).Evaluate(ActionServiceHandler)
        End If
        ' A request that is not an IRule counts as satisfied.
        Return True
    End Function

End Class
#End Region

#Region "Select Case"
''' <summary>
''' Runs a SelectCase: tries each case in order and stops at the first one whose service reports
''' True.
''' </summary>
Public Class SelectCaseService
    Inherits ActionService
    Public Sub New(ByVal expertModel As ExpertModel, ByVal actionServiceHandler As ActionServiceHandler)
        MyBase.New(expertModel)
        Me.ActionServiceHandler = actionServiceHandler
    End Sub
    Public Overrides Function Process(ByVal RequestInfo As Object) As Object
        ' The Condition is a Case and the Action is the Action for that case performed after the selection
        ' Evaluate each item based on its condition
        Dim returnValue As Boolean = False
        Dim serviceName As String
        Dim selectCaseAction As SelectCase = CType(RequestInfo, SelectCase)
        ' Evaluate until the first one is found
        For Each item As Condition In selectCaseAction.Actions
            serviceName = item.GetType.Name()
            Dim service As ActionService = ExpertModel.ActionServices.Item(serviceName)
            ' The service result is converted to Boolean, so Nothing counts as False. Example: for
            ' cases that return False, True, True, the loop stops after the second case, the third
            ' is never processed, and the result is True.
            If service.Process(item) Then
                returnValue = True
                Exit For
            End If
        Next
        ' False means no case matched.
        Return returnValue
    End Function
End Class
#End Region

#Region "SetProperty"
''' <summary>
''' Applies a SetProperty action: finds the target fact, assigns the named property by reflection
''' and saves the fact.
''' </summary>
Public Class SetPropertyService
    Inherits ActionService
    Public Sub New(ByVal expertModel As ExpertModel, ByVal actionServiceHandler As ActionServiceHandler)
        MyBase.New(expertModel)
        Me.ActionServiceHandler = actionServiceHandler
    End Sub
    Public Overrides Function Process(ByVal RequestInfo As Object) As Object
        Dim propertyAction As SetProperty = CType(RequestInfo, SetProperty)
        Dim targetFact As Renvetro.Fact.IFact = Nothing
        ' Set the property
        If propertyAction.FactGroup Is Nothing Then
            ' A Nothing FactGroup looks the fact up across all groups.
            targetFact = ExpertModel.FactGroups(Renvetro.Fact.FactGroupsUnion.ALLGROUPS)(propertyAction.FactId)
        Else
            targetFact = ExpertModel.FactGroups(propertyAction.FactGroup)(propertyAction.FactId)
        End If
        If targetFact IsNot Nothing Then
            Dim property_ As PropertyInfo = targetFact.GetType().GetProperty(propertyAction.PropertyName)
            If property_ IsNot Nothing Then
                ' An unknown property name is skipped silently. The value must already be
                ' assignable to the property's type, or SetValue throws.
                property_.SetValue(targetFact, propertyAction.Value, Nothing)
            End If
            ' Saving runs even when the property was not found. Editable facts save themselves;
            ' any other fact is saved through the same group collection it was found in.
            If TypeOf targetFact Is Renvetro.Fact.IEditableFact Then
                CType(targetFact, Renvetro.Fact.IEditableFact).Save()
            Else
                If propertyAction.FactGroup Is Nothing Then
                    ExpertModel.FactGroups(Renvetro.Fact.FactGroupsUnion.ALLGROUPS).Save(targetFact)
                Else
                    ExpertModel.FactGroups(propertyAction.FactGroup).Save(targetFact)
                End If
            End If
        End If
        ' Callers get no success flag.
        Return Nothing
    End Function
End Class
#End Region

#Region "Trigger"
''' <summary>
''' Runs a trigger's actions, for a Trigger passed directly or for one referenced by a
''' PerformTrigger. When the trigger has a rule, that rule must hold first.
''' </summary>
Public Class TriggerService
    Inherits ActionService
    Public Sub New(ByVal expertModel As ExpertModel, ByVal actionServiceHandler As ActionServiceHandler)
        MyBase.New(expertModel)
        Me.ActionServiceHandler = actionServiceHandler
    End Sub

    Public Overrides Function Process(ByVal RequestInfo As Object) As Object

        Dim targetTrigger As Trigger
        If TypeOf RequestInfo Is Trigger Then
            targetTrigger = CType(RequestInfo, Trigger)
        Else
            ' Anything that is not a Trigger must be a PerformTrigger, or the cast throws.
            Dim perform As PerformTrigger = CType(RequestInfo, PerformTrigger)
            If perform.TriggerGroup Is Nothing Then
                targetTrigger = CType(ExpertModel.TriggerGroups(TriggerGroupsUnion.ALLGROUPS)(perform.TriggerID), Trigger)
            Else
                targetTrigger = CType(ExpertModel.TriggerGroups(perform.TriggerGroup)(perform.TriggerID), Trigger)
            End If
        End If

        ' If the lookup yields Nothing, the request ends without running anything.
        If targetTrigger IsNot Nothing Then
            ' LongRuleId is Nothing only when both RuleId and RuleGroup are Nothing, and such
            ' triggers run their children unconditionally.
            If targetTrigger.LongRuleId Is Nothing Then
                targetTrigger.ProcessChildren(ActionServiceHandler)
            Else
                ' A new EvaluateRule carries the trigger's group-qualified rule ID, and the
                ' children run only when it evaluates True.
                Dim ruleEvaluation As New EvaluateRule
                ruleEvaluation.LongRuleID = targetTrigger.LongRuleId
                If ruleEvaluation.Evaluate(ActionServiceHandler) Then
                    targetTrigger.ProcessChildren(ActionServiceHandler)
                End If
            End If
        End If

        Return Nothing
    End Function
End Class
#End Region
