' Defines the tag model built from parsed states. Each tag owns an ordered collection of states,
' takes its name from the first tag-name state and can rebuild markup by joining the raw text of
' its states. ContentTag is the concrete tag for text, and every subclass dispatches to its own
' method on a tag visitor.
Imports Renvetro.TSD.Entity
Namespace Entity.DocTagEntity
<Serializable()> _
Public Class ContentTag
    Inherits DocTag
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocTagVisitor) As Object
        Return visitor.visitContentTag(Me)
    End Function
End Class
<Serializable()> _
Public MustInherit Class DocTag
    Private _TagResolveStrategy As Interfaces.ITagResolveStrategy
    Private _Style As New DocStyleEntity.DocStyle
    ''' <summary>
    ''' Despite its name, this field holds the tag's state collection and is exposed as DocStates.
    ''' Each constructor assigns it, and the parameterless and single-state constructors always
    ''' create a new collection.
    ''' </summary>
    Private _MatchContent As Collection.DocStateCollection
    Private _SingletonTag As Boolean
    Private _Value As String = ""
    Protected _IsTopLevelGroup As Boolean
    Public MustOverride Function Accept(ByVal visitor As Interfaces.IDocTagVisitor) As Object
    Public Overridable Property TagResolveStrategy() As Interfaces.ITagResolveStrategy
        Get
            Return _TagResolveStrategy
        End Get
        Set(ByVal value As Interfaces.ITagResolveStrategy)
            _TagResolveStrategy = value
        End Set
    End Property
    'Tag Name
    Public Overridable ReadOnly Property Name() As String
        Get
            ' Only the first TagNameState counts, and it is trimmed, so " div " gives "div".
            ' Subclasses that override Name lower-case this result.
            If DocStates.FindByState(GetType(DocStateEntity.TagNameState)).Count > 0 Then
                'Tags will be resolved by the parser after content has been collected. There should be a match.  If not return empty string              
                Return DocStates.FindByState(GetType(DocStateEntity.TagNameState))(0).MatchContent.Trim
            Else
                'Empty tag
                Return ""
            End If
        End Get
    End Property
    Public Property Style() As DocStyleEntity.DocStyle
        Get
            Return _Style
        End Get
        Set(ByVal value As DocStyleEntity.DocStyle)
            _Style = value
        End Set
    End Property
    Public Overridable ReadOnly Property DocStates() As Collection.DocStateCollection
        Get
            Return _MatchContent
        End Get
    End Property
    Public Sub New(ByVal MatchContent As Collection.DocStateCollection)
        _MatchContent = MatchContent
    End Sub
    ''' <summary>
    ''' Starting with an empty collection lets Add, Name and AsTagString work before any state has
    ''' been collected.
    ''' </summary>
    Public Sub New()
        _MatchContent = New Collection.DocStateCollection
    End Sub
    ''' <summary>
    ''' Starts the collection holding exactly one state.
    ''' </summary>
    Public Sub New(ByVal MatchContent As Interfaces.IDocState)
        _MatchContent = New Collection.DocStateCollection
        _MatchContent.Add(MatchContent)
    End Sub
    ''' <summary>
    ''' The base tag reports no group, and subclasses may override this.
    ''' </summary>
    Public Overridable ReadOnly Property TagGroupType() As DocTagGroupType
        Get
            Return DocTagGroupType.None
        End Get
    End Property
    'A singleton tag has no separate closing part
    Public Property SingletonTag() As Boolean
        Get
            Return _SingletonTag
        End Get
        Set(ByVal value As Boolean)
            _SingletonTag = value
        End Set
    End Property
    'Raw stored value of the tag
    Public Property Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal value As String)
            _Value = value
        End Set
    End Property
    'The tag written back as markup from the content of its states
    Public Overridable ReadOnly Property AsTagString() As String
        Get
            ' States are joined in collection order with no separators, so the output follows the
            ' order in which Add was called.
            Dim tag As New System.Text.StringBuilder
            For Each docState As Interfaces.IDocState In DocStates
                tag.Append(docState.MatchContent)
            Next
            Return tag.ToString
        End Get
    End Property
    ''' <summary>
    ''' Adds to the same collection that Name and AsTagString read, so a TagNameState added here can
    ''' change the tag's name.
    ''' </summary>
    Public Sub Add(ByVal docState As Interfaces.IDocState)
        _MatchContent.Add(docState)
    End Sub
End Class
End Namespace
