' Turns each visited tree node into lines of VB assertion source that pin down its type, depth,
' child count, parent type, and the content and type of every start and end tag state. Each node
' is addressed by a path expression rebuilt from the root and prefixed with the object name given
' to the constructor. Lines accumulate in visit order and can be read as a list or as
' newline-joined text.
Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Entity
Imports System.Text

Namespace Visitor
Public Class TreeTagTestPlanFormationVisitor
    Implements IDocTreeTagVisitor

    Private _index As Integer = 0
    Private _testPlan As New List(Of String)
    Private _parentObjectName As String

    ''' <summary>
    ''' This name is put in front of every path, so for example tree.Root becomes
    ''' tree.Root.Children(0).Children(2).
    ''' </summary>
    Sub New(ByVal parentObjName As String)
        _parentObjectName = parentObjName
    End Sub

    Public ReadOnly Property TestPlanString() As String
        Get
            Dim p As New StringBuilder

            ' Every line, including the last, is followed by a newline.
            For Each Line As String In _testPlan
                p.Append(Line + ControlChars.NewLine)
            Next

            Return p.ToString
        End Get

    End Property

    Public ReadOnly Property TestPlan() As List(Of String)
        Get
            Return _testPlan
        End Get
    End Property

    ''' <summary>
    ''' Walks up from the node, prefixing each step's position among its siblings. Example: a node
    ''' at index 2 under a node at index 0 under the root yields .Children(0).Children(2), while the
    ''' root itself yields nothing.
    ''' </summary>
    Private Sub CreateRootToParentTestPlanScript(ByVal docTreeTag As DocTreeTagEntity.DocTreeTag, ByRef text As String)
        Dim index As Integer

        If Not docTreeTag.Parent Is Nothing Then
            index = docTreeTag.Parent.Children.IndexOf(docTreeTag)
            text = ".Children(" & index.ToString & ")" & text
            CreateRootToParentTestPlanScript(docTreeTag.Parent, text)
        End If
    End Sub

    Public Function visitContentDocTreeTag(ByVal docTreeTag As DocTreeTagEntity.DocTreeTag) As Boolean Implements Interfaces.IDocTreeTagVisitor.visitContentDocTreeTag
        visitHTMLDocTreeTag(docTreeTag)
    End Function

    Public Function visitHTMLDocTreeTag(ByVal docTreeTag As DocTreeTagEntity.DocTreeTag) As Boolean Implements Interfaces.IDocTreeTagVisitor.visitHTMLDocTreeTag
        Dim text As String
        Dim index As Integer

        ' text starts as Nothing, which concatenation treats as an empty string.
        CreateRootToParentTestPlanScript(docTreeTag, text)
        text = _parentObjectName & text

        _testPlan.Add("Assert.IsTrue(typeof(" & text & ") is " & docTreeTag.GetType.FullName & ")")

        _testPlan.Add("Assert.IsTrue(ctype(" & text & "," & docTreeTag.GetType.FullName & ").Depth = " & docTreeTag.Depth & ")")

        _testPlan.Add("Assert.IsTrue(ctype(" & text & "," & docTreeTag.GetType.FullName & ").Children.Count = " & docTreeTag.Children.Count & ")")

        ' The root has no parent, so its parent type is not checked.
        If Not docTreeTag.Parent Is Nothing Then
            _testPlan.Add("Assert.IsTrue(typeof(ctype(" & text & "," & docTreeTag.GetType.FullName & ").Parent) is " & docTreeTag.Parent.GetType.FullName & ")")
        End If

        index = 0
        ' Each state gets a pair of lines, the second checking its type; index tracks the position
        ' because the loop variable is not used.
        For Each Tag As IDocState In docTreeTag.PreDocTag.DocStates
            ' Quote characters are stripped from both the recorded value and the live value in the
            ' generated check, so the expected text can sit inside a string literal without ending
            ' it.
            _testPlan.Add("Assert.IsTrue(ctype(" & text & "," & docTreeTag.GetType.FullName & ").PreDocTag.docStates(" & index.ToString & ").MatchContent.Replace("""""""", """")=""" & docTreeTag.PreDocTag.DocStates(index).MatchContent.Replace("""", "") & """)")
            _testPlan.Add("Assert.IsTrue(typeof(ctype(" & text & "," & docTreeTag.GetType.FullName & ").PreDocTag.docStates(" & index.ToString & ")) is " & docTreeTag.PreDocTag.DocStates(index).GetType.FullName & ")")

            index += 1
        Next

        index = 0
        ' End tag states are checked the same way; a node with no end tag states gets no lines
        ' here.
        For Each Tag As IDocState In docTreeTag.PostDocTag.DocStates
            _testPlan.Add("Assert.IsTrue(ctype(" & text & "," & docTreeTag.GetType.FullName & ").PostDocTag.docStates(" & index.ToString & ").MatchContent.Replace("""""""", """")=""" & docTreeTag.PostDocTag.DocStates(index).MatchContent.Replace("""", "") & """)")
            _testPlan.Add("Assert.IsTrue(typeof(ctype(" & text & "," & docTreeTag.GetType.FullName & ").PostDocTag.docStates(" & index.ToString & ")) is " & docTreeTag.PostDocTag.DocStates(index).GetType.FullName & ")")

            index += 1
        Next
    End Function

    ''' <summary>
    ''' Every other node kind produces the same lines as an element.
    ''' </summary>
    Public Function visitTableDocTreeTag(ByVal tableTreeTag As DocTreeTagEntity.TableDocTreeTag) As Boolean Implements Interfaces.IDocTreeTagVisitor.visitTableDocTreeTag
        visitHTMLDocTreeTag(tableTreeTag)
    End Function

    Public Function visitItemListDocTreeTag(ByVal itemListTreeTag As DocTreeTagEntity.ListDocTreeTagEntity.ItemListDocTreeTag) As Boolean Implements Interfaces.IDocTreeTagVisitor.visitItemListDocTreeTag
        visitHTMLDocTreeTag(itemListTreeTag)
    End Function

    Public Function visitOrderedListDocTreeTag(ByVal orderedListTreeTag As DocTreeTagEntity.ListDocTreeTagEntity.OrderedListDocTreeTag) As Boolean Implements Interfaces.IDocTreeTagVisitor.visitOrderedListDocTreeTag
        visitHTMLDocTreeTag(orderedListTreeTag)
    End Function

    Public Function visitUnOrderedListDocTreeTag(ByVal unOrderedListTreeTag As DocTreeTagEntity.ListDocTreeTagEntity.UnOrderedListDocTreeTag) As Boolean Implements Interfaces.IDocTreeTagVisitor.visitUnOrderedListDocTreeTag
        visitHTMLDocTreeTag(unOrderedListTreeTag)
    End Function

    Public Function visitImageDocTreeTag(ByVal imageTreeTag As DocTreeTagEntity.ImageDocTreeTag) As Boolean Implements Interfaces.IDocTreeTagVisitor.visitImageDocTreeTag
        visitHTMLDocTreeTag(imageTreeTag)
    End Function
End Class
End Namespace
