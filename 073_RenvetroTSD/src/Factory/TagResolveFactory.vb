' Picks a tag resolve strategy from a tag's name and keeps it so callers can read it through
' TagResolveStrategy after Execute. Blockquote, li and p tags get the non-nested strategy, and
' every other name gets the nested one.
Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Entity
Imports Renvetro.TSD.Entity.DocTagEntity
Imports Renvetro.TSD.Collection
Imports Renvetro.TSD.Strategy

Namespace Factory

    Public Class TagResolveFactory
        Implements ITagResolveFactory

        Private _TagResolveStrategy As ITagResolveStrategy

        ''' <summary>
        ''' Holds Nothing until Execute has run, and after that it holds the strategy from the most
        ''' recent call.
        ''' </summary>
        Public ReadOnly Property TagResolveStrategy() As ITagResolveStrategy Implements ITagResolveFactory.TagResolveStrategy
            Get
                Return _TagResolveStrategy
            End Get
        End Property

        Public Sub Execute(ByVal Tag As DocTag, ByVal TagContext As DocTagCollection) Implements ITagResolveFactory.Execute
            Select Case Tag.Name
                Case "blockquote"
                    ' For blockquote the list names p, blockquote and li. For li and p the list is
                    ' empty.
                    Dim list As New List(Of String)
                    list.Add("p")
                    list.Add("blockquote")
                    list.Add("li")
                    _TagResolveStrategy = New NonNestedTagResolveStrategy(Tag, TagContext, list)

                Case "li"
                    _TagResolveStrategy = New NonNestedTagResolveStrategy(Tag, TagContext, New List(Of String))

                Case "p"
                    _TagResolveStrategy = New NonNestedTagResolveStrategy(Tag, TagContext, New List(Of String))

                Case Else
                    _TagResolveStrategy = New NestedTagResolveStrategy(Tag, TagContext)

            End Select
        End Sub

    End Class

End Namespace
