Imports Renvetro.Expert
Imports Renvetro.Fact
Imports Xunit

Public Class ExpertModelTests

    ' Facts, rules and triggers as a document loads them: plan settings as a fact group, rules
    ' and triggers read from their XML.
    Private Shared Function CreateModel() As ExpertModel
        Dim model As New ExpertModel
        ' A group ahead of the settings, so bare ids are searched past it.
        model.FactGroups.Add(New FactCollection("PlanInfo") From {New TestFact("Title", "Plan")})
        Dim settings As New FactCollection("PlanSettings")
        settings.Add(New TestFact("Country", "USA"))
        settings.Add(New TestFact("Employees", 12))
        ' Currency starts empty; only the SetCurrency trigger fills it.
        settings.Add(New TestFact("Currency", Nothing))
        settings.Add(New TestFact("Started", False))
        model.FactGroups.Add(settings)

        ' Big is an or of two compares. With the starting facts ("USA" against "usa", and 12 >
        ' 100), the qualifier test expects true, so the Country compare must match across case.
        Dim rule As New Rule
        rule.Deserialize("<Rule ID=""Big""><Evaluate Operator=""or"">" & _
            "<CompareValue FactID=""PlanSettings/Country"" Value=""usa""/>" & _
            "<CompareValue FactID=""PlanSettings/Employees"" Operator=""gt"" Value=""100""/>" & _
            "</Evaluate></Rule>")
        ' The group ID makes the rule's long ID "Qualifiers/Big", the form used by EvaluateRule
        ' and by the Start trigger.
        Dim rules As New TestRules("Qualifiers")
        rules.Add(rule)
        model.RuleGroups.Add(rules)

        ' Watches PlanSettings/Country. USA gives USD and anything else EUR; after either case, it
        ' performs Start.
        Dim trigger As New Trigger
        trigger.Deserialize("<Trigger ID=""SetCurrency"" FactID=""PlanSettings/Country""><Actions>" & _
            "<SelectCase><Actions>" & _
            "<CompareValue FactID=""PlanSettings/Country"" Value=""USA""><Actions>" & _
            "<SetProperty FactID=""PlanSettings/Currency"" PropertyName=""Value"" Value=""USD""/></Actions></CompareValue>" & _
            "<CaseElse><Actions><SetProperty FactID=""PlanSettings/Currency"" PropertyName=""Value"" Value=""EUR""/></Actions></CaseElse>" & _
            "</Actions></SelectCase>" & _
            "<PerformTrigger TriggerID=""Start""/>" & _
            "</Actions></Trigger>")
        Dim start As New Trigger
        ' Start carries RuleID Qualifiers/Big, and ChangedFactRunsItsTrigger shows its action runs
        ' only while that rule holds.
        start.Deserialize("<Trigger ID=""Start"" RuleID=""Qualifiers/Big""><Actions>" & _
            "<SetProperty FactID=""PlanSettings/Started"" PropertyName=""Value"" Value=""True""/></Actions></Trigger>")
        ' The watching trigger sits in the second group, behind one with no match.
        Dim commands As New TestTriggers("Commands")
        commands.Add(start)
        model.TriggerGroups.Add(commands)
        Dim triggers As New TestTriggers("Default")
        triggers.Add(trigger)
        ' Groups keep the order of these Adds, Commands then Default, and the ALLGROUPS test
        ' counts on it.
        model.TriggerGroups.Add(triggers)
        Return model
    End Function

    ''' <summary>
    ''' TestFact.Value is a plain property that raises nothing, so setting it alone runs no trigger.
    ''' The explicit NotifyFactChanged, with action Save and GroupID PlanSettings, is what reaches
    ''' the trigger watching the fact.
    ''' </summary>
    Private Shared Sub ChangeFact(ByVal model As ExpertModel, ByVal id As String, ByVal value As Object)
        Dim fact As IFact = model.GetFact("PlanSettings/" & id)
        fact.Value = value
        Dim e As New FactChangedEventArgs(fact, Nothing, FactChangedAction.Save)
        e.GroupID = "PlanSettings"
        model.NotifyFactChanged(model.FactGroups("PlanSettings"), e)
    End Sub

    <Fact>
    Public Sub QualifiersFollowTheRuleTheyPointTo()
        Dim model As ExpertModel = CreateModel()
        Dim qualifiers As New ConditionCollection
        Dim pointer As New EvaluateRule
        pointer.LongRuleID = "Qualifiers/Big"
        qualifiers.Add(pointer)

        Assert.True(qualifiers.Evaluate(model.ActionServiceHandler))
        ' The keys follow the order in which the rule names its facts, Country then Employees,
        ' without the group prefix.
        Assert.Equal(New String() {"Country", "Employees"}, qualifiers.GetFactIDs(model.ActionServiceHandler).Keys.ToArray())
        model.GetFact("PlanSettings/Country").Value = "France"
        ' "France" misses "usa" and 12 is not over 100, so both operands of the or are false.
        Assert.False(qualifiers.Evaluate(model.ActionServiceHandler))
        ' The bare ID finds Employees in PlanSettings, past PlanInfo; 250 > 100 makes the rule
        ' true again.
        model.GetFact("Employees").Value = 250
        Assert.True(qualifiers.Evaluate(model.ActionServiceHandler))
    End Sub

    <Fact>
    Public Sub ChangedFactRunsItsTrigger()
        Dim model As ExpertModel = CreateModel()
        ' For France, SelectCase falls to CaseElse and sets EUR. Start is performed, but Big is
        ' false (France, 12 employees), so Started stays False.
        ChangeFact(model, "Country", "France")
        Assert.Equal("EUR", model.GetFact("Currency").Value)
        Assert.Equal(False, model.GetFact("Started").Value)

        ChangeFact(model, "Country", "USA")
        Assert.Equal("USD", model.GetFact("Currency").Value)
        ' USA gives USD and makes Big true, so Start sets Started. SetProperty writes the
        ' attribute text, which is why the fact holds the string "True" rather than a Boolean.
        Assert.Equal("True", model.GetFact("Started").Value)
    End Sub

    <Fact>
    Public Sub OperatorsCombineConditions()
        Dim model As ExpertModel = CreateModel()
        Dim conditions As New ConditionCollection
        conditions.Deserialize("<Evaluate Operator=""xor"">" & _
            "<CompareValue FactID=""PlanSettings/Employees"" Operator=""lt"" Value=""20""/>" & _
            "<CompareFacts FactID=""PlanSettings/Country"" FactID2=""PlanSettings/Currency"" Operator=""not""/>" & _
            "<Evaluate Operator=""not""><CompareValue FactID=""PlanSettings/Started"" Value=""0""/></Evaluate>" & _
            "</Evaluate>")
        ' True, True and not(True): an even count, so xor is false.
        Assert.False(conditions.Evaluate(model.ActionServiceHandler))
        ' Worked: 40 < 20 is now false, CompareFacts stays true, and not(Started equals "0") stays
        ' false. That leaves one true operand, an odd count, so xor is true.
        model.GetFact("Employees").Value = 40
        Assert.True(conditions.Evaluate(model.ActionServiceHandler))
    End Sub

    <Fact>
    Public Sub AllGroupsCountFromZeroAcrossTheGroups()
        Dim model As ExpertModel = CreateModel()
        ' ALLGROUPS indexes across groups in the order they were added: Start from Commands is 0,
        ' and SetCurrency from Default is 1.
        Dim triggers As ITriggerCollection = model.TriggerGroups(TriggerGroupsUnion.ALLGROUPS)
        Assert.Equal("Start", triggers(0).ID)
        Assert.Equal("SetCurrency", triggers(1).ID)
        ' There is only one rule group, so Big sits at index 0.
        Assert.Equal("Big", model.RuleGroups(RuleGroupsUnion.ALLGROUPS)(0).ID)
    End Sub

End Class

''' <summary>
''' A fact that only stores ID and Value. Its events are never raised, and its notify and refresh
''' methods do nothing.
''' </summary>
Friend Class TestFact
    Implements IFact

    Public Sub New(ByVal id As String, ByVal value As Object)
        Me.ID = id
        Me.Value = value
    End Sub

    Public Property ID As String Implements IFact.ID
    Public Property Value As Object Implements IFact.Value
    Public Event OnRefresh As OnRefreshHandler Implements IFact.OnRefresh
    Public Event AfterRefresh As AfterRefreshHandler Implements IFact.AfterRefresh
    Public Sub NotifyFactChanged(ByVal sender As Object, ByVal e As FactChangedEventArgs) Implements IFact.NotifyFactChanged
    End Sub
    Public Sub AddHandlerForRefresh() Implements IFact.AddHandlerForRefresh
    End Sub
    Public Sub RemoveHandlerForRefresh() Implements IFact.RemoveHandlerForRefresh
    End Sub
End Class

''' <summary>
''' Rules are keyed by their ID, so KeyedCollection's Add throws on a duplicate ID. The interface's
''' key lookup returns Nothing for an unknown key, where the base indexer would throw. Both
''' interface setters ignore the value, so rules enter only through Add.
''' </summary>
Friend Class TestRules
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, IRule)
    Implements IRuleCollection

    Public Sub New(ByVal id As String)
        Me.ID = id
    End Sub
    Public Property ID As String Implements IRuleCollection.ID
    Protected Overrides Function GetKeyForItem(ByVal item As IRule) As String
        Return item.ID
    End Function
    Private Property ItemAt(ByVal index As Integer) As IRule Implements IRuleCollection.Item
        Get
            Return Me.Items(index)
        End Get
        Set(ByVal value As IRule)
        End Set
    End Property
    Private Property ItemByKey(ByVal key As String) As IRule Implements IRuleCollection.Item
        Get
            Return If(Contains(key), MyBase.Item(key), Nothing)
        End Get
        Set(ByVal value As IRule)
        End Set
    End Property
    Private Function ContainsKey(ByVal key As String) As Boolean Implements IRuleCollection.Contains
        Return Contains(key)
    End Function
