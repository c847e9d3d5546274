' Turns a sequence of parsed document states into source lines for test assertions. Each visit
' appends two lines for the current index: one compares the state's MatchContent with double
' quotes stripped, and one checks its type against the concrete state class for that visit. The
' index then advances. All visit methods share the index, so states must be visited in list order
' for each line to point at the matching entry of the parent object's docStates. TestPlanString
' joins the lines for output.
Imports System.Text
Imports Renvetro.TSD.Interfaces
Namespace Visitor
    Public Class StateTestPlanFormationVisitor
        Implements IDocStateVisitor
        ''' <summary>
        ''' Position of the next state in the parent's docStates; it starts at 0 to match zero-based
        ''' indexing.
        ''' </summary>
        Private _index As Integer
        Private _testPlan As List(Of String)
        ''' <summary>
        ''' Variable name written into each assertion; for example, "doc" gives "doc.docStates(0)".
        ''' </summary>
        Private _parentObjectName As String
        Public Sub New(ByVal parentObjName As String)

            _index = 0
            _testPlan = New List(Of String)
            _parentObjectName = parentObjName
        End Sub
        Public ReadOnly Property TestPlanString() As String
            Get
                Dim builder As New StringBuilder
                For Each plan As String In _testPlan
                    ' Every line, including the last, ends with CRLF, and an empty plan gives an
                    ' empty string.
                    builder.Append(plan + vbCrLf)
                Next
                Return builder.ToString
            End Get
        End Property
        Public ReadOnly Property TestPlan() As List(Of String)
            Get
                ' This is the live list rather than a copy, so lines added by later visits appear
                ' in it.
                Return _testPlan
            End Get
        End Property

        Function visitAttributeState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitAttributeState
            ' With parentObjName "doc", index 0 and MatchContent class="a", this yields
            ' Assert.IsTrue(doc.docStates(0).MatchContent="class=a"); quotes are removed so they
            ' cannot end the generated string literal early.
            _testPlan.Add("Assert.IsTrue(" + _parentObjectName + ".docStates(" _
                + _index.ToString + ").MatchContent=""" + docState.MatchContent.Replace("""", "") + """)")
            ' FullName gives the namespace-qualified class name, so the generated check names the
            ' type without ambiguity.
            _testPlan.Add("Assert.IsTrue(typeof(" + _parentObjectName + ".docStates(" _
               + _index.ToString + ")) is " + GetType(Entity.DocStateEntity.AttributeState).FullName.ToString + ")")
            ' The index is incremented only after both lines are added, so they share one index.
            ' No value is assigned, so the function returns False.
            _index += 1
        End Function

        ''' <summary>
        ''' Uses the same two-line pattern as visitAttributeState, checked against CloseTagState.
        ''' </summary>
        Function visitCloseTagState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitCloseTagState
            _testPlan.Add("Assert.IsTrue(" + _parentObjectName + ".docStates(" _
             + _index.ToString + ").MatchContent=""" + docState.MatchContent.Replace("""", "") + """)")

            _testPlan.Add("Assert.IsTrue(typeof(" + _parentObjectName + ".docStates(" _
             + _index.ToString + ")) is " + GetType(Entity.DocStateEntity.CloseTagState).FullName.ToString + ")")
            _index += 1
        End Function

        Function visitContentState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitContentState
            _testPlan.Add("Assert.IsTrue(" + _parentObjectName + ".docStates(" _
              + _index.ToString + ").MatchContent=""" + docState.MatchContent.Replace("""", "") + """)")

            _testPlan.Add("Assert.IsTrue(typeof(" + _parentObjectName + ".docStates(" _
             + _index.ToString + ")) is " + GetType(Entity.DocStateEntity.ContentState).FullName.ToString + ")")
            _index += 1

        End Function

        Function visitEndCloseTagState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitEndCloseTagState
            _testPlan.Add("Assert.IsTrue(" + _parentObjectName + ".docStates(" _
            + _index.ToString + ").MatchContent=""" + docState.MatchContent.Replace("""", "") + """)")

            _testPlan.Add("Assert.IsTrue(typeof(" + _parentObjectName + ".docStates(" _
             + _index.ToString + ")) is " + GetType(Entity.DocStateEntity.EndCloseTagState).FullName.ToString + ")")
            _index += 1

        End Function

        Function visitOpenTagState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitOpenTagState
            _testPlan.Add("Assert.IsTrue(" + _parentObjectName + ".docStates(" _
              + _index.ToString + ").MatchContent=""" + docState.MatchContent.Replace("""", "") + """)")

            _testPlan.Add("Assert.IsTrue(typeof(" + _parentObjectName + ".docStates(" _
             + _index.ToString + ")) is " + GetType(Entity.DocStateEntity.OpenTagState).FullName.ToString + ")")
            _index += 1

        End Function

        Function visitStartCloseTagState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitStartCloseTagState
            _testPlan.Add("Assert.IsTrue(" + _parentObjectName + ".docStates(" _
              + _index.ToString + ").MatchContent=""" + docState.MatchContent.Replace("""", "") + """)")

            _testPlan.Add("Assert.IsTrue(typeof(" + _parentObjectName + ".docStates(" _
             + _index.ToString + ")) is " + GetType(Entity.DocStateEntity.StartCloseTagState).FullName.ToString + ")")
            _index += 1

        End Function

        ''' <summary>
        ''' The start-document state takes an index too, so when it is visited first it is
        ''' docStates(0) and later states begin at 1.
        ''' </summary>
        Function visitStartDocumentState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitStartDocumentState
            _testPlan.Add("Assert.IsTrue(" + _parentObjectName + ".docStates(" _
              + _index.ToString + ").MatchContent=""" + docState.MatchContent.Replace("""", "") + """)")

            _testPlan.Add("Assert.IsTrue(typeof(" + _parentObjectName + ".docStates(" _
             + _index.ToString + ")) is " + GetType(Entity.DocStateEntity.StartDocumentState).FullName.ToString + ")")
            _index += 1
        End Function

        ''' <summary>
        ''' Tag-name states follow the same pattern, typed as TagNameState.
        ''' </summary>
        Function visitTagNameState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitTagNameState
            _testPlan.Add("Assert.IsTrue(" + _parentObjectName + ".docStates(" _
              + _index.ToString + ").MatchContent=""" + docState.MatchContent.Replace("""", "") + """)")

            _testPlan.Add("Assert.IsTrue(typeof(" + _parentObjectName + ".docStates(" _
             + _index.ToString + ")) is " + GetType(Entity.DocStateEntity.TagNameState).FullName.ToString + ")")
            _index += 1

        End Function
    End Class
End Namespace
