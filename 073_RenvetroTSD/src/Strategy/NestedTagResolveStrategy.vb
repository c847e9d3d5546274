' Resolve strategy for a tag whose end tag needs no special handling. The constructor records the
' tag, runs an Execute step that does nothing, and then releases the tag collection it was given.
Imports Renvetro.TSD.Entity.DocTagEntity
Imports Renvetro.TSD.Entity.DocStateEntity
Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Collection

Namespace Strategy
    <Serializable()> _
    Public Class NestedTagResolveStrategy
        Implements ITagResolveStrategy
        ''' <summary>
        ''' Holds the collection only while the constructor runs.
        ''' </summary>
        Private _FullTagContext As DocTagCollection
        Private _currentTag As DocTag
        Private _ResolutionPostFormation As DocTagCollection
        Private _ResolutionPreFormation As DocTagCollection
        Private _ResolutionTag As DocTag

        ''' <summary>
        ''' The context is cleared once Execute returns, so after construction the strategy keeps
        ''' only its own tag.
        ''' </summary>
        Sub New(ByVal CurrentTag As DocTag, ByVal TagContext As DocTagCollection)
            _currentTag = CurrentTag
            _FullTagContext = TagContext
            Execute()
            _FullTagContext = Nothing
        End Sub

        Private Sub Execute()
            ' case:   text<strong><em>bold-wobble</em></strong><p>a new paragraph</p>
            ' do nothing, since the end tag is a normal nested end tag... no special treatment required

        End Sub

        ReadOnly Property CurrentTag() As DocTag Implements ITagResolveStrategy.CurrentTag
            Get
                Return _currentTag
            End Get
        End Property

        ''' <summary>
        ''' Never assigned in this class, so this property and the other resolution properties
        ''' return Nothing; only CurrentTag carries a value.
        ''' </summary>
        ReadOnly Property ResolutionPostFormation() As DocTagCollection Implements ITagResolveStrategy.ResolutionPostFormation
            Get
                Return _ResolutionPostFormation
            End Get
        End Property

        ReadOnly Property ResolutionPreFormation() As DocTagCollection Implements ITagResolveStrategy.ResolutionPreFormation
            Get
                Return _ResolutionPreFormation
            End Get
        End Property

        ReadOnly Property ResolutionTag() As DocTag Implements ITagResolveStrategy.ResolutionTag
            Get
                Return _ResolutionTag
            End Get
        End Property

    End Class
End Namespace
