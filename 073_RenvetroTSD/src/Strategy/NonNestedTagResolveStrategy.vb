' Resolves a tag against its surrounding tags under a list of allowed child names, and exposes the
' current tag, a resolution tag and pre- and post-formation collections through
' ITagResolveStrategy. The constructor does all the work: it stores the inputs, runs Execute once
' and then releases the full tag collection.
Imports Renvetro.TSD.Collection
Imports Renvetro.TSD.StateMachine
Imports Renvetro.TSD.Util
Imports Renvetro.TSD.Entity
Imports Renvetro.TSD.Entity.DocTagEntity
Imports Renvetro.TSD.Entity.DocStateEntity
Imports System.Collections.Generic
Namespace Strategy
    <Serializable()> _
    Public Class NonNestedTagResolveStrategy
        Implements Interfaces.ITagResolveStrategy

        Private _FullTagContext As DocTagCollection
        ''' <summary>
        ''' Returns the list passed to the constructor by reference, so changes the caller makes to
        ''' that list show through here.
        ''' </summary>
        Public ReadOnly Property AllowedNestedChildren() As List(Of String)
            Get
                Return _AllowedNonNestedChildren
            End Get
        End Property

        Public ReadOnly Property CurrentTag() As Entity.DocTagEntity.DocTag Implements Interfaces.ITagResolveStrategy.CurrentTag
            Get
                Return _currentTag
            End Get
        End Property

        Private _currentTag As Entity.DocTagEntity.DocTag
        Private _ResolutionPostFormation As DocTagCollection
        Private _ResolutionPreFormation As DocTagCollection
        Private _ResolutionTag As Entity.DocTagEntity.DocTag

        Public ReadOnly Property ResolutionPostFormation() As Collection.DocTagCollection Implements Interfaces.ITagResolveStrategy.ResolutionPostFormation
            Get
                Return _ResolutionPostFormation
            End Get

        End Property

        Public ReadOnly Property ResolutionPreFormation() As Collection.DocTagCollection Implements Interfaces.ITagResolveStrategy.ResolutionPreFormation
            Get
                Return _ResolutionPreFormation
            End Get
        End Property

        Public ReadOnly Property ResolutionTag() As Entity.DocTagEntity.DocTag Implements Interfaces.ITagResolveStrategy.ResolutionTag
            Get
                Return _ResolutionTag
            End Get
        End Property

        ''' <summary>
        ''' The constructor replaces this initial empty list, so passing Nothing leaves the property
        ''' returning Nothing.
        ''' </summary>
        Private _AllowedNonNestedChildren As New List(Of String)
        '' ctor runs resolve state
        Public Sub New(ByVal CurrentTag As Entity.DocTagEntity.DocTag, _
                                      ByVal TagContext As DocTagCollection, ByVal allowedNestedChildren As List(Of String))
            _currentTag = CurrentTag
            _AllowedNonNestedChildren = allowedNestedChildren
            _FullTagContext = TagContext

            ' This must run before the context is cleared below, since this is the only point
            ' where the full collection is reachable.
            Execute()
            '' we are done with the context
            '' allow garbage collection -- need all the memory to fit full test suit. 
            _FullTagContext = Nothing

        End Sub
 
        Private Sub Execute()
 

        End Sub

    End Class
End Namespace
