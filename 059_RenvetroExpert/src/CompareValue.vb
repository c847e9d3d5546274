Imports System.Xml.Serialization
Imports Renvetro.Fact

''' <summary>
''' True when a fact's value (or the property named by PropertyName) stands to Value as Operator
''' says: eqv equal, not different, lt less, gt greater. Written as
''' &lt;CompareValue FactID="PlanSettings/x" Value="1"/&gt;.
''' </summary>
<XmlRoot("CompareValue")> _
Public Class CompareValue
    Inherits ConditionActionTree
    Implements ICompareValue

    Private _factGroup As String
    Private _factID As String
    Private _value As String
    Private _propertyName As String
    ''' <summary>
    ''' The operator starts as eqv. With the DefaultValue attribute on Operator, an eqv comparison
    ''' writes no Operator attribute, and an element without one reads back as eqv.
    ''' </summary>
    Private _operator As CompareLogicalOperators = CompareLogicalOperators.eqv

    ''' <summary>
    ''' Group and ID are kept apart in memory but never written on their own; only LongFactID
    ''' reaches the XML, as the FactID attribute.
    ''' </summary>
    <XmlIgnore()> _
    Public Property FactGroup() As String
        Get
            Return _factGroup
        End Get
        Set(ByVal value As String)
            _factGroup = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property FactID() As String
        Get
            Return _factID
        End Get
        Set(ByVal value As String)
            _factID = value
        End Set
    End Property

    <XmlAttribute("FactID")> _
    Public Property LongFactID() As String
        Get
            ' With no group, the bare ID is written, so FactID="x" reads and writes back
            ' unchanged.
            Return JoinLongID(_factGroup, _factID)
        End Get
        Set(ByVal value As String)
            ' Nothing clears both group and ID; any other text is split by ParseLongID into the
            ' two fields.
            SplitLongID(value, _factGroup, _factID)
        End Set
    End Property

    <XmlAttribute("Value")> _
    Public Property Value() As String Implements ICompareValue.Value
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    <XmlAttribute("PropertyName")> _
    Public Property PropertyName() As String Implements ICompareValue.PropertyName
        Get
            Return _propertyName
        End Get
        Set(ByVal value As String)
            _propertyName = value
        End Set
    End Property

    <XmlAttribute("Operator"), System.ComponentModel.DefaultValue(CompareLogicalOperators.eqv)> _
    Public Property [Operator]() As CompareLogicalOperators
        Get
            Return _operator
        End Get
        Set(ByVal value As CompareLogicalOperators)
            _operator = value
        End Set
    End Property

    Public Overrides Function Evaluate(ByVal facts As IFactCollection, ByVal actionServiceHandler As ActionServiceHandler) As Boolean
        ' The lookup uses the ID only, in the collection given. A missing fact reads as Nothing
        ' and compares as empty text. With Value "1" and eqv, "" against "1" is not numeric, so it
        ' falls to text comparison, gives a negative result, and the test is False. A fact value
        ' of True against Value "1" compares as Booleans, with "1" counting as True, so eqv holds.
        Return Test(_operator, CompareValues(GetFactValue(GetFact(facts, _factID), _propertyName), _value))
    End Function

    ''' <summary>
    ''' The given fact is used when it is the one compared; otherwise the fact is looked up.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal fact As IFact, ByVal actionServiceHandler As ActionServiceHandler) As Boolean
        ' A fact with the same ID is taken as it is, whatever its group. Any other fact, or
        ' Nothing, sends the test through Evaluate(handler), which asks the service, or reads no
        ' facts when the handler is Nothing.
        If fact IsNot Nothing AndAlso fact.ID = _factID Then
            Return Test(_operator, CompareValues(GetFactValue(fact, _propertyName), _value))
        End If
        Return Evaluate(actionServiceHandler)
    End Function

    Friend Overrides Sub AddFactIDs(ByVal factIDs As Dictionary(Of String, ParseLongID), ByVal actionServiceHandler As ActionServiceHandler)
        ' Only this condition's own fact is added. AddFactID skips a Nothing ID and keeps the
        ' first entry for an ID already present.
        AddFactID(factIDs, _factGroup, _factID)
    End Sub

End Class

''' <summary>
''' A CompareValue that carries Actions, run when it is true.
''' </summary>
<XmlRoot("CompareValue")> _
Public Class CompareValueTree
    Inherits CompareValue

