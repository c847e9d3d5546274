' Turns a sequence of parsed document states into a list of document tags and prepares each tag
' for later stages. Interpret visits every state from the supplied DocStateInterpreter to form
' tags. It then gives each tag a resolve strategy chosen against the whole tag list and adds
' closing tags after image and br tags. Last, it applies class-based styling and converts content
' text with HTMLCharacterCodeFactory. The DocStateInterpreter must hold its states before
' Interpret runs, and DocTags stays Nothing until then.
Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Visitor
Imports Renvetro.TSD.Common
Imports Renvetro.TSD.Entity.DocStateEntity
Imports Renvetro.TSD.Collection


Namespace Interpreter
    Public Class DocTagInterpreter
        Implements IInterpreter
        ''' <summary>
        ''' Set at the very start of Interpret, so a caller such as DocTreeTagInterpreter can tell
        ''' whether the tag list has already been built.
        ''' </summary>
        Dim _HasInterpreted As Boolean
        Dim _DocStateInterpreter As DocStateInterpreter
        Dim _DocTags As DocTagCollection
        ''' <summary>
        ''' Style class definitions handed to TagStyleFormationVisitor when the tags are styled.
        ''' </summary>
        Dim _classDefinitions As List(Of Renvetro.TSD.Entity.StyleClassEntity.StyleClass)

        Public Event ProgressNotification()

        ''' <summary>
        ''' Holds Nothing until Interpret has run; afterwards it is the list that the later steps of
        ''' Interpret changed in place.
        ''' </summary>
        ReadOnly Property DocTags() As DocTagCollection
            Get
                Return _DocTags
            End Get
        End Property

        Public Sub New(ByVal docStateInterpreter As DocStateInterpreter, ByVal classDefinitions As List(Of Renvetro.TSD.Entity.StyleClassEntity.StyleClass))
            _DocStateInterpreter = docStateInterpreter
            _classDefinitions = classDefinitions
        End Sub

        ReadOnly Property HasInterpreted() As Boolean Implements Interfaces.IInterpreter.HasInterpreted
            Get
                Return _HasInterpreted
            End Get
        End Property

        Function Interpret() As Boolean Implements Interfaces.IInterpreter.Interpret
            _HasInterpreted = True

            Dim resulttagFormationVisitor As New StateToTagFormationVisitor
            Dim resulttagStyleFormationVisitor As New TagStyleFormationVisitor(_classDefinitions)

            ' States are visited in order; an exception thrown for one state is discarded and the
            ' remaining states are still visited.
            For Each docState As Entity.DocStateBase In _DocStateInterpreter.DocStates
                Try
                    docState.Accept(resulttagFormationVisitor)
                Catch ex As Exception

                End Try
            Next

            _DocTags = resulttagFormationVisitor.DocTags

            ' Strategies are assigned before MarkupNoneGroupTags runs, so the closing tags it
            ' inserts get no strategy from this step.
            ActualizeTagResolveStrategies(_DocTags)
            MarkupNoneGroupTags()

            Dim characterCodeFactory As New HTMLCharacterCodeFactory

            For Each docTag As Entity.DocTagEntity.DocTag In _DocTags
                Try
                    docTag.Accept(resulttagStyleFormationVisitor)
                Catch ex As Exception

                End Try

                If TypeOf docTag Is Renvetro.TSD.Entity.DocTagEntity.ContentTag Then
                    ' Only content tags have their matched text rewritten through
                    ' HTMLCharacterCodeFactory.Process; other tag kinds keep their states
                    ' unchanged.
                    For Each docState As Renvetro.TSD.Entity.DocStateEntity.ContentState In docTag.DocStates
                        If TypeOf docState Is Renvetro.TSD.Entity.DocStateEntity.ContentState Then
                            With docState
                                .MatchContent = characterCodeFactory.Process(.MatchContent)
                            End With
                        End If
                    Next
                End If
            Next

            Return True
        End Function

        ''' <summary>
        ''' One factory instance is reused for every tag, with the full collection as context, so
        ''' its TagResolveStrategy must be read right after each Execute.
        ''' </summary>
        Private Sub ActualizeTagResolveStrategies(ByVal tagContext As Collection.DocTagCollection)
            Dim tagResolveFactory As New Factory.TagResolveFactory
            For Each docTag As Entity.DocTagEntity.DocTag In tagContext
                tagResolveFactory.Execute(docTag, tagContext)
                docTag.TagResolveStrategy = tagResolveFactory.TagResolveStrategy
            Next

        End Sub

        ''' <summary>
        ''' Gives each image tag and each br tag a new ImageTag placed right after it, holding the
        ''' states of a closing tag with the same name. Example: [img, text, br] becomes [img,
        ''' &lt;/img&gt;, text, br, &lt;/br&gt;].
        ''' </summary>
        Private Sub MarkupNoneGroupTags()
            Dim groupTags As New List(Of Renvetro.TSD.Entity.DocTagEntity.DocTag)
            Dim noneGroupTags As New List(Of Renvetro.TSD.Entity.DocTagEntity.DocTag)

            For Each docTag As Entity.DocTagEntity.DocTag In _DocTags
                If TypeOf docTag Is Renvetro.TSD.Entity.DocTagEntity.ImageTag Then
                    groupTags.Add(docTag)
                ElseIf TypeOf docTag Is Renvetro.TSD.Entity.DocTagEntity.ContentTag Then
                    noneGroupTags.Add(docTag)
                ElseIf TypeOf docTag Is Renvetro.TSD.Entity.DocTagEntity.HTMLTag Then
                    Dim htmlTag = CType(docTag, Renvetro.TSD.Entity.DocTagEntity.HTMLTag)
                    If htmlTag.Name = "br" Then
                        groupTags.Add(docTag)
                    End If
                End If
            Next

            ' The loop runs over the collected list, not _DocTags, so inserted tags are not
            ' revisited; IndexOf is taken fresh for each tag so earlier inserts do not shift the
            ' target.
            For Each grpTag In groupTags
                Dim imageTag As New Renvetro.TSD.Entity.DocTagEntity.ImageTag()

                imageTag.DocStates.Add(New Renvetro.TSD.Entity.DocStateEntity.StartCloseTagState("</"))
                imageTag.DocStates.Add(New Renvetro.TSD.Entity.DocStateEntity.TagNameState(grpTag.Name))
                imageTag.DocStates.Add(New Renvetro.TSD.Entity.DocStateEntity.CloseTagState(">"))
                _DocTags.Insert(_DocTags.IndexOf(grpTag) + 1, imageTag)
            Next
        End Sub

        ''' <summary>
        ''' At each tag whose name is in UnNestedHTMLTags, pops every earlier such tag from the
        ''' stack; a popped li gets a generated closing tag inserted before the current tag unless
        ''' the current tag is ul. Example with li listed: [li, text, li, x] becomes [li, text,
        ''' &lt;/li&gt;, li, x].
        ''' </summary>
        Private Sub MarkupNonNestedTags()
            ' resolves any missing closing tags
            Dim index As Integer = 0
            Dim docTagTypeFactory As New DocTagTypeFactory
            Dim startTagStack As New Stack(Of Entity.DocTagEntity.DocTag)


            While index < _DocTags.Count - 1
                Dim currentTag = _DocTags(index)
                Dim isNonNestedTag As Boolean = False


                For Each tagName In Constant.HTMLTagRules.UnNestedHTMLTags
                    If tagName = currentTag.Name Then
                        isNonNestedTag = True
                        Exit For
                    End If
                Next

                If isNonNestedTag Then
                    While startTagStack.Count > 0
                        Dim prevStartTag = startTagStack.Pop
                        If currentTag.Name <> "ul" And prevStartTag.Name = "li" Then
                            Dim newTag = docTagTypeFactory.Execute(prevStartTag.Name)
                            newTag.DocStates.Add(New Renvetro.TSD.Entity.DocStateEntity.StartCloseTagState("</"))
                            newTag.DocStates.Add(New Renvetro.TSD.Entity.DocStateEntity.TagNameState(prevStartTag.Name))
                            newTag.DocStates.Add(New Renvetro.TSD.Entity.DocStateEntity.CloseTagState(">"))
                            _DocTags.Insert(index, newTag)
                            ' Steps past the inserted closing tag so index again points at the
                            ' current tag.
                            index += 1
                        End If
                    End While
                    startTagStack.Push(currentTag)
                End If
                index += 1
            End While
        End Sub

    End Class
End Namespace
