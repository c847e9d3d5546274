' Converts styling between a Renvetro DocStyle entity and a C1 preview Style, and the constructor
' that runs fixes the direction: HydrateC1Style copies the entity onto the C1 style, and
' HydrateDocStyle copies a smaller set of properties back. Both objects are kept and exposed
' read-only, so callers read the result from whichever side was filled. The path toward C1 also
' checks which faces of the named font can be created, and it may write font flags back into the
' entity.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Imports Renvetro.TSD.Converter
Imports Renvetro.TSD.Entity

Imports C1.C1Preview

Imports System.Web.UI.WebControls

Public Class StyleConverter

#Region "private decls"
    Private _docStyle As DocStyleEntity.DocStyle
    Private _C1style As C1.C1Preview.Style
#End Region

#Region "IDocProperty"

    Public ReadOnly Property DocStyle() As DocStyleEntity.DocStyle
        Get
            Return _docStyle
        End Get
    End Property


    Public ReadOnly Property C1Style() As C1.C1Preview.Style
        Get
            Return _C1style
        End Get
    End Property

#End Region

#Region "ctor"
    ''' <summary>
    ''' A new RenderArea is built only to get a default Style to fill, and that style is then filled
    ''' from the entity.
    ''' </summary>
    Public Sub New(ByVal docStyle As Renvetro.TSD.Entity.DocStyleEntity.DocStyle)
        _docStyle = docStyle
        Dim ra As New C1.C1Preview.RenderArea()
        _C1style = ra.Style
        HydrateC1Style()
    End Sub

    ''' <summary>
    ''' Style first, entity second: the entity is overwritten from the style.
    ''' </summary>
    Public Sub New(ByVal C1Style As C1.C1Preview.Style, ByVal docStyle As DocStyleEntity.DocStyle)
        _C1style = C1Style
        _docStyle = docStyle
        HydrateDocStyle()
    End Sub

    ''' <summary>
    ''' Entity first, style second: the given style is overwritten from the entity, so swapping the
    ''' argument order reverses the direction of the copy.
    ''' </summary>
    Public Sub New(ByVal docStyle As DocStyleEntity.DocStyle, ByVal C1Style As C1.C1Preview.Style)
        _C1style = C1Style
        _docStyle = docStyle
        HydrateC1Style()
    End Sub
#End Region

#Region "methods"

    Private Sub HydrateC1Style()
        Dim commonFont As Font
        Dim isValid As Boolean
        Dim isFoundBold As Boolean
        Dim isFoundItalic As Boolean
        Dim isFoundUnderLine As Boolean
        Dim isFoundStrikeOut As Boolean
        _C1style.FontName = _docStyle.FontName.Value.Name
        ' The size is converted to points in place, which changes the entity's own unit before the
        ' number is read.
        If _docStyle.FontSize.Value.Type <> UnitType.Point Then _docStyle.FontSize.Value.ConvertTo(Renvetro.TSD.Converter.SizeConverter.ConversionType.Point)
        ' A size of zero falls back to 10 points.
        If _docStyle.FontSize.Value.Value = 0 Then
            _C1style.FontSize = CSng("10")
        Else
            _C1style.FontSize = _docStyle.FontSize.Value.Value
        End If
        'checkin supported fonts and style for C1 Doc.Compoment
        Try
            ' Each probe builds a 1-point font of the named family in one face and then disposes
            ' it; a face that throws leaves its flag false, and for the four styled faces it also
            ' skips copying that flag from the entity.
            commonFont = New Font(_C1style.FontName, 1, FontStyle.Regular)
            commonFont.Dispose()
            isValid = True
        Catch ex As Exception
        End Try
        Try
            commonFont = New Font(_C1style.FontName, 1, FontStyle.Bold)
            commonFont.Dispose()
            isFoundBold = True

            _C1style.FontBold = _docStyle.FontBold.Value
        Catch ex As Exception
        End Try
        Try
            commonFont = New Font(_C1style.FontName, 1, FontStyle.Italic)
            commonFont.Dispose()
            isFoundItalic = True
            _C1style.FontItalic = _docStyle.FontItalic.Value
        Catch ex As Exception
        End Try
        Try
            commonFont = New Font(_C1style.FontName, 1, FontStyle.Underline)
            commonFont.Dispose()
            isFoundUnderLine = True
            _C1style.FontUnderline = _docStyle.FontUnderLine.Value
        Catch ex As Exception
        End Try
        Try
            commonFont = New Font(_C1style.FontName, 1, FontStyle.Strikeout)
            commonFont.Dispose()
            isFoundStrikeOut = True
            _C1style.FontStrikeout = _docStyle.FontStrikeOut.Value
        Catch ex As Exception
        End Try
        ' When none of the four C1 flags ended up set and the regular face could not be created,
        ' the first face that probed successfully, in the order bold, italic, underline,
        ' strikeout, is switched on in both objects; Exit Try stops after the first one.
        If _C1style.FontBold = Nothing And _
            _C1style.FontItalic = Nothing And _
            _C1style.FontUnderline = Nothing And _
            _C1style.FontStrikeout = Nothing Then
            If Not isValid Then
                Try
                    If isFoundBold Then
                        _C1style.FontBold = True
                        _docStyle.FontBold.Value = True
                        Exit Try
                    End If
                    If isFoundItalic Then
                        _C1style.FontItalic = True
                        _docStyle.FontItalic.Value = True
                        Exit Try
                    End If
                    If isFoundUnderLine Then
                        _C1style.FontUnderline = True
                        _docStyle.FontUnderLine.Value = True
                        Exit Try
                    End If
                    If isFoundStrikeOut Then
                        _C1style.FontStrikeout = True
                        _docStyle.FontStrikeOut.Value = True
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
        ' Alignment values other than center, right or left leave FlowAlign as it was.
        If _docStyle.HorizontalAlign.Value = HorizontalAlign.Center Then
            _C1style.FlowAlign = FlowAlignEnum.Center
        ElseIf _docStyle.HorizontalAlign.Value = HorizontalAlign.Right Then
            _C1style.FlowAlign = FlowAlignEnum.Right
        ElseIf _docStyle.HorizontalAlign.Value = HorizontalAlign.Left Then
            _C1style.FlowAlign = FlowAlignEnum.Left
        End If
        'default doc 
        _C1style.TextColor = _docStyle.TextColor.Value
        ' The entity's alignment enums sit one above the C1 ones, so an entity value of 2 becomes
        ' 1 here, and HydrateDocStyle adds the 1 back.
        _C1style.TextAlignHorz = _docStyle.TextAlignHorz.Value - 1
        _C1style.TextAlignVert = _docStyle.VerticalAlign.Value - 1
        _C1style.TextPosition = _docStyle.TextPosition.Value
        _C1style.BackColor = _docStyle.BgColor.Value
        ' Only the top border's width and colour are read, and they are applied to all four sides.
        _C1style.Borders.All = New C1.C1Preview.LineDef(DocUnitConverter.ConvertToComponentOneUnit(_docStyle.Border.Top.LineWidth.Value), _docStyle.Border.Top.LineColor.Value)
        ' All is applied first so that any side set on its own below overrides it; sides that were
        ' never set keep whatever the style already had.
        If _docStyle.Padding.All.HasBeenSet Then _C1style.Padding.All = DocUnitConverter.ConvertToComponentOneUnit(_docStyle.Padding.All.Value)
        If _docStyle.Padding.TOP.HasBeenSet Then _C1style.Padding.Top = DocUnitConverter.ConvertToComponentOneUnit(_docStyle.Padding.TOP.Value)
        If _docStyle.Padding.BOTTOM.HasBeenSet Then _C1style.Padding.Bottom = DocUnitConverter.ConvertToComponentOneUnit(_docStyle.Padding.BOTTOM.Value)
        If _docStyle.Padding.LEFT.HasBeenSet Then _C1style.Padding.Left = DocUnitConverter.ConvertToComponentOneUnit(_docStyle.Padding.LEFT.Value)
        If _docStyle.Padding.RIGHT.HasBeenSet Then _C1style.Padding.Right = DocUnitConverter.ConvertToComponentOneUnit(_docStyle.Padding.RIGHT.Value)
        ' The shifted horizontal value is turned into its numeric string, and Enum.Parse maps that
        ' string to the ImageAlignHorzEnum member with the same number.
        _C1style.ImageAlign.AlignHorz = [Enum].Parse(GetType(ImageAlignHorzEnum), (_docStyle.TextAlignHorz.Value - 1).ToString(), True)
        _C1style.LineSpacing = _docStyle.LineHeight.Value.Value
    End Sub

    ''' <summary>
    ''' Copies back only fonts, colours, alignment and text position; padding, borders, flow
    ''' alignment and line spacing are not read back.
    ''' </summary>
    Private Sub HydrateDocStyle()
        _docStyle.FontBold.Value = _C1style.FontBold
        _docStyle.FontItalic.Value = _C1style.FontItalic
        ' Builds a FontFamily from the C1 font name and wraps it in the entity's font type.
        _docStyle.FontName.Value = New Renvetro.TSD.DocFontFamily(New FontFamily(_C1style.FontName))
        ' Only the number is written, so the entity's existing unit type stays as it was.
        _docStyle.FontSize.Value.Value = _C1style.FontSize
        _docStyle.TextColor.Value = _C1style.TextColor
        'default doc 
        _docStyle.TextAlignHorz.Value = _C1style.TextAlignHorz + 1
        _docStyle.VerticalAlign.Value = _C1style.TextAlignVert + 1
        _docStyle.TextPosition.Value = _C1style.TextPosition
        _docStyle.BgColor.Value = _C1style.BackColor
        _docStyle.FontUnderLine.Value = _C1style.FontUnderline
        _docStyle.FontStrikeOut.Value = _C1style.FontStrikeout

    End Sub

#End Region

End Class
