Imports System.Drawing

Imports Renvetro.Data
Imports Renvetro.Publish
Imports C1.C1Preview

''' <summary>
''' Lays out the TOC section like any other section. It then registers its area and an empty
''' RenderToc on the provider, and text nodes fill in the entries through PopulateTOCEntry.
''' </summary>
Public Class RenderPublishTOCSectionNode : Inherits RenderPublishSectionNode
    Public Sub New(ByVal publishProvider As C1PublishProvider, ByVal PublishSectionNodeStack As Stack(Of PublishSectionNode))
        MyBase.new(publishProvider, PublishSectionNodeStack)

    End Sub

    ''' <summary>
    ''' Executes specific render code for the node of PublishTOCSectionNode class
    ''' </summary>
    ''' <param name="node"></param>
    ''' <remarks></remarks>
    Public Overrides Sub Execute(ByVal node As Publish.PublishNode)

        ' Must run first. It creates CurrentSectionRenderArea and pushes this section, and both
        ' are read below.
        MyBase.Execute(node)
        ' keep track of the toc-renderArea
        Me.PublishProvider.TOCSectionRenderArea = Me.PublishProvider.CurrentSectionRenderArea
        Me.PublishProvider.PublishTOCSectionNode = node


        Dim rToc As New RenderToc
        rToc.Style.Padding.Top = New Unit(1, UnitTypeEnum.Inch)
        Me.PublishProvider.RenderTOC = rToc
        ' Check to see what style is set for the TOCHeadings
        If Me.PublishSectionNodeStack.Peek.Head.Styles.Contains("TOCHeadings") Then
            rToc.Style.Font = Me.PublishSectionNodeStack.Peek.Head.Styles("TOCHeadings").Font.Font
        Else
            ' set style to Arial 9 pt
            rToc.Style.Font = New Font("Arial", 9)
        End If

    End Sub
End Class
