' Turns style-class declarations into settings on a DocStyle object. The input is either a class
' block string, which DocStyleInterpreter parses into StyleClass objects, or a single StyleClass
' that has already been parsed. Adapt then walks every attribute of every class and maps the names
' it recognises onto DocStyle members: colors, border sides, sizes, fonts, margins, padding and
' spacing. The constructors only store their inputs, so nothing is parsed or written until Adapt
' is called. Later attributes overwrite earlier ones, so the order of classes and attributes
' decides the final style.
Imports Renvetro.TSD.Entity
Imports Renvetro.TSD.Entity.DocStyleEntity
Imports Renvetro.TSD.Entity.StyleClassEntity
Imports Renvetro.TSD.Interpreter

Namespace Adapters
    ''' <summary>
    ''' Holds one input, either raw block text or a parsed class, and one target DocStyle. Each call
    ''' to Adapt applies the same attributes again over whatever the target holds at that moment; on
    ''' the string path the text is also parsed again.
    ''' </summary>
    Public Class StyleClassAdapter

        ''' <summary>
        ''' Target that Adapt writes into. It is either the prototype given to a constructor or a
        ''' new DocStyle, so its earlier values stay in place for every property the classes do not
        ''' set.
        ''' </summary>
        Private _DocStyle As DocStyle
        ''' <summary>
        ''' Set only by the StyleClass constructor. When it is Nothing, Adapt parses _classBlock
        ''' instead.
        ''' </summary>
        Private _Class As StyleClass
        ''' <summary>
        ''' Raw class text, read only when _Class is Nothing. It stays Nothing when the StyleClass
        ''' constructor is used.
        ''' </summary>
        Private _classBlock As String

        ''' <summary>
        ''' Returns the class given to the StyleClass constructor. After either string constructor
        ''' it stays Nothing, even after Adapt, because the parsed classes are never stored in
        ''' _Class.
        ''' </summary>
        ReadOnly Property StyleClass() As StyleClass
            Get
                Return _Class
            End Get
        End Property


        ''' <summary>
        ''' Keeps the block text and the prototype. The prototype's existing values survive wherever
        ''' the parsed attributes do not override them.
        ''' </summary>
        Sub New(ByVal classBlock As String, ByRef prototypeStyle As DocStyle)
            _classBlock = classBlock
            _DocStyle = prototypeStyle

        End Sub

        ''' <summary>
        ''' Works like the prototype form but starts from a new DocStyle, so only the attributes in
        ''' the block add values beyond DocStyle's own defaults.
        ''' </summary>
        Sub New(ByVal classBlock As String)
            _classBlock = classBlock
            _DocStyle = New DocStyle
        End Sub

        ''' <summary>
        ''' Adapts one parsed class. _classBlock remains Nothing, which is harmless because Adapt
        ''' never reads it when _Class is set.
        ''' </summary>
        Sub New(ByVal StyleClass As StyleClass, ByRef prototypeStyle As DocStyle)
            _Class = StyleClass
            _DocStyle = prototypeStyle

        End Sub

        ''' <summary>
        ''' Picks the class list, then applies each attribute in turn through one Select Case on the
        ''' attribute name. Every branch first checks that the attribute holds a value of the needed
        ''' type (Color, Size, FontFamily, StyleCode or Weight) and then uses only the first such
        ''' value. An attribute without a value of that type leaves the style as it was.
        ''' </summary>
        Public Sub Adapt()
            Dim classes As List(Of StyleClass)
            ' Both sources end up as one List, so the loop below does not depend on where the
            ' classes came from.
            If _Class Is Nothing Then
                ' Interpret has to run before Classes is read, because the list only exists after
                ' parsing. The second argument is passed through as given.
                Dim _inter As New DocStyleInterpreter(_classBlock, True)
                _inter.Interpret()
                classes = _inter.Classes
            Else
                ' Wraps the single class in a list so it goes through the same loop as parsed
                ' classes.
                classes = New List(Of StyleClass)
                classes.Add(_Class)
            End If
            ' All classes write into the same _DocStyle. If two classes both set color, the one
            ' later in the list wins.
            For Each cls As StyleClass In classes

                ' Attributes are applied in the order they were declared. With "border-color: red"
                ' followed by "border-top-color: blue", the top ends blue and the other three
                ' sides red. The reverse order leaves all four sides red.
                For Each classAttribute As StyleClassAttribute In cls.Attributes
                    ' The empty Catch limits any failure to the current attribute. If
                    ' ColorTranslator.FromHtml rejects the text, or Drawing.FontFamily cannot find
                    ' the named font, that assignment is skipped and the loop moves on to the next
                    ' attribute. Assignments already made earlier in the same branch stay in
                    ' place.
                    Try
                        ' Names not listed here fall through with no effect. The listed names
                        ' whose branch is empty, such as background-image, the -style variants or
                        ' text-align, behave the same way.
                        Select Case classAttribute.Name
                            ' background and background-color are handled the same way. The first
                            ' Color value is parsed with ColorTranslator.FromHtml, which accepts
                            ' forms such as "#ff0000" or a known color name like "red".
                            Case "background"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Color) Then
                                    _DocStyle.BgColor.Value = ColorTranslator.FromHtml(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Color).FirstValue)
                                End If

                            Case "background-color"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Color) Then
                                    _DocStyle.BgColor.Value = ColorTranslator.FromHtml(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Color).FirstValue)
                                End If

                            Case "background-image"

                            Case "background-position"

                            Case "background-repeat"

                            ' The single-side properties change one side only. Color and width are
                            ' set separately, so setting one leaves the other as it was.
                            Case "border-top-color"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Color) Then
                                    _DocStyle.Border.Top.LineColor.Value = ColorTranslator.FromHtml(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Color).FirstValue)
                                End If

                            Case "border-top-style"

                            Case "border-top-width"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Size) Then
                                    _DocStyle.Border.Top.LineWidth.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Size).FirstValue)
                                End If

                            ' The side shorthand sets color and width independently. A value with
                            ' only a Size part changes the top width and keeps the existing top
                            ' color, and a value with only a Color part does the reverse.
                            Case "border-top"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Color) Then
                                    _DocStyle.Border.Top.LineColor.Value = ColorTranslator.FromHtml(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Color).FirstValue)
                                End If
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Size) Then
                                    _DocStyle.Border.Top.LineWidth.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Size).FirstValue)
                                End If

                            Case "border-bottom-color"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Color) Then
                                    _DocStyle.Border.Bottom.LineColor.Value = ColorTranslator.FromHtml(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Color).FirstValue)
                                End If

                            Case "border-bottom-style"

                            Case "border-bottom-width"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Size) Then
                                    _DocStyle.Border.Bottom.LineWidth.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Size).FirstValue)
                                End If

                            Case "border-bottom"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Color) Then
                                    _DocStyle.Border.Bottom.LineColor.Value = ColorTranslator.FromHtml(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Color).FirstValue)
                                End If
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Size) Then
                                    _DocStyle.Border.Bottom.LineWidth.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Size).FirstValue)
                                End If

                            Case "border-left-color"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Color) Then
                                    _DocStyle.Border.Left.LineColor.Value = ColorTranslator.FromHtml(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Color).FirstValue)
                                End If

                            Case "border-left-style"

                            Case "border-left-width"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Size) Then
                                    _DocStyle.Border.Left.LineWidth.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Size).FirstValue)
                                End If

                            Case "border-left"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Color) Then
                                    _DocStyle.Border.Left.LineColor.Value = ColorTranslator.FromHtml(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Color).FirstValue)
                                End If
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Size) Then
                                    _DocStyle.Border.Left.LineWidth.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Size).FirstValue)
                                End If

                            Case "border-right-color"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Color) Then
                                    _DocStyle.Border.Right.LineColor.Value = ColorTranslator.FromHtml(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Color).FirstValue)
                                End If

                            Case "border-right-style"

                            Case "border-right-width"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Size) Then
                                    _DocStyle.Border.Right.LineWidth.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Size).FirstValue)
                                End If

                            Case "border-right"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Color) Then
                                    _DocStyle.Border.Right.LineColor.Value = ColorTranslator.FromHtml(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Color).FirstValue)
                                End If
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Size) Then
                                    _DocStyle.Border.Right.LineWidth.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Size).FirstValue)
                                End If

                            ' The color is parsed once into Right and then assigned to the other
                            ' three sides, so all four receive the same Color.
                            Case "border-color"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Color) Then
                                    _DocStyle.Border.Right.LineColor.Value = ColorTranslator.FromHtml(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Color).FirstValue)
                                    _DocStyle.Border.Left.LineColor.Value = _DocStyle.Border.Right.LineColor.Value
                                    _DocStyle.Border.Top.LineColor.Value = _DocStyle.Border.Right.LineColor.Value
                                    _DocStyle.Border.Bottom.LineColor.Value = _DocStyle.Border.Right.LineColor.Value
                                End If

                            Case "border-style"

                            ' Uses the same fan-out as border-color: the DocUnit built for Right
                            ' is assigned to Left, Top and Bottom.
                            Case "border-width"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Size) Then
                                    _DocStyle.Border.Right.LineWidth.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Size).FirstValue)
                                    _DocStyle.Border.Left.LineWidth.Value = _DocStyle.Border.Right.LineWidth.Value
                                    _DocStyle.Border.Top.LineWidth.Value = _DocStyle.Border.Right.LineWidth.Value
                                    _DocStyle.Border.Bottom.LineWidth.Value = _DocStyle.Border.Right.LineWidth.Value
                                End If

                            ' Full shorthand that combines border-color and border-width. A value
                            ' with only a Size part, or only a Color part, updates just that
                            ' aspect on all four sides.
                            Case "border"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Color) Then
                                    _DocStyle.Border.Right.LineColor.Value = ColorTranslator.FromHtml(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Color).FirstValue)
                                    _DocStyle.Border.Left.LineColor.Value = _DocStyle.Border.Right.LineColor.Value
                                    _DocStyle.Border.Top.LineColor.Value = _DocStyle.Border.Right.LineColor.Value
                                    _DocStyle.Border.Bottom.LineColor.Value = _DocStyle.Border.Right.LineColor.Value
                                End If
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Size) Then
                                    _DocStyle.Border.Right.LineWidth.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Size).FirstValue)
                                    _DocStyle.Border.Left.LineWidth.Value = _DocStyle.Border.Right.LineWidth.Value
                                    _DocStyle.Border.Top.LineWidth.Value = _DocStyle.Border.Right.LineWidth.Value
                                    _DocStyle.Border.Bottom.LineWidth.Value = _DocStyle.Border.Right.LineWidth.Value
                                End If

                            Case "vertical-align"

                            ' height and width each take the first Size value wrapped in a
                            ' DocUnit. The max- and min- variants have empty branches and change
                            ' nothing.
                            Case "height"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Size) Then
                                    _DocStyle.Height.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Size).FirstValue)
                                End If

                            Case "max-height"

                            Case "min-height"


                            Case "width"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Size) Then
                                    _DocStyle.Width.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Size).FirstValue)
                                End If

                            Case "max-width"


                            Case "min-width"

                            ' Only the first FontFamily value is used, so later fallback families
                            ' are never tried. Drawing.FontFamily throws for a font that is not
                            ' installed, and the Try above then leaves FontName unchanged.
                            Case "font-family"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.FontFamily) Then
                                    _DocStyle.FontName.Value = New DocFontFamily(New Drawing.FontFamily(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.FontFamily).FirstValue))
                                End If

                            ' Builds the size from the first Size value in the same way as height
                            ' and width.
                            Case "font-size"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Size) Then
                                    _DocStyle.FontSize.Value = New DocUnit((classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Size).FirstValue))
                                End If

                            Case "font-size-adjust"

                            Case "font-stretch"

                            ' Only "italic" sets FontItalic. Values such as "normal" or "oblique"
                            ' match no inner case, so a True set by an earlier attribute is never
                            ' cleared here.
                            Case "font-style"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.StyleCode) Then
                                    Select Case classAttribute.GetFirstValueByType(StyleClassAttributeValueType.StyleCode).FirstValue
                                        Case "italic"
                                            _DocStyle.FontItalic.Value = True
                                    End Select
                                End If

                            Case "font-variant"

                            Case "font-weight"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Weight) Then
                                    ' FontBold is True when the text starts with "bold" or when
                                    ' Val reads a number of at least 600. For example, "bold" and
                                    ' "bolder" give True, "700" gives Val 700 and so True, "400"
                                    ' gives False, and "normal" gives Val 0 and so False. Unlike
                                    ' font-style, this branch can reset FontBold to False.
                                    _DocStyle.FontBold.Value = (classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue.StartsWith("bold") OrElse Val(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue) >= 600)
                                End If

                            ' Shorthand that applies each part it finds, in the same way as
                            ' font-family, font-size, font-style and font-weight. Parts with no
                            ' value of their type leave the existing settings untouched.
                            Case "font"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.FontFamily) Then
                                    _DocStyle.FontName.Value = New DocFontFamily(New Drawing.FontFamily(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.FontFamily).FirstValue))
                                End If
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Size) Then
                                    _DocStyle.FontSize.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Size).FirstValue)
                                End If
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.StyleCode) Then
                                    Select Case classAttribute.GetFirstValueByType(StyleClassAttributeValueType.StyleCode).FirstValue
                                        Case "italic"
                                            _DocStyle.FontItalic.Value = True
                                    End Select
                                End If

                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Weight) Then
                                    _DocStyle.FontBold.Value = (classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue.StartsWith("bold") OrElse Val(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue) >= 600)
                                End If

                            ' Each margin side gets a DocUnit built from the attribute's first
                            ' matching value. The other sides stay as they were.
                            Case "margin-top"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Weight) Then
                                    _DocStyle.Margin.TOP.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue)
                                End If
                            Case "margin-right"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Weight) Then
                                    _DocStyle.Margin.RIGHT.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue)
                                End If
                            Case "margin-bottom"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Weight) Then
                                    _DocStyle.Margin.BOTTOM.Value = New DocUnit((classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue))
                                End If
                            Case "margin-left"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Weight) Then
                                    _DocStyle.Margin.LEFT.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue)
                                End If
                            ' Single-value shorthand: one DocUnit goes to TOP and is then assigned
                            ' to BOTTOM, LEFT and RIGHT. Only the first matching value is read, so
                            ' an attribute carrying several values still gives all four sides that
                            ' first one.
                            Case "margin"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Weight) Then
                                    _DocStyle.Margin.TOP.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue)
                                    _DocStyle.Margin.BOTTOM.Value = _DocStyle.Margin.TOP.Value
                                    _DocStyle.Margin.LEFT.Value = _DocStyle.Margin.TOP.Value
                                    _DocStyle.Margin.RIGHT.Value = _DocStyle.Margin.TOP.Value
                                End If

                            ' Padding mirrors margin side by side: each branch touches only its
                            ' own side.
                            Case "padding-top"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Weight) Then
                                    _DocStyle.Padding.TOP.Value = New DocUnit((classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue))
                                End If
                            Case "padding-right"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Weight) Then
                                    _DocStyle.Padding.RIGHT.Value = New DocUnit((classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue))
                                End If
                            Case "padding-bottom"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Weight) Then
                                    _DocStyle.Padding.BOTTOM.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue)
                                End If
                            Case "padding-left"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Weight) Then
                                    _DocStyle.Padding.LEFT.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue)
                                End If
                            ' Uses the same fan-out as margin: TOP is built first and its value is
                            ' then assigned to the other three sides.
                            Case "padding"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Weight) Then
                                    _DocStyle.Padding.TOP.Value = New DocUnit(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue)
                                    _DocStyle.Padding.BOTTOM.Value = _DocStyle.Padding.TOP.Value
                                    _DocStyle.Padding.LEFT.Value = _DocStyle.Padding.TOP.Value
                                    _DocStyle.Padding.RIGHT.Value = _DocStyle.Padding.TOP.Value
                                End If

                            ' Text color uses the same FromHtml parsing as the background
                            ' branches, so an unreadable color is skipped through the Catch.
                            Case "color"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Color) Then
                                    _DocStyle.TextColor.Value = ColorTranslator.FromHtml(classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Color).FirstValue)
                                End If

                            Case "direction"

                            ' line-height, letter-spacing and word-spacing each store a DocUnit
                            ' built from the first matching value.
                            Case "line-height"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Weight) Then
                                    _DocStyle.LineHeight.Value = New DocUnit((classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue))
                                End If

                            Case "letter-spacing"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Weight) Then
                                    _DocStyle.LetterSpacing.Value = New DocUnit((classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue))
                                End If

                            ' The text-* and white-space names are matched but leave the style
                            ' unchanged.
                            Case "text-align"


                            Case "text-decoration"


                            Case "text-indent"


                            Case "text-shadow"


                            Case "text-transform"


                            Case "white-space"


                            ' Last mapped name. It follows the same single-value pattern as
                            ' letter-spacing and, like every branch, runs inside the per-attribute
                            ' Try.
                            Case "word-spacing"
                                If classAttribute.HasTypeValue(StyleClassAttributeValueType.Weight) Then
                                    _DocStyle.WordSpacing.Value = New DocUnit((classAttribute.GetFirstValueByType(StyleClassAttributeValueType.Weight).FirstValue))


                                End If

                        End Select
                    Catch ex As Exception

                    End Try

                Next
            Next

        End Sub
    End Class


End Namespace