End Class

''' <summary>
''' Same keyed shape as TestRules, plus lookup of triggers by the fact they watch.
''' </summary>
Friend Class TestTriggers
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, ITrigger)
    Implements ITriggerCollection

    Public Sub New(ByVal id As String)
        Me.ID = id
    End Sub
    Public Property ID As String Implements ITriggerCollection.ID
    Protected Overrides Function GetKeyForItem(ByVal item As ITrigger) As String
        Return item.ID
    End Function
    Private Property ItemAt(ByVal index As Integer) As ITrigger Implements ITriggerCollection.Item
        Get
            Return Me.Items(index)
        End Get
        Set(ByVal value As ITrigger)
        End Set
    End Property
    Private Property ItemByKey(ByVal key As String) As ITrigger Implements ITriggerCollection.Item
        Get
            Return If(Contains(key), MyBase.Item(key), Nothing)
        End Get
        Set(ByVal value As ITrigger)
        End Set
    End Property
    ''' <summary>
    ''' Returns every trigger whose LongFactId equals the given long ID exactly, as an array that is
    ''' empty when none match.
    ''' </summary>
    Private ReadOnly Property ByFact(ByVal factId As String) As ITrigger() Implements ITriggerCollection.Items
        Get
            Return Me.Where(Function(t) t.LongFactId = factId).ToArray()
        End Get
    End Property
    ''' <summary>
    ''' Joins group and ID with a slash, so ("Country", "PlanSettings") asks for
    ''' "PlanSettings/Country".
    ''' </summary>
    Private ReadOnly Property ByFact(ByVal factId As String, ByVal factGroup As String) As ITrigger() Implements ITriggerCollection.Items
        Get
            Return ByFact(factGroup & "/" & factId)
        End Get
    End Property
    Private Function ContainsKey(ByVal key As String) As Boolean Implements ITriggerCollection.Contains
        Return Contains(key)
    End Function
End Class
