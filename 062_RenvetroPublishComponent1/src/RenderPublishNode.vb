' Base for renderers that turn a PublishNode into render objects and add them to the provider's
' current section render area. Subclasses implement Execute, and the shared helpers read the
' innermost section by peeking at the top of the section-node stack. The provider and a non-empty
' stack must be set, by the two-argument constructor or the properties, before any helper runs.
' Titles and headings take their fonts from the section head's named styles and fall back to the
' default font.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Linq
Imports System.Drawing

Public MustInherit Class RenderPublishNode

    Private _publishSectionNodeStack As Stack(Of PublishSectionNode)
    Private WithEvents _publishProvider As C1PublishProvider
    ''' <summary>
    ''' Every node is passed in, so each override checks the node type itself, as the image renderer
    ''' does with PublishImageNode.
    ''' </summary>
    Public MustOverride Sub Execute(ByVal node As PublishNode)

    ''' <summary>
    ''' Leaves the provider and stack Nothing, so any helper that peeks at the stack fails until
    ''' both properties are assigned.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(ByVal publishProvider As C1PublishProvider, ByVal PublishSectionNodeStack As Stack(Of PublishSectionNode))
        Me.PublishProvider = publishProvider
        Me.PublishSectionNodeStack = PublishSectionNodeStack


    End Sub


    ''' <summary>
    ''' Adds the title straight to the current section area in the default font; GetRenderTextTitle
    ''' instead returns the object without adding it.
    ''' </summary>
    Public Sub PublishTitle(ByVal title As String)
        Dim titleRT As New C1.C1Preview.RenderText(title)
        Me.PublishProvider.CurrentSectionRenderArea.Children.Add(titleRT)
    End Sub

    ''' <summary>
    ''' An explicit titleFont always wins. Otherwise the section style's font is used if the style
    ''' exists, and otherwise the default font; for example, a missing style with no titleFont gives
    ''' a plain RenderText.
    ''' </summary>
    Public Function GetRenderTextTitle(ByVal title As String, Optional ByVal styleName As String = "Headings", Optional ByVal titleFont As Font = Nothing) As C1.C1Preview.RenderText
        Dim titleRT As C1.C1Preview.RenderText
        If PublishSectionNodeStack.Peek.Head.Styles.Contains(styleName) Then
            If titleFont Is Nothing Then
                titleFont = PublishSectionNodeStack.Peek.Head.Styles(styleName).Font.Font
            End If
            titleRT = New C1.C1Preview.RenderText(title, titleFont)
        Else
            If titleFont IsNot Nothing Then
                titleRT = New C1.C1Preview.RenderText(title, titleFont)
            Else
                titleRT = New C1.C1Preview.RenderText(title)
            End If

        End If
        titleRT.Style.Padding.Top = New C1.C1Preview.Unit(1, C1.C1Preview.UnitTypeEnum.Point)
        titleRT.Style.Padding.Bottom = New C1.C1Preview.Unit(1, C1.C1Preview.UnitTypeEnum.Point)

        Return titleRT
    End Function


    ''' <summary>
    ''' Precedence is the node's own PageBreak flag, then the listed fixed IDs, then the section's
    ''' PageBreaking mode. Item page breaks come before every node, and chapter page breaks only before
    ''' chapters. Returns the same object it was given.
    ''' </summary>
    Public Function ApplyPageBreakRule(ByVal ro As C1.C1Preview.RenderObject, ByVal node As PublishNode) As C1.C1Preview.RenderObject
        ' The node's own flag comes first, so it forces a break even when the section's mode has
        ' no page breaking.
        If (node.PageBreak) Then
            ro.BreakBefore = C1.C1Preview.BreakEnum.Page
        ElseIf (node.ID = "CoverPage" Or node.ID = "LegalPage" Or node.ID = "40000000000000000000000000000001" Or node.ID = "40000000000000000000000000000002") Then
            ro.BreakBefore = C1.C1Preview.BreakEnum.Page

        Else
            ' Peek throws InvalidOperationException on an empty stack, so a section must have been
            ' pushed before this runs.
            Select Case PublishSectionNodeStack.Peek.PageBreaking
                Case Data.Sections.PublishPageBreaking.ChapterPageBreaks
                    If node.IsChapter Then
                        ro.BreakBefore = C1.C1Preview.BreakEnum.Page
                    Else
                        ' Set explicitly rather than left alone, so any BreakBefore already on the
                        ' object is cleared.
                        ro.BreakBefore = C1.C1Preview.BreakEnum.None
                    End If
                Case Data.Sections.PublishPageBreaking.ItemPageBreaks
                    ro.BreakBefore = C1.C1Preview.BreakEnum.Page
                Case Else
                    ro.BreakBefore = C1.C1Preview.BreakEnum.None ' no pagebreaking
            End Select
        End If
        ' Returning the same object allows the assign-back pattern ro = ApplyPageBreakRule(ro,
        ' node) used by the image renderer.
        Return ro
    End Function

    ''' <summary>
    ''' Returns Nothing when the section excludes titles, so callers must test for Nothing before
    ''' adding the result.
    ''' </summary>
    Public Function GetHeading(ByVal title As String, Optional ByVal styleName As String = "Headings") As C1.C1Preview.RenderText
        Dim heading As C1.C1Preview.RenderText = Nothing
        If PublishSectionNodeStack.Peek.Head.IncludeTitles Then

            If PublishSectionNodeStack.Peek.Head.Styles.Contains(styleName) Then
                heading = New C1.C1Preview.RenderText(title, PublishSectionNodeStack.Peek.Head.Styles(styleName).Font.Font)
            Else
                heading = New C1.C1Preview.RenderText(title)
            End If
            heading.Style.Padding.Top = New C1.C1Preview.Unit(2, C1.C1Preview.UnitTypeEnum.Point)
            heading.Style.Padding.Bottom = New C1.C1Preview.Unit(1, C1.C1Preview.UnitTypeEnum.Point)
        End If
        Return heading
    End Function
    Public Property PublishProvider() As C1PublishProvider
        Get
            Return Me._publishProvider
        End Get
        Set(ByVal value As C1PublishProvider)
            Me._publishProvider = value
        End Set
    End Property

    Public Property PublishSectionNodeStack() As Stack(Of PublishSectionNode)
        Get
            Return Me._publishSectionNodeStack
        End Get
        Set(ByVal value As Stack(Of PublishSectionNode))
            Me._publishSectionNodeStack = value
        End Set
    End Property

    ''' <summary>
    ''' Any failure, including an empty stack, is swallowed and gives Nothing, the same as a missing
    ''' style; RetrieveStyleItems lets such errors reach the caller.
    ''' </summary>
    Public Function GetFontFromCurrentPublishSectionNodeStyles(ByVal styleName As String) As Font
        Dim font As Font = Nothing
        Try
            Dim pubSectionNode As PublishSectionNode = Me.PublishSectionNodeStack.Peek
            If pubSectionNode.Head.Styles.Contains(styleName) Then
                font = pubSectionNode.Head.Styles(styleName).Font.Font
            End If
        Catch ex As Exception
        End Try

        Return font
    End Function

    ''' <summary>
    ''' Peek throws InvalidOperationException when no section is on the stack.
    ''' </summary>
    Public Function RetrieveStyleItems() As Data.Styles.StyleCollection
        Dim pubSectionNode As PublishSectionNode = Me.PublishSectionNodeStack.Peek
        Return pubSectionNode.Head.Styles
    End Function
End Class
