' Models the document as a tree of tags. Each node pairs an opening and a closing DocTag and keeps
' a depth, and the DocComponent base gives it a parent and children. Subclasses choose their
' visitor callbacks and route Style to the opening tag. ToHTML formats both tags of a node and
' puts the recursively rendered children between them.
Imports Renvetro.TSD.Entity
Namespace Entity.DocTreeTagEntity
<Serializable()> _
Public MustInherit Class DocTreeTag
    Inherits DocComponentEntity.DocComponent
    Public MustOverride Overrides Function Accept(ByVal visitor As Interfaces.IDocComponentVisitor) As Object
    Public MustOverride Overrides Function Accept(ByVal visitor As Interfaces.IDocTreeTagVisitor) As Object

    'Constructor needs to instantiate
    Public Sub New()
        ' Both tags start as empty HTMLTag objects, so Name and ToHTML have tags to read before
        ' real ones are assigned, and an empty tag's name is "".
        _preTag = New DocTagEntity.HTMLTag
        _postTag = New DocTagEntity.HTMLTag
    End Sub
    Private _preTag As DocTagEntity.DocTag
    Private _postTag As DocTagEntity.DocTag
    ''' <summary>
    ''' Stays -1 until a caller assigns a depth.
    ''' </summary>
    Private _depth As Integer = -1
    Public ReadOnly Property Name() As String
        Get
            ' The name comes only from the opening tag, and the closing tag is not consulted.
            Return _preTag.Name
        End Get
    End Property
    Public Property Depth() As Integer
        Get
            Return _depth
        End Get
        Set(ByVal value As Integer)
            _depth = value
        End Set
    End Property
    Public Property PreDocTag() As DocTagEntity.DocTag
        Get
            Return _preTag
        End Get
        Set(ByVal value As DocTagEntity.DocTag)
            _preTag = value
        End Set
    End Property
    Public Property PostDocTag() As DocTagEntity.DocTag
        Get
            Return _postTag
        End Get
        Set(ByVal value As DocTagEntity.DocTag)
            _postTag = value
        End Set
    End Property
    Public Overrides Function CreateEnumerator() As System.Collections.IEnumerator
        Return New DocComponentEntity.DocComponentEnumerator.PreOrderEnumerator(Me)
    End Function
    Public Function ToHTML() As String
        Dim Builder As New System.Text.StringBuilder
        Dim visitorPre As New Visitor.TagToHTMLFormationVisitor
        Dim visitorPost As New Visitor.TagToHTMLFormationVisitor

        'Add predoctag formation
        PreDocTag.Accept(visitorPre)
        ' Each tag gets its own visitor, and its output is read back through that visitor's HTML
        ' property after Accept.
        PostDocTag.Accept(visitorPost)
        Builder.Append(visitorPre.HTML)
        Dim tmpTreeTag As DocTreeTag
        ' The loop variable is typed, so every child must be a DocTreeTag or the cast throws. Each
        ' child renders its own subtree recursively.
        For Each tmpTreeTag In Children
            Builder.Append(tmpTreeTag.ToHTML)
        Next
        Builder.Append(visitorPost.HTML)
        ' Example: with an opening tag that renders "<b>", one child rendering "x" and a closing
        ' tag rendering "</b>", the result is "<b>x</b>". The replacement is case-sensitive and
        ' covers the whole joined string.
        Return Builder.ToString.Replace("<docwrapper>", "").Replace("</docwrapper>", "") 'For content term composition, the tag is required, and removed after content concatination
    End Function

End Class
''' <summary>
''' A tree node for a general HTML element, with its style kept on its opening tag.
''' </summary>
<Serializable()> _
Public Class HTMLDocTreeTag
    Inherits DocTreeTag
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocTreeTagVisitor) As Object
        Return visitor.visitHTMLDocTreeTag(Me)
    End Function
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocComponentVisitor) As Object
        Return visitor.visitDocTreeTag(Me)
    End Function
    Public Overrides Property Style() As DocStyleEntity.DocStyle
        Get
            Return PreDocTag.Style
        End Get
        Set(ByVal value As DocStyleEntity.DocStyle)
            PreDocTag.Style = value
        End Set
    End Property
End Class
<Serializable()> _
Public Class ImageDocTreeTag
    Inherits DocTreeTag
    Private _LongImageID As String
    ''' <summary>
    ''' Computed on first read and then cached. It scans the opening tag's attribute states for the
    ''' name "src", which is lower-cased and unquoted, so SRC also matches. Example:
    ''' src="Img/Photo.PNG" reads as img/photo.png, and the result is photo. If there are several
    ''' src attributes the last one wins, and with none the result stays Nothing and the scan runs
    ''' again on the next read.
    ''' </summary>
    Public ReadOnly Property LongID() As String
        Get
            If _LongImageID Is Nothing Then
                Dim impStateAttr As DocStateEntity.AttributeState
                For Each impStateAttr In PreDocTag.DocStates.FindByState(GetType(DocStateEntity.AttributeState))
                    If impStateAttr.PreAttributeMatch = "src" Then
                        _LongImageID = IO.Path.GetFileNameWithoutExtension(impStateAttr.PostAttributeMatch.ToLower)
                    End If
                Next
            End If
            Return _LongImageID
        End Get
    End Property
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocComponentVisitor) As Object
        Return visitor.visitDocTreeTag(Me)
    End Function
    Public Overrides Function Accept(ByVal visitor As Interfaces.IDocTreeTagVisitor) As Object
        Return visitor.visitImageDocTreeTag(Me)
    End Function
    Public Overrides Property Style() As DocStyleEntity.DocStyle
        Get
            Return PreDocTag.Style
        End Get
        Set(ByVal value As DocStyleEntity.DocStyle)
            PreDocTag.Style = value
        End Set
    End Property


End Class
End Namespace
