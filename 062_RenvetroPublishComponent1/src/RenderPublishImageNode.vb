Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.IO
Imports System.Drawing

Public MustInherit Class RenderPublishImageNode
    Inherits RenderPublishNode

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal publishProvider As C1PublishProvider, ByVal PublishSectionNodeStack As Stack(Of PublishSectionNode))
        MyBase.New(publishProvider, PublishSectionNodeStack)

    End Sub
    ''' <summary>
    ''' Nodes that are not PublishImageNode are ignored.
    ''' </summary>
    Public Overrides Sub Execute(ByVal node As PublishNode)

        If TypeOf node Is PublishImageNode Then

            Dim ro As C1.C1Preview.RenderArea = New C1.C1Preview.RenderArea() ' Will contain the Image and will not allow it to jump across pages
            ro = ApplyPageBreakRule(ro, node)

            'use the Most Appropriate Publishnode for Table or Chart Nodes
            Dim imageNode As PublishImageNode
            Dim tableRender As C1.C1Preview.RenderTable

            Dim streamMS As New MemoryStream
            imageNode = node

            imageNode.Image.WriteToStream(streamMS)
            streamMS.Position = 0


            'Convert Image to be acceptable to PDF Exporter
            'PDF Export does not like the "image.png" contained in aymstream memorystream
            '>>so, save it to a Bitmap, create a new memorystream, save back to that,
            'and assign that back to the usable streamMS.
            If TypeOf PublishProvider Is C1PdfExportProvider Then
                ' Only the PDF provider gets the PNG re-encoded through a Bitmap. Other providers
                ' receive the original bytes.
                Dim bImage As Bitmap
                Dim newmsStream As Stream
                bImage = New Bitmap(streamMS)
                newmsStream = New MemoryStream()
                bImage.Save(newmsStream, Imaging.ImageFormat.Png)
                bImage.Dispose()
                newmsStream.Position = 0
                streamMS = newmsStream
            End If


            ' A one-cell table holds the image so padding can indent it. The left padding is
            ' ContentIndent plus 0.25 inch, so ContentIndent 0.5 gives 0.75 inch on the left and
            ' 0.25 on the right.
            tableRender = New C1.C1Preview.RenderTable
            tableRender.Style.Padding.Top = New C1.C1Preview.Unit(1, C1.C1Preview.UnitTypeEnum.Point)
            tableRender.Style.Padding.Left = New C1.C1Preview.Unit(PublishSectionNodeStack.Peek.Head.PageSetup.Margins.ContentIndent + 0.25, C1.C1Preview.UnitTypeEnum.Inch)
            tableRender.Style.Padding.Right = New C1.C1Preview.Unit(0.25, C1.C1Preview.UnitTypeEnum.Inch)

            Dim cellImage As Image
            ' Image.FromStream needs its stream to stay open for the life of the image, so
            ' streamMS is not closed here.
            cellImage = Image.FromStream(streamMS)


            Dim cellRender As C1.C1Preview.TableCell = tableRender.Cells(0, 0)
            tableRender.Cells(0, 0).Image = cellImage
            ' Stretching both ways with KeepAspectRatio scales the image to the cell without
            ' distorting it.
            cellRender.Style.ImageAlign.KeepAspectRatio = True
            cellRender.Style.ImageAlign.StretchVert = True
            cellRender.Style.ImageAlign.StretchHorz = True
            cellRender = Nothing
            ro.Children.Add(tableRender)

            Me.PublishProvider.CurrentSectionRenderArea.Children.Add(ro)

        End If
    End Sub
End Class
