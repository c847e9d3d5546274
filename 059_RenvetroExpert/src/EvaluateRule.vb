Imports System.Xml.Serialization
Imports Renvetro.Fact

''' <summary>
''' A condition that is true when the rule it names is true. Written as
''' &lt;EvaluateRule RuleID="Qualifiers/Sales/12"/&gt;: the part before the first "/" is the rule group.
''' </summary>
<XmlRoot("EvaluateRule")> _
Public Class EvaluateRule
    Inherits Condition

    Private _ruleGroup As String
    Private _ruleID As String

    <XmlIgnore()> _
    Public Property RuleGroup() As String
        Get
            Return _ruleGroup
        End Get
        Set(ByVal value As String)
            _ruleGroup = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property RuleID() As String
        Get
            Return _ruleID
        End Get
        Set(ByVal value As String)
            _ruleID = value
        End Set
    End Property

    <XmlAttribute("RuleID")> _
    Public Property LongRuleID() As String
        Get
            Return JoinLongID(_ruleGroup, _ruleID)
        End Get
        Set(ByVal value As String)
            SplitLongID(value, _ruleGroup, _ruleID)
        End Set
    End Property

    ''' <summary>
    ''' The rule is found and evaluated by the service, whatever facts are given.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal facts As IFactCollection, ByVal actionServiceHandler As ActionServiceHandler) As Boolean
        Return Evaluate(actionServiceHandler)
    End Function

    Friend Overrides Sub AddFactIDs(ByVal factIDs As Dictionary(Of String, ParseLongID), ByVal actionServiceHandler As ActionServiceHandler)
        If actionServiceHandler Is Nothing Then Return
        Dim e As New CallServiceEventArgs(New GetEvaluateRuleFactIDs(Me))
        actionServiceHandler.Invoke(Me, e)
        Dim ruleFactIDs As Dictionary(Of String, ParseLongID) = TryCast(e.ReturnObject, Dictionary(Of String, ParseLongID))
        If ruleFactIDs Is Nothing Then Return
        For Each pair As KeyValuePair(Of String, ParseLongID) In ruleFactIDs
            If Not factIDs.ContainsKey(pair.Key) Then factIDs.Add(pair.Key, pair.Value)
        Next
    End Sub

End Class

''' <summary>
''' Request for the fact IDs read by the rule an EvaluateRule names (EvaluateRuleGetFactIDsService).
''' </summary>
Public Class GetEvaluateRuleFactIDs
    Inherits Action

    Private _evaluateRule As EvaluateRule

    Public Sub New()
    End Sub

    Public Sub New(ByVal evaluateRule As EvaluateRule)
        _evaluateRule = evaluateRule
    End Sub

    Public Property EvaluateRule() As EvaluateRule
        Get
            Return _evaluateRule
        End Get
        Set(ByVal value As EvaluateRule)
            _evaluateRule = value
        End Set
    End Property

End Class
