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

    ' An em size keeps its value in the preview unit and in the caller's DocUnit.
    <Fact>
    Public Sub EmSizeKeepsItsValueForThePreview()
        Dim Size As New DocUnit("2em")
        Dim Preview As C1.C1Preview.Unit = DocUnitConverter.ConvertToComponentOneUnit(Size)
        Assert.Equal(2.0, Preview.Value)
        Assert.Equal(C1.C1Preview.UnitTypeEnum.Em, Preview.Units)
        Assert.Equal(2.0, Size.Value)
    End Sub

End Class