End Class

''' <summary>
''' Compares two facts, FactID and FactID2, which may sit in different groups. Written as
''' &lt;CompareFacts FactID="g/a" FactID2="h/b" Operator="gt"/&gt;.
''' </summary>
<XmlRoot("CompareFacts")> _
Public Class CompareFacts
    Inherits ConditionActionTree

    Private _factGroup As String
    Private _factID As String
    Private _factGroup2 As String
    Private _factID2 As String
    Private _propertyName As String
    ''' <summary>
    ''' The default is eqv, as in CompareValue, and it is left out of the XML when unchanged.
    ''' </summary>
    Private _operator As CompareLogicalOperators = CompareLogicalOperators.eqv

    <XmlIgnore()> _
    Public Property FactGroup() As String
        Get
            Return _factGroup
        End Get
        Set(ByVal value As String)
            _factGroup = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property FactID() As String
        Get
            Return _factID
        End Get
        Set(ByVal value As String)
            _factID = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property FactGroup2() As String
        Get
            Return _factGroup2
        End Get
        Set(ByVal value As String)
            _factGroup2 = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property FactID2() As String
        Get
            Return _factID2
        End Get
        Set(ByVal value As String)
            _factID2 = value
        End Set
    End Property

    <XmlAttribute("FactID")> _
    Public Property LongFactID() As String
        Get
            Return JoinLongID(_factGroup, _factID)
        End Get
        Set(ByVal value As String)
            SplitLongID(value, _factGroup, _factID)
        End Set
    End Property

    ''' <summary>
    ''' The second fact gets its own group and ID, joined and split the same way as FactID.
    ''' </summary>
    <XmlAttribute("FactID2")> _
    Public Property LongFactID2() As String
        Get
            Return JoinLongID(_factGroup2, _factID2)
        End Get
        Set(ByVal value As String)
            SplitLongID(value, _factGroup2, _factID2)
        End Set
    End Property

    ''' <summary>
    ''' When given, the named property of both facts is compared instead of their values.
    ''' </summary>
    <XmlAttribute("PropertyName")> _
    Public Property PropertyName() As String
        Get
            Return _propertyName
        End Get
        Set(ByVal value As String)
            _propertyName = value
        End Set
    End Property

    <XmlAttribute("Operator"), System.ComponentModel.DefaultValue(CompareLogicalOperators.eqv)> _
    Public Property [Operator]() As CompareLogicalOperators
        Get
            Return _operator
        End Get
        Set(ByVal value As CompareLogicalOperators)
            _operator = value
        End Set
    End Property

    Public Overloads Function Evaluate(ByVal facts As IFactCollection, ByVal facts2 As IFactCollection, ByVal actionServiceHandler As ActionServiceHandler) As Boolean
        Dim value1 As Object = GetFactValue(GetFact(facts, _factID), _propertyName)
        Dim value2 As Object = GetFactValue(GetFact(facts2, _factID2), _propertyName)
        ' PropertyName applies to both sides. A missing fact, or a fact whose type lacks that
        ' property, gives Nothing, which compares as empty text.
        Return Test(_operator, CompareValues(value1, value2))
    End Function

    Public Overrides Function Evaluate(ByVal facts As IFactCollection, ByVal actionServiceHandler As ActionServiceHandler) As Boolean
        ' Both IDs are looked up in the one collection given; reading the second fact from another
        ' group takes the three-argument overload.
        Return Evaluate(facts, facts, actionServiceHandler)
    End Function

    Friend Overrides Sub AddFactIDs(ByVal factIDs As Dictionary(Of String, ParseLongID), ByVal actionServiceHandler As ActionServiceHandler)
        AddFactID(factIDs, _factGroup, _factID)
        ' Two facts with the same ID but different groups give one entry, with the first one's
        ' group, since the dictionary is keyed by ID.
        AddFactID(factIDs, _factGroup2, _factID2)
    End Sub

End Class

''' <summary>
''' This shares the CompareFacts root name, so the tree form writes the same element;
''' ConditionActionTree also maps it to CompareFacts inside Actions.
''' </summary>
<XmlRoot("CompareFacts")> _
Public Class CompareFactsTree
    Inherits CompareFacts

End Class
