' Generic outline factory that gives itself an empty OutlineNodeCollection(Of T) after either base
' constructor has run, and hooks into factory events. When a node is added, its fact IDs and
' IsQualified flag are computed from its Qualifiers before the event is passed on to the base
' handling. Both RefreshOptimized overloads only raise AfterBuildOutline, the second carrying the
' refreshed node.
Imports Renvetro.Fact

Public Class OutlineFactory(Of T As OutlineNode)
    Inherits OutlineFactoryBase(Of T)

    Sub New(ByVal contentModel As ContentModel, ByVal relationNodes As IRelationNodeCollection, ByVal qualifierFacts As IDataItemCollection)

        MyBase.New(contentModel, relationNodes, qualifierFacts)

        Dim outlineNodes As New OutlineNodeCollection(Of T)
        Me.OutlineNodes = outlineNodes

    End Sub

    Sub New(ByVal contentModel As ContentModel, ByVal dataItems As IDataItemCollection, ByVal qualifierFacts As IDataItemCollection)

        MyBase.New(contentModel, dataItems, qualifierFacts)

        Dim outlineNodes As New OutlineNodeCollection(Of T)
        Me.OutlineNodes = outlineNodes

    End Sub

    Public Overrides Sub RefreshOptimized()

        MyBase.OnOutlineFactoryEvent(Me, New OutlineFactoryEventArgs(OutlineFactoryAction.AfterBuildOutline))

    End Sub

    Public Overrides Sub RefreshOptimized(ByVal node As IOutlineNode)

        MyBase.OnOutlineFactoryEvent(Me, New OutlineFactoryEventArgs(OutlineFactoryAction.AfterBuildOutline, node, Nothing))

    End Sub

    Public Overrides Sub OnOutlineFactoryEvent(ByVal sender As Object, ByVal e As OutlineFactoryEventArgs)

        Select Case e.Action

            Case OutlineFactoryAction.AfterNodeAdded

                ' Computing these before the base call means the base handling already sees the
                ' node's qualification state.
                With CType(e.Node, Renvetro.Data.OutlineNode)
                    .FactIDs = .Qualifiers.GetFactIDs(.ActionServiceHandler)
                    .IsQualified = .Qualifiers.Evaluate(.ActionServiceHandler)
                End With

        End Select

        MyBase.OnOutlineFactoryEvent(sender, e)

    End Sub

End Class
