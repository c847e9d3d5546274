' Contract for producing a chart image, returned as a BlobItem, from a TreeChartModel with
' settable size, font, background color and image format; one Create overload takes the format
' directly.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Web
Imports Renvetro.Data

Public Interface IPublishTreeChart

    Function Create() As BlobItem
    Function Create(ByVal imageFormat As ImageFormat) As BlobItem


    Property ImageFormat() As ImageFormat

    Property Height() As Integer
    Property Width() As Integer
    Property Font() As Font

    Property Model() As TreeChartModel
    Property BackColor() As Color

End Interface
