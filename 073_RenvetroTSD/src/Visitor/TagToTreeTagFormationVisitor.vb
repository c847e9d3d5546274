' Builds a parent/child tree of DocTreeTag nodes from flat parsed tags visited in document order.
' Open tags, content nodes and image nodes are pushed on a shared stack above a synthetic
' DocWrapper root. Each close tag pops back to its matching open element, gives any unclosed
' elements in between generated end tags, and nests the popped nodes under that element. Reading
' Root after all visits folds what remains on the stack into the tree and numbers each node's
' depth.
Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Entity
Imports Renvetro.TSD.Entity.DocTreeTagEntity
Imports Renvetro.TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity
Imports Renvetro.TSD.Interfaces.ListTag
Imports Renvetro.TSD.Entity.DocTagEntity.ListTagEntity
Imports Renvetro.TSD.Entity.DocStateEntity
Imports Renvetro.TSD.Entity.DocTagEntity
Imports Renvetro.TSD.Factory
Imports Renvetro.TSD.Collection

Namespace Visitor
Public Class TagToTreeTagFormationVisitor
    Implements IDocTagVisitor

    ''' <summary>
    ''' Set by the first read of Root, so the stack is folded into the tree only once.
    ''' </summary>
    Private _IsFinalized As Boolean = False
    Private _Root As DocTreeTag
    ''' <summary>
    ''' Open elements and loose content or image nodes still awaiting a parent, bottom to top in
    ''' document order.
    ''' </summary>
    Private _TagStack As Stack(Of DocTreeTag) = New Stack(Of DocTreeTag)
    Private _baseStyle As DocStyleEntity.DocStyle

    Sub New(ByVal baseStyle As DocStyleEntity.DocStyle)
        _baseStyle = baseStyle
        Dim tagResolveFactory As New TagResolveFactory

        _Root = New HTMLDocTreeTag()
        _Root.PreDocTag.Add(New StartCloseTagState("<"))
        _Root.PreDocTag.Add(New TagNameState("DocWrapper"))
        _Root.PreDocTag.Add(New CloseTagState(">"))
        ' TagResolveStrategy is read right after each Execute, so the start and end tags each keep
        ' the strategy from their own run.
        tagResolveFactory.Execute(_Root.PreDocTag, New DocTagCollection)
        _Root.PreDocTag.TagResolveStrategy = tagResolveFactory.TagResolveStrategy

        _Root.PostDocTag.Add(New StartCloseTagState("</"))
        _Root.PostDocTag.Add(New TagNameState("DocWrapper"))
        _Root.PostDocTag.Add(New CloseTagState(">"))
        tagResolveFactory.Execute(_Root.PostDocTag, New DocTagCollection)
        _Root.PostDocTag.TagResolveStrategy = tagResolveFactory.TagResolveStrategy

        _Root.Style = _baseStyle

        ' Pushed first, the root stays at the bottom of the stack as the parent of last resort.
        _TagStack.Push(_Root)
    End Sub

    Public ReadOnly Property Root() As DocTreeTag
        Get
            If _IsFinalized = False Then
                _IsFinalized = True
                FinalizeTagStack()
            End If

            Return _Root
        End Get
    End Property

    ''' <summary>
    ''' Attaches each node left on the stack to the nearest element below it, passing over content
    ''' and image nodes, which cannot be parents. Example: with Root, P, Content1, Span from bottom
    ''' to top, Span is popped and Content1 is set aside, so P.Children gains Content1 then Span; P
    ''' is then added to Root.
    ''' </summary>
    Private Sub FinalizeTagStack()
        Dim poppedTag As DocTreeTag
        Dim stack As New Stack(Of DocTreeTag)
        Dim child, parent As DocTreeTag

        While _TagStack.Count > 0
            stack.Clear()
            poppedTag = _TagStack.Pop

            If _TagStack.Count > 0 Then
                parent = _TagStack.Peek

                While (TypeOf (parent) Is ContentDocTreeTag Or TypeOf (parent) Is ImageDocTreeTag) And _TagStack.Count > 0
                    parent = _TagStack.Pop
                    stack.Push(parent)
                    parent = _TagStack.Peek
                End While

                poppedTag.Parent = parent

                ' Enumerating the local stack top first gives these siblings in document order,
                ' ahead of the popped node.
                For Each child In stack
                    child.Parent = parent
                    parent.Children.Add(child)
                Next

                parent.Children.Add(poppedTag)
            End If
        End While

        ' Depths are assigned only while the root still holds -1.
        If _Root.Depth = -1 Then
            ApplyDepthWeights(_Root, 0)
        End If

    End Sub

    Private Sub ApplyDepthWeights(ByVal parentTreeTag As DocTreeTag, ByVal depth As Integer)
        parentTreeTag.Depth = depth

        For Each child As DocTreeTag In parentTreeTag.Children
            ApplyDepthWeights(child, depth + 1)
        Next
    End Sub

    ''' <summary>
    ''' Content is only pushed here; its parent is set when an enclosing close tag arrives or when
    ''' the stack is finalized. Like the other visit methods, it returns the default False.
    ''' </summary>
    Public Function visitContentTag(ByVal docTag As Entity.DocTagEntity.ContentTag) As Boolean Implements Interfaces.IDocTagVisitor.visitContentTag
        Dim Content As New ContentDocTreeTag
        Content.PreDocTag = docTag
        _TagStack.Push(Content)
    End Function

    Public Function visitHTMLTag(ByVal docTag As Entity.DocTagEntity.HTMLTag) As Boolean Implements Interfaces.IDocTagVisitor.visitHTMLTag
        visitDocTreeTag(docTag, New HTMLDocTreeTag())
    End Function

    ''' <summary>
    ''' An open tag becomes a new stacked node. A close tag is matched against the stack, and the
    ''' closed node is attached to the element beneath it.
    ''' </summary>
    Private Function visitDocTreeTag(ByVal docTag As DocTag, ByVal docTreeTag As DocTreeTag) As Boolean
        Dim tempDocTreeTag As DocTreeTag
        Dim subStack As List(Of DocTreeTag)
        Dim stackRoot, child As DocTreeTag

        ' The first state decides open versus close, so the tag needs at least one state.
        If TypeOf (docTag.DocStates(0)) Is OpenTagState Then
            docTreeTag.PreDocTag = docTag
            _TagStack.Push(docTreeTag)
        Else
            ' Nothing comes back when no open element matches, and the close tag is then dropped.
            tempDocTreeTag = FinalizeTagOnStack(docTag)

            If Not tempDocTreeTag Is Nothing AndAlso _TagStack.Count > 0 Then
                ' Example: with Root, Div, Content a, B and Content b stacked and B's end tag
                ' visited, B adopts b. Then a is popped, Div.Children gains a and B, and Div is
                ' pushed back because it is still open.
                If TypeOf (_TagStack.Peek) Is ContentDocTreeTag Or TypeOf (_TagStack.Peek) Is ImageDocTreeTag Then

                    subStack = New List(Of DocTreeTag)
                    stackRoot = _TagStack.Pop

                    While _TagStack.Count > 0 And (TypeOf (stackRoot) Is ContentDocTreeTag Or TypeOf (stackRoot) Is ImageDocTreeTag)
                        subStack.Insert(0, stackRoot)
                        stackRoot = _TagStack.Pop
                    End While

                    For Each child In subStack
                        child.Parent = stackRoot
                        stackRoot.Children.Add(child)
                    Next

                    tempDocTreeTag.Parent = stackRoot

                    stackRoot.Children.Add(tempDocTreeTag)
                    _TagStack.Push(stackRoot)
                Else

                    tempDocTreeTag.Parent = _TagStack.Peek
                    _TagStack.Peek.Children.Add(tempDocTreeTag)
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns True unless a non-content node above the bottom entry opened with the close tag's
    ''' name, whether or not that node is already closed.
    ''' </summary>
    Private Function IsOrphanedCloseTag(ByVal closeTag As DocTag) As Boolean
        Dim isOrphaned As Boolean = True

        If _TagStack.Count > 0 Then
            Dim backUpTagStack As Stack(Of DocTreeTag)
            Dim tempTag As DocTreeTag

            backUpTagStack = New Stack(Of DocTreeTag)
            For Each Tag As DocTreeTag In _TagStack
                backUpTagStack.Push(Tag)
            Next


            ' The copy reverses the stack, so this first pop discards the original bottom entry,
            ' normally the root, which is never matched.
            tempTag = backUpTagStack.Pop
            While backUpTagStack.Count > 0
                tempTag = backUpTagStack.Pop

                If TypeOf (tempTag) Is ContentDocTreeTag = False AndAlso tempTag.PreDocTag.Name = closeTag.Name Then
                    isOrphaned = False
                    Exit While
                End If
            End While

        End If

        Return isOrphaned

    End Function

    ''' <summary>
    ''' Pops down to the nearest still-open element named like the close tag. Each unclosed element
    ''' met on the way gets a generated end tag and adopts the nodes after it; the rest go under the
    ''' matched element, which then takes the close tag's states. Returns Nothing for an empty stack
    ''' or an orphaned close tag.
    ''' </summary>
    Private Function FinalizeTagOnStack(ByVal currentTag As DocTag) As DocTreeTag
        Dim missedChildTagStack As New Stack(Of DocTreeTag)
        Dim docTag As DocTreeTag = Nothing
        Dim intermediateStack As Stack(Of DocTreeTag)
        Dim parentDoc As DocTreeTag

        If _TagStack.Count > 0 And IsOrphanedCloseTag(currentTag) = False Then
            'search from the top of the stack for the matching tag name. Push every doc tag if the parent name doesnt match the $endTag
            Do
                docTag = _TagStack.Pop
                If TypeOf (docTag) Is ContentDocTreeTag Then
                    missedChildTagStack.Push(docTag)
                ElseIf TypeOf (docTag) Is DocTreeTag Then
                    ' Only an element with no end tag states yet can match.
                    If docTag.PreDocTag.Name = currentTag.Name And docTag.PostDocTag.DocStates.Count <= 0 Then
                        Exit Do
                    Else
                        missedChildTagStack.Push(docTag)
                    End If
                End If
            Loop While _TagStack.Count > 0

            intermediateStack = New Stack(Of DocTreeTag)
            intermediateStack.Clear()
            'reverse out missedChildTagStack to keep in order
            For Each child As DocTreeTag In missedChildTagStack
                intermediateStack.Push(child)
            Next

            missedChildTagStack = intermediateStack


            intermediateStack = New Stack(Of DocTreeTag)
            'add any children that we missed during our search for our enddocTag
            While missedChildTagStack.Count > 0
                parentDoc = missedChildTagStack.Pop()

                ' Example: for Root, Div, P, Content x and a Div end tag, x is pushed, then P gets
                ' a generated end tag and adopts x, so Div ends with P as its only child.
                If TypeOf (parentDoc) Is ContentDocTreeTag = False And TypeOf (parentDoc) Is ImageDocTreeTag = False And parentDoc.PostDocTag.DocStates.Count = 0 Then
                    'build an EndTag for the parents
                    parentDoc.PostDocTag.DocStates.Add(New StartCloseTagState("</"))
                    parentDoc.PostDocTag.DocStates.Add(New TagNameState(parentDoc.PreDocTag.Name))
                    parentDoc.PostDocTag.DocStates.Add(New CloseTagState(">"))


                    ' Top-first enumeration is document order here, since earlier nodes were
                    ' pushed later.
                    For Each child As DocTreeTag In intermediateStack
                        child.Parent = parentDoc
                        parentDoc.Children.Add(child)
                    Next


                    intermediateStack.Clear()
                    intermediateStack.Push(parentDoc)
                Else
                    intermediateStack.Push(parentDoc)
                End If

            End While

            ' add any missing children
            If intermediateStack.Count > 0 Then
                For Each child As DocTreeTag In intermediateStack
                    child.Parent = docTag
                    docTag.Children.Add(child)
                Next
            End If

            'assign any states that were set by the closetag to the current docTreeTag
            For Each docState As IDocState In currentTag.DocStates
                ' With end tag states set, the node counts as closed, and later close tags of the
                ' same name skip it.
                docTag.PostDocTag.Add(docState)
            Next
        End If

        Return docTag
    End Function

    Public Function visitTableTag(ByVal tableTag As Entity.DocTagEntity.TableTag) As Boolean Implements Interfaces.IDocTagVisitor.visitTableTag
        visitDocTreeTag(tableTag, New TableDocTreeTag())
    End Function

    Public Function visitListItemListTag(ByVal listItemListTag As ListItemListTag) As Boolean Implements Interfaces.IDocTagVisitor.visitListItemListTag
        visitDocTreeTag(listItemListTag, New ItemListDocTreeTag())
    End Function

    Public Function visitOrderedListTag(ByVal orderedListTag As OrderedListTag) As Boolean Implements Interfaces.IDocTagVisitor.visitOrderedListTag
        visitDocTreeTag(orderedListTag, New OrderedListDocTreeTag())
    End Function

    Public Function visitUnOrderedListTag(ByVal unOrderedListTag As UnOrderedListTag) As Boolean Implements Interfaces.IDocTagVisitor.visitUnOrderedListTag
        visitDocTreeTag(unOrderedListTag, New UnOrderedListDocTreeTag())
    End Function

    Public Function visitImageListTag(ByVal imageTag As Entity.DocTagEntity.ImageTag) As Boolean Implements Interfaces.IDocTagVisitor.visitImageListTag
        visitDocTreeTag(imageTag, New ImageDocTreeTag())
    End Function

End Class
End Namespace
