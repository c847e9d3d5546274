Imports System.Drawing.Imaging
Imports System.IO
Imports Renvetro.Data

''' <summary>
''' Shows a tree chart model, drawn by TreeChartImageFactory on a TreeChartPanel as large as the
''' chart (the control scrolls over it), and publishes the chart as an image. The layout follows
''' the control's width: a chart wider than that is drawn as an indented list.
''' </summary>
Public Class DisplayTreeChart
    Inherits System.Windows.Forms.UserControl
    Implements IDisplayTreechart, IPublishTreeChart

    Private WithEvents _model As TreeChartModel
    Private WithEvents _panel As New TreeChartPanel
    Private _imageFormat As ImageFormat = System.Drawing.Imaging.ImageFormat.Png

    Public Sub New()
        ' The factory clears the whole panel itself, so the background fill is skipped.
        _panel.UseOnPaintBackground = False
        _panel.Size = New Size(1, 1)
        Controls.Add(_panel)
    End Sub

    Public Property Model() As TreeChartModel Implements IDisplayTreechart.Model, IPublishTreeChart.Model
        Get
            Return _model
        End Get
        Set(ByVal value As TreeChartModel)
            _model = value
            Refresh()
        End Set
    End Property

    Public Property ImageFormat() As ImageFormat Implements IPublishTreeChart.ImageFormat
        Get
            Return _imageFormat
        End Get
        Set(ByVal value As ImageFormat)
            _imageFormat = value
        End Set
    End Property

    Public Overrides Property Font() As Font Implements IPublishTreeChart.Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As Font)
            MyBase.Font = value
            _panel.Invalidate()
        End Set
    End Property

    Public Overrides Property BackColor() As Color Implements IPublishTreeChart.BackColor
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            MyBase.BackColor = value
            _panel.Invalidate()
        End Set
    End Property

    Private Property PublishWidth() As Integer Implements IPublishTreeChart.Width
        Get
            Return Width
        End Get
        Set(ByVal value As Integer)
            Width = value
        End Set
    End Property

    Private Property PublishHeight() As Integer Implements IPublishTreeChart.Height
        Get
            Return Height
        End Get
        Set(ByVal value As Integer)
            Height = value
        End Set
    End Property

    Public Overrides Sub Refresh() Implements IDisplayTreechart.Refresh
        _panel.Invalidate()
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' A new factory for every drawing, since a factory keeps its level totals from one paint to
    ''' the next.
    ''' </summary>
    Private Function CreateFactory() As TreeChartImageFactory
        Return New TreeChartImageFactory(_model, BackColor, Width, Height, Font)
    End Function

    Public Function Create() As BlobItem Implements IPublishTreeChart.Create
        Return Create(ImageFormat)
    End Function

    ''' <summary>
    ''' The image is the size of the whole chart; a first drawing on a scratch bitmap measures it.
    ''' </summary>
    Public Function Create(ByVal imageFormat As ImageFormat) As BlobItem Implements IPublishTreeChart.Create
        Dim chartSize As Size
        Using scratch As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(scratch)
            Dim factory As TreeChartImageFactory = CreateFactory()
            factory.Paint(g)
            chartSize = factory.ChartSize
        End Using
        Dim bmpStream As New MemoryStream
        Using bmp As New Bitmap(chartSize.Width, chartSize.Height), g As Graphics = Graphics.FromImage(bmp)
            CreateFactory().Paint(g)
            bmp.Save(bmpStream, System.Drawing.Imaging.ImageFormat.Bmp)
        End Using
        bmpStream.Position = 0
        Dim blob As New BlobItem(Renvetro.Editor.ImageHelper.ConvertBitmap(bmpStream, imageFormat))
        ' As for charts: the lowercase format name, but "jpg" for Jpeg.
        If imageFormat.Equals(System.Drawing.Imaging.ImageFormat.Jpeg) Then
            blob.Extension = "jpg"
        Else
            blob.Extension = LCase(imageFormat.ToString)
        End If
        Return blob
    End Function

    Private Sub _panel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _panel.Paint
        If _model Is Nothing Then
            e.Graphics.Clear(BackColor)
            Return
        End If
        Dim factory As TreeChartImageFactory = CreateFactory()
        factory.Paint(e.Graphics)
        If _panel.Size <> factory.ChartSize Then _panel.Size = factory.ChartSize
    End Sub

    Private Sub _model_Update(ByVal sender As Object) Handles _model.Update
        _panel.Invalidate()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        _panel.Invalidate()
    End Sub

End Class
