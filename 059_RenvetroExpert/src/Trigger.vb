' Models a trigger as an XML-serializable action with an ID, an optional fact reference, an
' optional rule reference and a list of child actions. Group and ID pairs are stored separately
' but serialized as single FactID and RuleID attributes in "group/id" form, and split again on
' load. ProcessChildren runs the children in order, with the caller's handler attached to each one
' only for the length of its own Go call.
Imports System
Imports System.Runtime.CompilerServices
Imports System.Xml
Imports System.Xml.Serialization

<XmlRoot("Trigger")> _
Public Class Trigger
    Inherits Action
    Implements ITrigger

    Private _ID As String
    ''' <summary>
    ''' Created in the constructor, so a trigger with no Actions element still has an empty list.
    ''' </summary>
    Private _actions As ActionCollection(Of Action)
    Private _factID As String
    Private _factGroup As String
    Private _ruleID As String
    Private _ruleGroup As String

    Public Sub New()
        _actions = New ActionCollection(Of Action)
    End Sub

    <XmlAttribute("ID")> _
    Public Property ID() As String Implements ITrigger.ID
        Get
            Return _ID
        End Get
        Set(ByVal Value As String)
            _ID = Value
        End Set
    End Property

    ''' <summary>
    ''' Each element name maps to one concrete type. CompareValue and CompareFacts elements
    ''' deserialize to their Tree variants.
    ''' </summary>
    <XmlArray("Actions"), _
    XmlArrayItem(GetType(PerformTrigger), ElementName:="PerformTrigger"), _
    XmlArrayItem(GetType(CaseElse), ElementName:="CaseElse"), _
    XmlArrayItem(GetType(CompareValueTree), ElementName:="CompareValue"), _
    XmlArrayItem(GetType(SelectCase), ElementName:="SelectCase"), _
    XmlArrayItem(GetType(SetProperty), ElementName:="SetProperty"), _
    XmlArrayItem(GetType(Action)), _
    XmlArrayItem(GetType(CompareFactsTree), ElementName:="CompareFacts")> _
    Public Property Actions() As ActionCollection(Of Action)
        Get
            Return _actions
        End Get
        Set(ByVal AValue As ActionCollection(Of Action))
            _actions = AValue
        End Set
    End Property

    <XmlIgnore()> _
    Public Property FactId() As String Implements ITrigger.FactId
        Get
            Return _factID
        End Get
        Set(ByVal AValue As String)
            _factID = AValue
        End Set
    End Property

    <XmlIgnore()> _
        Public Property FactGroup() As String Implements ITrigger.FactGroup
        Get
            Return _factGroup
        End Get
        Set(ByVal AValue As String)
            _factGroup = AValue
        End Set
    End Property
    ''' <summary>
    ''' Serialized form of the fact reference; FactGroup and FactId themselves are XmlIgnore.
    ''' </summary>
    <XmlAttribute("FactID")> _
    Public Property LongFactId() As String Implements ITrigger.LongFactId
        Get

            If FactGroup IsNot Nothing Then
                Return FactGroup & "/" & FactId
            Else
                Return FactId
            End If
        End Get
        Set(ByVal AValue As String)
            ' Splitting into at most two pieces keeps any further slashes in the ID. Example:
            ' "A/B/C" gives group "A" and ID "B/C", and "F1" gives group Nothing and ID "F1".
            Dim pieces() As String = AValue.Split("/".ToCharArray, 2)
            Dim piecesUBound As Integer = pieces.GetUpperBound(0)
            Select Case piecesUBound
                Case 1
                    FactGroup = pieces(0)
                    FactId = pieces(1)
                Case Else
                    FactGroup = Nothing
                    FactId = pieces(0)
            End Select

        End Set
    End Property

    <XmlIgnore()> _
    Public Property RuleId() As String Implements ITrigger.RuleId
        Get
            Return _ruleID
        End Get
        Set(ByVal AValue As String)
            _ruleID = AValue
        End Set
    End Property

    <XmlIgnore()> _
        Public Property RuleGroup() As String Implements ITrigger.RuleGroup
        Get
            Return _ruleGroup
        End Get
        Set(ByVal AValue As String)
            _ruleGroup = AValue
        End Set
    End Property
    ''' <summary>
    ''' Serialized form of the rule reference, split by the same rule as LongFactId. TriggerService
    ''' treats a Nothing value as no gating rule.
    ''' </summary>
    <XmlAttribute("RuleID")> _
    Public Property LongRuleId() As String Implements ITrigger.LongRuleId
        Get

            ' Returns Nothing only when both parts are Nothing; a group with no ID yields
            ' "group/".
            If RuleGroup IsNot Nothing Then
                Return RuleGroup & "/" & RuleId
            Else
                Return RuleId
            End If
        End Get
        Set(ByVal AValue As String)
            Dim pieces() As String = AValue.Split("/".ToCharArray, 2)
            Dim piecesUBound As Integer = pieces.GetUpperBound(0)
            Select Case piecesUBound
                Case 1
                    RuleGroup = pieces(0)
                    RuleId = pieces(1)
                Case Else
                    RuleGroup = Nothing
                    RuleId = pieces(0)
            End Select

        End Set
    End Property

    ''' <summary>
    ''' The handler is attached just before each child's Go and removed in Finally, so repeated runs
    ''' never stack duplicate subscriptions. An exception from one child still removes its handler
    ''' before it propagates, and the later children are then skipped.
    ''' </summary>
    Public Sub ProcessChildren(ByVal actionServiceHandler As ActionServiceHandler)
        Dim childAction As Action
        For Each childAction In Actions
            AddHandler childAction.CallService, actionServiceHandler
            Try
                childAction.Go()
            Finally
                RemoveHandler childAction.CallService, actionServiceHandler
            End Try
        Next
    End Sub
End Class
