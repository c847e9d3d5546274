' Starts a document section. The section inherits each parent style it does not define itself, is
' pushed on the shared section stack, and gets a fresh RenderArea that opens a new page with its
' own PageLayout and restarts page numbering at 1. That area is added to the provider body and
' stored as CurrentSectionRenderArea, where later node renderers append their output. Header and
' footer are built through GetHeaderFooterRenderObject as three-cell tables with placeholders
' replaced. A non-empty WatermarkFooter is drawn even when the section has no footer.
Imports System.Drawing

Imports Renvetro.Data
Imports Renvetro.Data.Sections
Imports Renvetro.Data.Styles
Imports Renvetro.Publish
Imports C1.C1Preview

Public Class RenderPublishSectionNode : Inherits Renvetro.Publish.Component1.RenderPublishNode

    Public Sub New(ByVal publishProvider As Renvetro.Publish.Component1.C1PublishProvider, ByVal PublishSectionNodeStack As Stack(Of Renvetro.Publish.PublishSectionNode))
        MyBase.new(publishProvider, PublishSectionNodeStack)
    End Sub

    ''' <summary>
    ''' Executes specific render code for the node of PublishSectionNode class
    ''' </summary>
    ''' <param name="node"></param>
    ''' <remarks></remarks>
    Public Overrides Sub Execute(ByVal node As Renvetro.Publish.PublishNode)

        ' prepare the node
        Dim publishSectionNode As PublishSectionNode
        publishSectionNode = node
        'apply the styles from the parent 

        Dim CurrentParentStyleItem As Styles.StyleItem
        ' Peek needs a parent section already on the stack, since an empty Stack throws. A parent
        ' style is copied only when the child has no style with that ID, so the child's
        ' definitions win. For example, parent {Headings, Body} with child {Headings} keeps the
        ' child's Headings and adds the parent's Body.
        For Each CurrentParentStyleItem In Me.PublishSectionNodeStack.Peek.Head.Styles

            If Not (publishSectionNode.Head.Styles.Contains(CurrentParentStyleItem.ID)) Then
                publishSectionNode.Head.Styles.Add(CurrentParentStyleItem)
            End If
        Next
        ' Pushed after the merge, so nodes rendered next see this section, with its merged styles,
        ' at the top of the stack.
        Me.PublishSectionNodeStack.Push(publishSectionNode)


        ' prepare the render area for the section and add it to the document body
        Dim ra As New RenderArea
        Dim LayoutChange As New LayoutChangeNewPage()
        LayoutChange.PageLayout = New PageLayout
        LayoutChange.PageLayout.PageSettings = New C1PageSettings
        ' LayoutChangeNewPage makes the section begin on a new page that uses pl. The header,
        ' footer and page settings below are all set on pl.
        ra.LayoutChangeBefore = LayoutChange
        Dim pl As PageLayout = LayoutChange.PageLayout

        ' set back the page-numbering to normal for the current section
        ra.PageNumberingChange = New PageNumberingChange(PageNumberingChangeModeEnum.Reset, 1)

        ' add the renderArea to the body
        Me.PublishProvider.Body.Children.Add(ra)
        ' keep track of the current sectionRenderArea
        Me.PublishProvider.CurrentSectionRenderArea = ra

        ' generate the header
        Select Case publishSectionNode.Head.Header.UseHeaderFooter
            Case HeaderFooterItem.UseHeaderFooterEnum.None
                ' A single space rather than no header keeps a header object present, so the
                ' border and padding below still apply.
                pl.PageHeader = New RenderText(" ")
                'Need to put borders on the header if page size has the line top
                If Not (publishSectionNode.Head.PageSetup.Borders Is Nothing) Then
                    If publishSectionNode.Head.PageSetup.Borders.EdgeTop.LineStyle <> LineStyle.None Then pl.PageHeader.Style.Borders.Bottom = LineDef.Default
                End If
                pl.PageHeader.Style.Padding.Bottom = New Unit(0.25, UnitTypeEnum.Inch)

            ' Default and custom headers are both built from the head's Header item. A top page
            ' border becomes a rule under the header text, followed by 0.25 inch of padding.
            Case HeaderFooterItem.UseHeaderFooterEnum.UseDefault, HeaderFooterItem.UseHeaderFooterEnum.UseCustom
                pl.PageHeader = Me.GetHeaderFooterRenderObject(publishSectionNode.Head.Header)
                If Not (publishSectionNode.Head.PageSetup.Borders Is Nothing) Then
                    If publishSectionNode.Head.PageSetup.Borders.EdgeTop.LineStyle <> LineStyle.None Then pl.PageHeader.Style.Borders.Bottom = LineDef.Default
                End If
                pl.PageHeader.Style.Padding.Bottom = New Unit(0.25, UnitTypeEnum.Inch)
        End Select

        ' generate the footer
        Select Case publishSectionNode.Head.Footer.UseHeaderFooter
            Case HeaderFooterItem.UseHeaderFooterEnum.None
                'when the publishSectionNode.Head.Footer.UseHeaderFooter 
                ' is set to No but we still want to display the watermark footer text
                If Not (Me.PublishProvider.WatermarkFooter Is Nothing) AndAlso Me.PublishProvider.WatermarkFooter <> "" Then
                    ' The dummy item carries only an Arial 10 font, so GetHeaderFooterRenderObject
                    ' skips its own font defaulting and shows just the watermark in the centre
                    ' cell.
                    Dim dummyFooter As New HeaderFooterItem
                    dummyFooter.Font = New StyleFont("Arial", "10")
                    pl.PageFooter = Me.GetHeaderFooterRenderObject(dummyFooter, Me.PublishProvider.WatermarkFooter)
                Else
                    pl.PageFooter = New RenderText(" ")
                End If
                If Not (publishSectionNode.Head.PageSetup.Borders Is Nothing) Then
                    If publishSectionNode.Head.PageSetup.Borders.EdgeBottom.LineStyle <> LineStyle.None Then pl.PageFooter.Style.Borders.Top = LineDef.Default
                End If
                pl.PageFooter.Style.Padding.Top = New Unit(0.25, UnitTypeEnum.Inch)
            Case HeaderFooterItem.UseHeaderFooterEnum.UseDefault, HeaderFooterItem.UseHeaderFooterEnum.UseCustom
                ' With a watermark, the section's own footer text is kept and the watermark is
                ' overlaid in the centre cell.
                If Not (Me.PublishProvider.WatermarkFooter Is Nothing) AndAlso Me.PublishProvider.WatermarkFooter <> "" Then
                    pl.PageFooter = Me.GetHeaderFooterRenderObject(publishSectionNode.Head.Footer, Me.PublishProvider.WatermarkFooter)
                Else
                    pl.PageFooter = Me.GetHeaderFooterRenderObject(publishSectionNode.Head.Footer)
                End If
                If Not (publishSectionNode.Head.PageSetup.Borders Is Nothing) Then
                    If publishSectionNode.Head.PageSetup.Borders.EdgeBottom.LineStyle <> LineStyle.None Then pl.PageFooter.Style.Borders.Top = LineDef.Default

                End If

                pl.PageFooter.Style.Padding.Top = New Unit(0.25, UnitTypeEnum.Inch)
        End Select
        ' apply the PageSetup
        ' PageOrientation
        Try
            ' Exceptions here are swallowed. If reading PageSetup fails, or the orientation is
            ' neither value, the page keeps the orientation of the new C1PageSettings.
            Select Case publishSectionNode.Head.PageSetup.PageOrientation
                Case Renvetro.Data.Sections.PageSetup.Orientation.Landscape
                    pl.PageSettings.Landscape = True
                Case Renvetro.Data.Sections.PageSetup.Orientation.Portrait
                    pl.PageSettings.Landscape = False
            End Select
        Catch ex As Exception
        End Try


        ' Margins
        With pl.PageSettings
            ' Margins are assigned one at a time inside the Try. If one read throws, the margins
            ' already set remain and the rest keep their defaults.
            Try
                .BottomMargin = publishSectionNode.Head.PageSetup.Margins.Bottom
                .TopMargin = publishSectionNode.Head.PageSetup.Margins.Top
                .LeftMargin = publishSectionNode.Head.PageSetup.Margins.Left
                .RightMargin = publishSectionNode.Head.PageSetup.Margins.Right
            Catch ex As Exception

            End Try
        End With
        ' page size depends on the software-application used to view the generated document
        ' it is therefor not implemented


    End Sub

    ''' <summary>
    ''' Returns a RenderArea wrapping a one-row table whose cells hold the left, centre and right
    ''' text. When the item has no font, 14 pt Arial is used if centre text exists and 10 pt
    ''' otherwise. That font is written back onto the passed item, so it persists for later calls.
    ''' </summary>
    Private Function GetHeaderFooterRenderObject(ByVal headerFooter As Renvetro.Data.Sections.HeaderFooterItem, Optional ByVal watermarkText As String = "") As RenderObject
        Dim rtrObj As New RenderTable

        If headerFooter.Font Is Nothing Then
            If (Not headerFooter.TextCenter Is Nothing) AndAlso headerFooter.TextCenter <> "" Then
                headerFooter.Font = New Styles.StyleFont("Arial", 14)
            Else
                headerFooter.Font = New Styles.StyleFont("Arial", 10)
            End If
        End If
        rtrObj.Style.Font = headerFooter.Font.Font

        'Left
        rtrObj.Cells(0, 0).RenderObject = Me.GetheaderFooterRenderTextPart(headerFooter.TextLeft, headerFooter.Font.Font, AlignHorzEnum.Near)

        ' The watermark text is named so the centre text, added to the same area, can be
        ' positioned by the expressions watermark.x and watermark.Y and drawn over it.
        If Not watermarkText Is Nothing AndAlso watermarkText <> "" Then
            Dim renderText As New RenderText(watermarkText)
            renderText.Style.FontName = "Arial"
            renderText.Style.FontSize = 18
            renderText.Style.FontBold = True
            renderText.Style.TextColor = Color.DarkGray
            renderText.Style.TextAlignHorz = AlignHorzEnum.Center
            renderText.Name = "watermark"
            Dim raWatermark As New RenderArea
            raWatermark.Children.Add(renderText)
            rtrObj.Cells(0, 1).RenderObject = raWatermark

            Dim rtPart As RenderText = Me.GetheaderFooterRenderTextPart(headerFooter.TextCenter, headerFooter.Font.Font, AlignHorzEnum.Center)
            rtPart.X = "watermark.x"
            rtPart.Y = "watermark.Y"
            raWatermark.Children.Add(rtPart)
        Else
            rtrObj.Cells(0, 1).RenderObject = Me.GetheaderFooterRenderTextPart(headerFooter.TextCenter, headerFooter.Font.Font, AlignHorzEnum.Center)

        End If

        'Right
        rtrObj.Cells(0, 2).RenderObject = Me.GetheaderFooterRenderTextPart(headerFooter.TextRight, headerFooter.Font.Font, AlignHorzEnum.Far)

        ' A watermark gives widths 25/50/25, and empty left and right texts give 5/90/5. Left "A",
        ' centre "Report", right "p" gives 25/50/25 because the centre is longest, and an empty
        ' centre gives 49/2/49. With left text longer than a non-empty centre, no branch matches
        ' and the table's own widths apply.
        If Not watermarkText Is Nothing AndAlso watermarkText <> "" Then
            rtrObj.Cols(0).Width = "25%"
            rtrObj.Cols(1).Width = "50%"
            rtrObj.Cols(2).Width = "25%"
        ElseIf headerFooter.TextLeft.Length = 0 And headerFooter.TextRight.Length = 0 Then
            rtrObj.Cols(0).Width = "5%"
            rtrObj.Cols(1).Width = "90%"
            rtrObj.Cols(2).Width = "5%"
        ElseIf headerFooter.TextCenter.Length > headerFooter.TextRight.Length And headerFooter.TextCenter.Length > headerFooter.TextLeft.Length Then
            rtrObj.Cols(0).Width = "25%"
            rtrObj.Cols(1).Width = "50%"
            rtrObj.Cols(2).Width = "25%"
        ElseIf headerFooter.TextCenter.Length = 0 Then
            rtrObj.Cols(0).Width = "49%"
            rtrObj.Cols(1).Width = "2%"
            rtrObj.Cols(2).Width = "49%"
        End If



        Dim ra As New RenderArea
        ra.Children.Add(rtrObj)

        Return ra

    End Function

    ''' <summary>
    ''' Any alignment other than Near or Far falls back to Center.
    ''' </summary>
    Private Function GetheaderFooterRenderTextPart(ByVal textPart As String, ByVal font As Font, ByVal align As AlignHorzEnum) As RenderText
        Dim rtObj As New RenderText
        rtObj.Style.Font = font

        rtObj.Text = PreprocessHeaderFooterString(textPart)
        Select Case align
            Case AlignHorzEnum.Near
                rtObj.Style.TextAlignHorz = AlignHorzEnum.Near
            Case AlignHorzEnum.Far
                rtObj.Style.TextAlignHorz = AlignHorzEnum.Far
            Case Else
                rtObj.Style.TextAlignHorz = AlignHorzEnum.Center
        End Select

        Return rtObj
    End Function

    Private Function PreprocessHeaderFooterString(ByVal input As String) As String
        'This method replaces special text in the header footer with C1-specific tags, etc.
        Dim output As String

        ' [PAGE#] becomes the [PageNo] tag, which is evaluated on each page during rendering. Time
        ' and date are fixed now in the current culture's short format. Replace compares
        ' case-sensitively here, so [page#] stays as typed.
        output = Replace(input, "[PAGE#]", "[PageNo]")
        output = Replace(output, "[TIME]", Now.ToShortTimeString)
        output = Replace(output, "[DATE]", Date.Today.ToShortDateString)

        Return output

    End Function
End Class
