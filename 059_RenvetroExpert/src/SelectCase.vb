Imports System.Xml.Serialization
Imports Renvetro.Fact

''' <summary>
''' Cases tried in order; the first true one runs its actions (SelectCaseService). A CaseElse
''' placed last catches the rest.
''' </summary>
<XmlRoot("SelectCase")> _
Public Class SelectCase
    Inherits Action

    Private _actions As New ActionCollection(Of Condition)

    <XmlArray("Actions"), _
    XmlArrayItem(GetType(CompareValueTree), ElementName:="CompareValue"), _
    XmlArrayItem(GetType(CompareFactsTree), ElementName:="CompareFacts"), _
    XmlArrayItem(GetType(CaseElse), ElementName:="CaseElse")> _
    Public Property Actions() As ActionCollection(Of Condition)
        Get
            Return _actions
        End Get
        Set(ByVal value As ActionCollection(Of Condition))
            _actions = value
        End Set
    End Property

End Class

''' <summary>
''' The case that is always true.
''' </summary>
<XmlRoot("CaseElse")> _
Public Class CaseElse
    Inherits ConditionActionTree

    Public Overrides Function Evaluate(ByVal actionServiceHandler As ActionServiceHandler) As Boolean
        Return True
    End Function

    Public Overrides Function Evaluate(ByVal facts As IFactCollection, ByVal actionServiceHandler As ActionServiceHandler) As Boolean
        Return True
    End Function

End Class
