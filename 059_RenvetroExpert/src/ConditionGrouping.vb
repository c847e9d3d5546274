Imports System.Xml.Serialization
Imports Renvetro.Fact

''' <summary>
''' True when the value of Fact is one of the values in Group (ConditionGroupingService). With
''' ParseLongId set, the fact is reported by GetFactIDs, so the conditions are evaluated again
''' when it changes.
''' </summary>
Public Class ConditionGrouping
    Inherits Condition

    ''' <summary>
    ''' The fact whose current Value is tested against the members of _group.
    ''' </summary>
    Private _fact As ISimpleFact
    Private _parseLongId As ParseLongID
    ''' <summary>
    ''' Candidate values of any type. Each one is compared to the fact's value with CompareValues,
    ''' so how text and numbers match depends on that method.
    ''' </summary>
    Private _group As ArrayList

    ''' <summary>
    ''' Fact, ParseLongId and Group carry XmlIgnore, so XmlSerializer neither reads nor writes them
    ''' and they must be set in code.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fact() As ISimpleFact
        Get
            Return _fact
        End Get
        Set(ByVal value As ISimpleFact)
            _fact = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property ParseLongId() As ParseLongID
        Get
            Return _parseLongId
        End Get
        Set(ByVal value As ParseLongID)
            _parseLongId = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property Group() As ArrayList
        Get
            Return _group
        End Get
        Set(ByVal value As ArrayList)
            _group = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False when the fact or the group is missing or the group is empty. Otherwise it
    ''' scans the group in order and stops at the first member for which CompareValues gives 0. For
    ''' a value of 3 and a group of {1, 3}, the second member matches and the result is True.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal actionServiceHandler As ActionServiceHandler) As Boolean
        If _fact Is Nothing OrElse _group Is Nothing Then Return False
        For Each member As Object In _group
            If CompareValues(_fact.Value, member) = 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The facts passed in are ignored, so the result depends only on the bound Fact.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal facts As IFactCollection, ByVal actionServiceHandler As ActionServiceHandler) As Boolean
        Return Evaluate(actionServiceHandler)
    End Function

    ''' <summary>
    ''' Adds nothing when ParseLongId is unset. If the ID is already in the dictionary, the existing
    ''' entry stays.
    ''' </summary>
    Friend Overrides Sub AddFactIDs(ByVal factIDs As Dictionary(Of String, ParseLongID), ByVal actionServiceHandler As ActionServiceHandler)
        If _parseLongId IsNot Nothing AndAlso Not factIDs.ContainsKey(_parseLongId.ID) Then
            factIDs.Add(_parseLongId.ID, _parseLongId)
        End If
    End Sub

End Class
