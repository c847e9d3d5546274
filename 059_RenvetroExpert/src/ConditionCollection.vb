Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports Renvetro.Fact

''' <summary>
''' Conditions joined by Operator (and by default). An empty collection is true. In XML it is an
''' element such as &lt;Evaluate Operator="or"&gt; or &lt;Qualifiers&gt; holding one element per
''' condition, read back through ActionFactory.
''' </summary>
<XmlRoot("Evaluate")> _
Public Class ConditionCollection
    Inherits Condition
    Implements IXmlSerializable
    Implements IEnumerable

    Private _conditions As New List(Of Condition)
    Private _operator As LogicalOperators = LogicalOperators.and

    Public Property [Operator]() As LogicalOperators
        Get
            Return _operator
        End Get
        Set(ByVal value As LogicalOperators)
            _operator = value
        End Set
    End Property

    Public Sub Add(ByVal condition As Condition)
        _conditions.Add(condition)
    End Sub

    Public Sub Clear()
        _conditions.Clear()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return _conditions.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As Condition
        Get
            Return _conditions(index)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _conditions.GetEnumerator
    End Function

    ''' <summary>
    ''' Each condition is evaluated through the handler, so it reads its own fact group.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal facts As IFactCollection, ByVal actionServiceHandler As ActionServiceHandler) As Boolean
        Dim results As New List(Of Boolean)
        For Each condition As Condition In _conditions
            results.Add(condition.Evaluate(actionServiceHandler))
        Next
        Return Combine(results)
    End Function

    Public Overrides Function Evaluate(ByVal fact As IFact, ByVal actionServiceHandler As ActionServiceHandler) As Boolean
        Dim results As New List(Of Boolean)
        For Each condition As Condition In _conditions
            results.Add(condition.Evaluate(fact, actionServiceHandler))
        Next
        Return Combine(results)
    End Function

    ''' <summary>
    ''' and: all true; or: any true; xor: an odd number true; eqv: all alike; not: not all true.
    ''' </summary>
    Private Function Combine(ByVal results As List(Of Boolean)) As Boolean
        If results.Count = 0 Then Return True
        Select Case _operator
            Case LogicalOperators.or
                Return results.Contains(True)
            Case LogicalOperators.xor
                Return results.FindAll(Function(r) r).Count Mod 2 = 1
            Case LogicalOperators.eqv
                Return Not results.Contains(True) OrElse Not results.Contains(False)
            Case LogicalOperators.not
                Return results.Contains(False)
            Case Else
                Return Not results.Contains(False)
        End Select
    End Function

    ''' <summary>
    ''' The facts the conditions read, keyed by fact ID. Rules named by EvaluateRule are asked for
    ''' theirs through the handler; without one they are left out.
    ''' </summary>
    Public Function GetFactIDs(Optional ByVal actionServiceHandler As ActionServiceHandler = Nothing) As Dictionary(Of String, ParseLongID)
        Dim factIDs As New Dictionary(Of String, ParseLongID)
        AddFactIDs(factIDs, actionServiceHandler)
        Return factIDs
    End Function

    Friend Overrides Sub AddFactIDs(ByVal factIDs As Dictionary(Of String, ParseLongID), ByVal actionServiceHandler As ActionServiceHandler)
        For Each condition As Condition In _conditions
            condition.AddFactIDs(factIDs, actionServiceHandler)
        Next
    End Sub

    Public Function GetSchema() As XmlSchema Implements IXmlSerializable.GetSchema
        Return Nothing
    End Function

    Public Sub ReadXml(ByVal reader As XmlReader) Implements IXmlSerializable.ReadXml
        Dim operatorName As String = reader.GetAttribute("Operator")
        If Not String.IsNullOrEmpty(operatorName) Then
            _operator = CType([Enum].Parse(GetType(LogicalOperators), operatorName, True), LogicalOperators)
        End If
        If reader.IsEmptyElement Then
            reader.Read()
            Return
        End If
        Dim factory As New ActionFactory(Nothing, Nothing)
        reader.ReadStartElement()
        reader.MoveToContent()
        While reader.NodeType <> XmlNodeType.EndElement AndAlso Not reader.EOF
            If reader.NodeType = XmlNodeType.Element Then
                Dim condition As Condition = TryCast(factory.Deserialize(reader), Condition)
                If condition IsNot Nothing Then _conditions.Add(condition)
            Else
                reader.Read()
            End If
            reader.MoveToContent()
        End While
        reader.ReadEndElement()
    End Sub

    ''' <summary>
    ''' Each condition is written under its XML root name, so CompareValueTree comes out as
    ''' CompareValue with its Actions.
    ''' </summary>
    Public Sub WriteXml(ByVal writer As XmlWriter) Implements IXmlSerializable.WriteXml
        If _operator <> LogicalOperators.and Then
            writer.WriteAttributeString("Operator", _operator.ToString)
        End If
        Dim noNamespaces As New XmlSerializerNamespaces
        noNamespaces.Add("", "")
        For Each condition As Condition In _conditions
            Dim serializer As New XmlSerializer(condition.GetType)
            serializer.Serialize(writer, condition, noNamespaces)
        Next
    End Sub

End Class
