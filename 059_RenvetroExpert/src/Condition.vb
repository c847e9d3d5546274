Imports Renvetro.Fact

''' <summary>
''' An action that answers True or False. Evaluate(handler) asks the service registered for the
''' condition's type, which picks the fact group and calls one of the other overloads.
''' </summary>
Public MustInherit Class Condition
    Inherits Action
    Implements IEvaluate

    Public Overridable Function Evaluate(ByVal actionServiceHandler As ActionServiceHandler) As Boolean Implements IEvaluate.Evaluate
        ' Without a handler (a model with no expert model) the condition reads no facts.
        If actionServiceHandler Is Nothing Then Return Evaluate(CType(Nothing, IFactCollection), Nothing)
        Dim e As New CallServiceEventArgs(Me)
        actionServiceHandler.Invoke(Me, e)
        Return CBool(e.ReturnObject)
    End Function

    Public Overridable Function Evaluate(ByVal fact As IFact, ByVal actionServiceHandler As ActionServiceHandler) As Boolean Implements IEvaluate.Evaluate
        Return Evaluate(actionServiceHandler)
    End Function

    Public MustOverride Function Evaluate(ByVal facts As IFactCollection, ByVal actionServiceHandler As ActionServiceHandler) As Boolean Implements IEvaluate.Evaluate

    ''' <summary>
    ''' Adds the facts this condition reads, keyed by fact ID.
    ''' </summary>
    Friend Overridable Sub AddFactIDs(ByVal factIDs As Dictionary(Of String, ParseLongID), ByVal actionServiceHandler As ActionServiceHandler)
    End Sub

    Friend Shared Sub AddFactID(ByVal factIDs As Dictionary(Of String, ParseLongID), ByVal groupID As String, ByVal id As String)
        If id IsNot Nothing AndAlso Not factIDs.ContainsKey(id) Then
            factIDs.Add(id, New ParseLongID(groupID, id))
        End If
    End Sub

    ''' <summary>
    ''' Splits "group/id" at the first "/"; a bare id has no group.
    ''' </summary>
    Friend Shared Sub SplitLongID(ByVal longID As String, ByRef groupID As String, ByRef id As String)
        If longID Is Nothing Then
            groupID = Nothing
            id = Nothing
            Return
        End If
        Dim parser As New ParseLongID(longID)
        groupID = parser.GroupID
        id = parser.ID
    End Sub

    Friend Shared Function JoinLongID(ByVal groupID As String, ByVal id As String) As String
        If groupID Is Nothing Then Return id
        Return ParseLongID.GetLongID(groupID, id)
    End Function

    Friend Shared Function GetFact(ByVal facts As IFactCollection, ByVal id As String) As ISimpleFact
        If facts Is Nothing OrElse id Is Nothing OrElse Not facts.Contains(id) Then Return Nothing
        Return facts(id)
    End Function

    ''' <summary>
    ''' The fact's Value, or the named property of the fact when PropertyName is given.
    ''' </summary>
    Friend Shared Function GetFactValue(ByVal fact As ISimpleFact, ByVal propertyName As String) As Object
        If fact Is Nothing Then Return Nothing
        If String.IsNullOrEmpty(propertyName) Then Return fact.Value
        Dim prop As System.Reflection.PropertyInfo = fact.GetType.GetProperty(propertyName)
        If prop Is Nothing Then Return Nothing
        Return prop.GetValue(fact, Nothing)
    End Function

    ''' <summary>
    ''' Brings both values to one kind before comparing: Booleans ("1", "0", "True" and numbers
    ''' count too), numbers, then text without regard to case. Nothing counts as empty text.
    ''' </summary>
    Friend Shared Function CompareValues(ByVal value1 As Object, ByVal value2 As Object) As Integer
        If value1 Is Nothing Then value1 = ""
        If value2 Is Nothing Then value2 = ""
        If TypeOf value1 Is Boolean OrElse TypeOf value2 Is Boolean Then
            Return ToBoolean(value1).CompareTo(ToBoolean(value2))
        End If
        If Not TypeOf value1 Is [Enum] AndAlso Not TypeOf value2 Is [Enum] AndAlso IsNumeric(value1) AndAlso IsNumeric(value2) Then
            Return CDbl(value1).CompareTo(CDbl(value2))
        End If
        Return String.Compare(value1.ToString, value2.ToString, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Shared Function ToBoolean(ByVal value As Object) As Boolean
        If TypeOf value Is Boolean Then Return CBool(value)
        Dim parsed As Boolean
        If Boolean.TryParse(value.ToString, parsed) Then Return parsed
        If IsNumeric(value) Then Return CDbl(value) <> 0
        Return False
    End Function

    Friend Shared Function Test(ByVal [operator] As CompareLogicalOperators, ByVal comparison As Integer) As Boolean
        Select Case [operator]
            Case CompareLogicalOperators.not
                Return comparison <> 0
            Case CompareLogicalOperators.lt
                Return comparison < 0
            Case CompareLogicalOperators.gt
                Return comparison > 0
            Case Else
                Return comparison = 0
        End Select
    End Function

End Class

''' <summary>
''' A condition with actions that run when it is true (see ConditionService).
''' </summary>
Public MustInherit Class ConditionActionTree
    Inherits Condition

    Private _actions As New ActionCollection(Of Action)

    <System.Xml.Serialization.XmlArray("Actions"), _
    System.Xml.Serialization.XmlArrayItem(GetType(PerformTrigger), ElementName:="PerformTrigger"), _
    System.Xml.Serialization.XmlArrayItem(GetType(CaseElse), ElementName:="CaseElse"), _
    System.Xml.Serialization.XmlArrayItem(GetType(CompareValueTree), ElementName:="CompareValue"), _
    System.Xml.Serialization.XmlArrayItem(GetType(SelectCase), ElementName:="SelectCase"), _
    System.Xml.Serialization.XmlArrayItem(GetType(SetProperty), ElementName:="SetProperty"), _
    System.Xml.Serialization.XmlArrayItem(GetType(CompareFactsTree), ElementName:="CompareFacts")> _
    Public Property Actions() As ActionCollection(Of Action)
        Get
            Return _actions
        End Get
        Set(ByVal value As ActionCollection(Of Action))
            _actions = value
        End Set
    End Property

    ''' <summary>
    ''' An empty list is left out of the XML, so a plain condition is written without Actions.
    ''' </summary>
    Public Function ShouldSerializeActions() As Boolean
        Return _actions IsNot Nothing AndAlso _actions.Count > 0
    End Function

    Public Sub ProcessChildren(ByVal actionServiceHandler As ActionServiceHandler)
        For Each childAction As Action In Actions
            AddHandler childAction.CallService, actionServiceHandler
            Try
                childAction.Go()
            Finally
                RemoveHandler childAction.CallService, actionServiceHandler
            End Try
        Next
    End Sub

End Class
