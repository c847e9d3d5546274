' Renders an image node into the current section. The image bytes are written to a memory stream,
' loaded as an Image and placed, centered and unstretched, in cell (0,0) of a RenderTable inside a
' RenderArea. That area first goes through the base ApplyPageBreakRule and is then appended to the
' provider's CurrentSectionRenderArea, which a section renderer must already have set. Nodes that
' are not PublishImageNode are ignored.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO

Imports Renvetro.Data
Imports C1.C1Preview

Public Class RenderPublishOrgChartNode : Inherits RenderPublishImageNode

    Public Sub New(ByVal publishProvider As Renvetro.Publish.Component1.C1PublishProvider, ByVal PublishSectionNodeStack As System.Collections.Generic.Stack(Of Renvetro.Publish.PublishSectionNode))
        MyBase.New(publishProvider, PublishSectionNodeStack)
    End Sub

    Public Overrides Sub Execute(ByVal node As Renvetro.Publish.PublishNode)
        If TypeOf node Is PublishImageNode Then
            '            renders an image
            Dim renderArea As New RenderArea
            renderArea = MyBase.ApplyPageBreakRule(renderArea, node)
            Dim renderTable As RenderTable

            ' Add a cell with an image-object:    
            Dim image As Image
            Dim publishImageNode As PublishImageNode
            Dim stream As New MemoryStream

            ' Load a Bitmap from the image stream    
            publishImageNode = node
            publishImageNode.Image.WriteToStream(stream)
            ' Rewind after writing, otherwise Bitmap and Image.FromStream would start reading at
            ' the end of the stream.
            stream.Position = 0
            'change the image to a bitmap for the pie
            If CType(node, Renvetro.Data.DataItem).ID = "MarketAnalysisPie" Then 'Assigned direct reference but can make generic
                ' Only the node with ID MarketAnalysisPie is re-encoded as BMP, and only under PDF
                ' export. The bitmap can be disposed after Save because its bytes now sit in
                ' bitmapStream.
                If TypeOf PublishProvider Is C1PdfExportProvider Then 'for pdfExport only

                    Dim bmp As New Bitmap(stream)
                    Dim bitmapStream As Stream = New MemoryStream()
                    bmp.Save(bitmapStream, ImageFormat.Bmp)
                    bmp.Dispose()
                    bitmapStream.Position = 0
                    stream = bitmapStream
                End If

            End If
            renderTable = New RenderTable()
            ' The stream is left open because Image.FromStream needs it for as long as the image
            ' is used.
            image = Image.FromStream(stream)

            With renderTable.Cells(0, 0)
                renderTable.Cells(0, 0).Image = image
                .Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Center
                .Style.ImageAlign.StretchVert = False
                .Style.ImageAlign.StretchHorz = False
            End With
            renderArea.Children.Add(renderTable)

            Me.PublishProvider.CurrentSectionRenderArea.Children.Add(renderArea)
        End If
    End Sub
End Class
