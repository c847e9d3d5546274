Imports System.Xml.Serialization
Imports Renvetro.Fact

''' <summary>
''' A named set of conditions, written as &lt;Rule ID="x"&gt;&lt;Evaluate&gt;...&lt;/Evaluate&gt;&lt;/Rule&gt;.
''' A rule without conditions is true.
''' </summary>
<XmlRoot("Rule")> _
Public Class Rule
    Inherits Action
    Implements IRule

    Private _id As String
    ''' <summary>
    ''' Starts as an empty collection, so a deserialized or newly built Rule has a collection to
    ''' evaluate even when no Evaluate element was present.
    ''' </summary>
    Private _conditions As New ConditionCollection

    <XmlAttribute("ID")> _
    Public Property ID() As String Implements IRule.ID
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer maps the Evaluate child element onto this collection. Assigning Nothing here
    ''' is what makes the null checks in Evaluate apply.
    ''' </summary>
    <XmlElement("Evaluate")> _
    Public Property Conditions() As ConditionCollection
        Get
            Return _conditions
        End Get
        Set(ByVal value As ConditionCollection)
            _conditions = value
        End Set
    End Property

    ''' <summary>
    ''' Each overload returns True when there is no collection. Otherwise it hands the call to
    ''' ConditionCollection, which decides how the individual conditions combine and what an empty
    ''' collection yields.
    ''' </summary>
    Public Function Evaluate(ByVal actionServiceHandler As ActionServiceHandler) As Boolean Implements IEvaluate.Evaluate
        If _conditions Is Nothing Then Return True
        Return _conditions.Evaluate(actionServiceHandler)
    End Function

    ''' <summary>
    ''' The single fact is passed through unchanged to every condition in the collection.
    ''' </summary>
    Public Function Evaluate(ByVal fact As IFact, ByVal actionServiceHandler As ActionServiceHandler) As Boolean Implements IEvaluate.Evaluate
        If _conditions Is Nothing Then Return True
        Return _conditions.Evaluate(fact, actionServiceHandler)
    End Function

    Public Function Evaluate(ByVal facts As IFactCollection, ByVal actionServiceHandler As ActionServiceHandler) As Boolean Implements IEvaluate.Evaluate
        If _conditions Is Nothing Then Return True
        Return _conditions.Evaluate(facts, actionServiceHandler)
    End Function

End Class
