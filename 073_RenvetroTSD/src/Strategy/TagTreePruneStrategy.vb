' Holds the inputs and output of pruning a tag tree: raw content, excluded tag names, excluded
' inline style attribute names and a settable result root. Only ResultRoot has a setter; the lists
' are handed out by reference, so callers extend them in place.
Imports Renvetro.TSD.Collection
Imports Renvetro.TSD.StateMachine
Imports Renvetro.TSD.Util
Imports Renvetro.TSD.Entity

Namespace Strategy
    <Serializable()> Public Class TagTreePruneStrategy
        Public ReadOnly Property ExclusionInLineStyleAttributeNames() As List(Of String)
            Get
                Return _ExclusionInLineStyleAttributeNames
            End Get
        End Property
        Private _ExclusionInLineStyleAttributeNames As List(Of String)
        Public Property ResultRoot() As Entity.DocTreeTagEntity.DocTreeTag
            Get
                Return _ResultRoot
            End Get
            Set(ByVal value As Entity.DocTreeTagEntity.DocTreeTag)
                _ResultRoot = value
            End Set
        End Property
        Private _ResultRoot As Entity.DocTreeTagEntity.DocTreeTag
        Public ReadOnly Property Content() As String
            Get
                Return _Content
            End Get
        End Property
        Private _Content As String
        Public ReadOnly Property ExclusionTags() As List(Of String)
            Get
                Return _ExclusionTags
            End Get
        End Property
        Private _ExclusionTags As List(Of String)
        Public Sub New(ByVal content As String, ByVal exclusionTags As List(Of String))


            _Content = content
            ' The list is kept as given, so a Nothing argument makes ExclusionTags return Nothing.
            _ExclusionTags = exclusionTags
            ' It starts empty so callers can add names through the property straight away.
            _ExclusionInLineStyleAttributeNames = New List(Of String)


        End Sub

    End Class
End Namespace
