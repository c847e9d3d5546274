' Data item that also acts as an expert-system rule: its Qualifiers condition collection decides
' each Evaluate result. A missing collection counts as satisfied, and the fact-collection overload
' also treats an empty one that way. Legacy OtherProperties XML is turned into qualifier
' conditions as it is assigned. Both Serialize overrides drop the legacy collection first, so only
' the converted conditions are written.
Imports Renvetro.Expert
Imports Renvetro.Fact
Imports System.Xml.Serialization

<CLSCompliant(True)> _
Public Class DataItemQualify
    Inherits DataItem
    Implements Expert.IRule
    Implements Expert.IQualifiers

    ''' <summary>
    ''' Both collections start empty, so Evaluate reaches a collection instead of returning early on
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _qualifiers = New ConditionCollection
        _isReady = New ConditionCollection
    End Sub

    Private _qualifiers As Renvetro.Expert.ConditionCollection
    Public Property Qualifiers() As Renvetro.Expert.ConditionCollection Implements Renvetro.Expert.IQualifiers.Qualifiers
        Get
            Return Me._qualifiers
        End Get
        Set(ByVal Value As Renvetro.Expert.ConditionCollection)
            Me._qualifiers = Value
        End Set
    End Property


    Private _isReady As ConditionCollection
    <XmlElement("IsReady")> _
    Public Property IsReady() As ConditionCollection
        Get
            Return _isReady
        End Get
        Set(ByVal Value As ConditionCollection)
            _isReady = Value
        End Set
    End Property


    Private _wasReady As Boolean
    <XmlElement("WasReady")> _
    Public Property WasReady() As Boolean
        Get
            Return _wasReady
        End Get
        Set(ByVal Value As Boolean)
            _wasReady = Value
        End Set
    End Property

    Private _otherPropertiesVB6 As Legacy.OtherPropertyCollection
    <CLSCompliant(False)> _
    <XmlArray("OtherProperties"), XmlArrayItem("Prop")> _
    Public Property OtherPropertiesVB6() As Legacy.OtherPropertyCollection
        Get
            Return _otherPropertiesVB6
        End Get
        Set(ByVal Value As Legacy.OtherPropertyCollection)
            _otherPropertiesVB6 = Value
            ' Qualifiers may have been set to Nothing before this runs, so a collection is created
            ' to append to.
            If _qualifiers Is Nothing Then
                _qualifiers = New ConditionCollection
            End If
            If Not _otherPropertiesVB6 Is Nothing Then
                ' Each legacy item except "instructionsandexamples" becomes a CompareValue
                ' condition on the PlanSettings fact group. For example, item ID "region" with
                ' value "north" adds a condition with LongFactID "PlanSettings/region" and Value
                ' "north". Conditions are appended, so assigning the same collection twice adds
                ' them twice.
                For Each item As Legacy.OtherPropertyItem In Value
                    If item.ID = "instructionsandexamples" Then
                        ' this item is not managed
                    Else
                        Dim prop As New Expert.CompareValue
                        prop.LongFactID = String.Concat("PlanSettings/", item.ID)
                        prop.Value = CType(item.Value, String)
                        Qualifiers.Add(prop)
                    End If
                Next
            End If
        End Set
    End Property


    Public Overrides Sub Serialize(ByRef stream As System.IO.Stream)
        ' Clearing the legacy collection keeps it out of the output, since its content already
        ' lives in Qualifiers; it is also gone from this instance afterwards.
        _otherPropertiesVB6 = Nothing
        MyBase.Serialize(stream)
    End Sub

    Public Overrides Function Serialize() As String
        _otherPropertiesVB6 = Nothing
        Return MyBase.Serialize()
    End Function

    Private Function Evaluate(ByVal fact As Fact.IFact, ByVal actionServiceHandler As Renvetro.Expert.ActionServiceHandler) As Boolean Implements Expert.IEvaluate.Evaluate
        ' Missing qualifiers mean the rule always applies.
        If _qualifiers Is Nothing Then Return True
        Return _qualifiers.Evaluate(fact, actionServiceHandler)
    End Function

    Private Function Evaluate(ByVal facts As Fact.IFactCollection, ByVal actionServiceHandler As Expert.ActionServiceHandler) As Boolean Implements Renvetro.Expert.IEvaluate.Evaluate
        If _qualifiers Is Nothing Then Return True
        ' Only this overload treats an empty collection as satisfied without asking the
        ' collection.
        If _qualifiers.Count = 0 Then Return True
        Return _qualifiers.Evaluate(facts, actionServiceHandler)
    End Function

    Public Function Evaluate(ByVal actionServiceHandler As Renvetro.Expert.ActionServiceHandler) As Boolean Implements Expert.IEvaluate.Evaluate
        If _qualifiers Is Nothing Then Return True
        Return _qualifiers.Evaluate(actionServiceHandler)
    End Function

    ''' <summary>
    ''' Redeclared so that it also implements IRule.ID; reads and writes go straight to the base ID.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides Property [ID]() As String Implements Expert.IRule.ID
        Get
            Return MyBase.ID
        End Get
        Set(ByVal value As String)
            MyBase.ID = value
        End Set
    End Property


End Class
