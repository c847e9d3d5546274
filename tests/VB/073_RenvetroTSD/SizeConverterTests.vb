Imports Renvetro.TSD.Converter
Imports Renvetro.TSD.Entity.DocStyleEntity
Imports Xunit

Public Class SizeConverterTests

    ' As publishing sizes a font given in percent: 150% of the 16px (12pt) default is 18pt.
    <Fact>
    Public Sub PercentFontSizeBecomesPointsOfTheDefaultSize()
        Dim Size As New DocUnit("150%")
        Size.ConvertTo(SizeConverter.ConversionType.Point)
        Assert.InRange(Size.Value, 17.5, 18.5)
    End Sub

    ' Pixel sizes between the bands still find the nearest HTML font size.
    <Fact>
    Public Sub PixelsBetweenBandsBecomeAnHtmlSize()
        Assert.Equal("6", SizeConverter.ConvertTo(SizeConverter.ConversionType.Pixel, SizeConverter.ConversionType.HTMLDocumentSize, 30))
        Assert.Equal("3", SizeConverter.ConvertTo(SizeConverter.ConversionType.Pixel, SizeConverter.ConversionType.HTMLDocumentSize, 18.5))
    End Sub

End Class
