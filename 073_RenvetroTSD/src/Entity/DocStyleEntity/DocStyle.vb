' Gathers every style setting of a document component: box styles, table settings, text layout,
' background, font attributes and spacing. Most settings are wrapped in StyleType and start from
' defaults set here. Those defaults are 10pt Verdana, black text on white, left and top alignment,
' and 100% for sizes and spacings. Clone gives a field-by-field copy.
Imports Renvetro.TSD.Entity.StyleStateEntity
Imports Renvetro.TSD.Interfaces

Imports System.Web.UI.WebControls


Namespace Entity.DocStyleEntity


    <Serializable()> _
     Public Class DocStyle
        Inherits DocumentStyleBase
        Implements System.ICloneable

#Region "Box Styles"

        Public Border As New Renvetro.TSD.Entity.DocStyleEntity.BorderStyle

        Public ImageStyle As New Renvetro.TSD.Entity.DocStyleEntity.ImageStyle

        Public Padding As New Renvetro.TSD.Entity.DocStyleEntity.Padding

        Public Margin As New Renvetro.TSD.Entity.DocStyleEntity.Margin

#End Region

#Region "Font Styles"

        ''' <summary>
        ''' FontStyle is the only setting that starts as Nothing, so code that reads it must check
        ''' for Nothing first.
        ''' </summary>
        Public FontStyle As DocFontStyle = Nothing

#End Region

#Region "Table "

        Public TableStyle As New Renvetro.TSD.Entity.DocStyleEntity.TableStyle

#End Region

#Region "Text Paragraph Styles"

        ''' <summary>
        ''' Width and Height default to 100%, and LineHeight, LetterSpacing and WordSpacing below
        ''' use the same default.
        ''' </summary>
        Public Width As StyleType(Of DocUnit) = New StyleType(Of DocUnit)(New DocUnit("100%"))

        Public Height As StyleType(Of DocUnit) = New StyleType(Of DocUnit)(New DocUnit("100%"))

        Public TextAlignHorz As StyleType(Of HorizontalAlign) = New StyleType(Of HorizontalAlign)(System.Web.UI.WebControls.HorizontalAlign.Left)

        Public TextColor As StyleType(Of System.Drawing.Color) = New StyleType(Of System.Drawing.Color)(Drawing.Color.Black)

        Public TextPosition As New StyleType(Of TextPosition)(Renvetro.TSD.Entity.DocStyleEntity.TextPosition.NORMAL)

#End Region

#Region "Background Styles"

        ''' <summary>
        ''' This background alignment is a separate setting from TextAlignHorz above, though both
        ''' start at Left.
        ''' </summary>
        Public HorizontalAlign As StyleType(Of HorizontalAlign) = New StyleType(Of HorizontalAlign)(System.Web.UI.WebControls.HorizontalAlign.Left)

        Public VerticalAlign As StyleType(Of System.Web.UI.WebControls.VerticalAlign) = New StyleType(Of System.Web.UI.WebControls.VerticalAlign)(System.Web.UI.WebControls.VerticalAlign.Top)

        Public BgColor As StyleType(Of System.Drawing.Color) = New StyleType(Of System.Drawing.Color)(Drawing.Color.White)

#End Region

#Region "Font Attributes"

        Public FontBold As StyleType(Of Boolean) = New StyleType(Of Boolean)(False)

        ''' <summary>
        ''' DocUnit parses "10pt" into a Point unit with the value 10.
        ''' </summary>
        Public FontSize As StyleType(Of DocUnit) = New StyleType(Of DocUnit)(New DocUnit("10pt"))

        ''' <summary>
        ''' The default creates a System.Drawing FontFamily for Verdana, and that constructor throws
        ''' if the font is not installed.
        ''' </summary>
        Public FontName As StyleType(Of DocFontFamily) = New StyleType(Of DocFontFamily)(New DocFontFamily(New Drawing.FontFamily("Verdana")))

        Public FontItalic As StyleType(Of Boolean) = New StyleType(Of Boolean)(False)

        Public FontStrikeOut As StyleType(Of Boolean) = New StyleType(Of Boolean)(False)

        Public FontUnderLine As StyleType(Of Boolean) = New StyleType(Of Boolean)(False)

#End Region

#Region "Line spacings"

        Public LineHeight As StyleType(Of DocUnit) = New StyleType(Of DocUnit)(New DocUnit("100%"))
        Public LetterSpacing As StyleType(Of DocUnit) = New StyleType(Of DocUnit)(New DocUnit("100%"))
        Public WordSpacing As StyleType(Of DocUnit) = New StyleType(Of DocUnit)(New DocUnit("100%"))

#End Region

        Public Function Clone() As Object Implements System.ICloneable.Clone

            ' MemberwiseClone copies field references only. The copy therefore shares every
            ' StyleType and box style object with the original, and a change made through either
            ' copy shows in both.
            Return Me.MemberwiseClone

        End Function

    End Class

End Namespace
