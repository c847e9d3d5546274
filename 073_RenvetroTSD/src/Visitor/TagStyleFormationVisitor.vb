' Styles each parsed document tag from its HTML attributes, as an IDocTagVisitor with one method
' per tag type. Each visit method reads the tag's AttributeState entries from DocStates. It
' matches the attribute name in PreAttributeMatch, reads the value text from PostAttributeMatch,
' and writes the results into the tag's Style. Plain attributes are handled first, then defaults
' or attributes that depend on the tag, and each method ends by applying class and inline style
' rules through StyleClassAdapter. Where a later step assigns the same Style property, it replaces
' the earlier value. Class names are looked up in the StyleClass list given to the constructor,
' which every method shares.
Imports Renvetro.TSD.Entity.DocTagEntity
Imports Renvetro.TSD.Entity.DocStyleEntity
Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Entity.DocStateEntity
Imports Renvetro.TSD.Adapters
Imports Renvetro.TSD.Entity.StyleClassEntity
Imports Renvetro.TSD.Entity.DocTagEntity.ListTagEntity

Namespace Visitor

    ''' <summary>
    ''' The class keeps no state but the class list, so one instance can style many tags, and each
    ''' visit method touches only the tag it is given. No method assigns its Boolean result, so
    ''' every visit method returns False.
    ''' </summary>
    Public Class TagStyleFormationVisitor
        Implements IDocTagVisitor

        ''' <summary>
        ''' Every class lookup searches these definitions. Matching ignores case on Name and the
        ''' first match in list order wins, so with classes named "Note" and "note" only the earlier
        ''' one is ever used.
        ''' </summary>
        Private _classDefinitions As List(Of StyleClass)

        ''' <summary>
        ''' The constructor stores the caller's list reference itself, so classes added to that list
        ''' later are found by later visits. Every method loops over this list when it meets a class
        ''' attribute, so it must not be Nothing.
        ''' </summary>
        Sub New(ByVal classDefinitions As List(Of StyleClass))
            _classDefinitions = classDefinitions
        End Sub


        ''' <summary>
        ''' Content tags get no attribute styling here; the function assigns nothing and returns
        ''' False.
        ''' </summary>
        Public Function visitContentTag(ByVal docTag As ContentTag) As Boolean Implements IDocTagVisitor.visitContentTag

        End Function

        ''' <summary>
        ''' Styles a general HTML tag in three passes over the same attributes: plain attributes
        ''' with inline style and class in the order written, then fixed defaults chosen by tag
        ''' name, then class rules once more. The inline style attribute is applied only in the
        ''' first pass, so tag defaults are written after it. Class rules run again after the
        ''' defaults.
        ''' </summary>
        Public Function visitHTMLTag(ByVal docTag As HTMLTag) As Boolean Implements IDocTagVisitor.visitHTMLTag

            Dim mystate As AttributeState
            Dim classAdapter As StyleClassAdapter
            ' In this first pass an align or bgcolor value that cannot be parsed, e.g. "middle",
            ' is skipped, and later attributes, tag defaults and classes are still applied.
            For Each mystate In docTag.DocStates.FindByState(GetType(AttributeState))
                With mystate
                    ' PreAttributeMatch holds the attribute name and PostAttributeMatch its value
                    ' text; any name not listed here is ignored in this pass.
                    Select Case mystate.PreAttributeMatch
                        Case "width"
                            ' Val reads the leading number and ignores the rest, so "120px" and
                            ' "120%" both give DocUnit(120), and text with no leading digits gives
                            ' 0. The unit written in the attribute is dropped.
                            docTag.Style.Width.Value = New DocUnit(Val(mystate.PostAttributeMatch))
                        Case "height"
                            docTag.Style.Height.Value = New DocUnit(Val(mystate.PostAttributeMatch))
                        Case "align"
                            Try
                                ' Parsing ignores case, so "CENTER" and "center" both give Center.
                                ' When Parse throws, neither alignment property is set, because
                                ' the first assignment is never reached.
                                docTag.Style.HorizontalAlign.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), mystate.PostAttributeMatch, True)
                                docTag.Style.TextAlignHorz.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), mystate.PostAttributeMatch, True)
                            Catch ex As Exception
                            End Try
                        Case "border"
                            ' A border replaces the whole LineDefinition for all sides with a
                            ' black line of the given width, so border="2" gives black lines of
                            ' DocUnit(2) on every side.
                            docTag.Style.Border.All = New LineDefinition(Drawing.Color.Black, New DocUnit(Val(mystate.PostAttributeMatch)))
                        Case "bgcolor"
                            Try
                                docTag.Style.BgColor.Value = Drawing.ColorTranslator.FromHtml(mystate.PostAttributeMatch)
                            Catch ex As Exception
                            End Try
                        Case "style"
                            ' Inline style text goes to a StyleClassAdapter built from the raw
                            ' text and the tag's Style. Here it runs once, at its place among the
                            ' attributes, before the tag defaults below.
                            classAdapter = New StyleClassAdapter(mystate.PostAttributeMatch, docTag.Style)
                            classAdapter.Adapt()
                        Case "class"
                            ' Names are compared lower-cased, so class="Header" finds a definition
                            ' named "header". An unknown name leaves foundClassDef as Nothing and
                            ' the attribute is skipped.
                            Dim foundClassDef As StyleClass = Nothing
                            For Each [myClass] As StyleClass In _classDefinitions
                                If [myClass].Name.ToLower = mystate.PostAttributeMatch.ToLower Then
                                    foundClassDef = [myClass]
                                    Exit For
                                End If
                            Next
                            If foundClassDef IsNot Nothing Then
                                classAdapter = New StyleClassAdapter(foundClassDef, docTag.Style)
                                classAdapter.Adapt()
                            End If
                    End Select
                End With
            Next
            ' Tag defaults are chosen by the tag name. The many empty cases give those tags no
            ' default, exactly as for any name not listed at all.
            Select Case docTag.Name
                Case "!--"
                Case "!DOCTYPE"
                Case "a"
                    ' Links are underlined and blue. These assignments come after the first pass,
                    ' so a colour set there by the style attribute is replaced here, while a class
                    ' is applied again in the final pass.
                    docTag.Style.FontUnderLine.Value = True
                    docTag.Style.TextColor.Value = Drawing.Color.Blue
                Case "abbr"
                Case "acronym"
                Case "address"
                Case "applet"
                Case "area"
                Case "b"
                    docTag.Style.FontBold.Value = True
                Case "base"
                Case "basefont"
                Case "bdo"
                Case "big"
                    ' big and small use fixed sizes, 20pt here and 6pt for small, not sizes
                    ' relative to the surrounding text.
                    docTag.Style.FontSize.Value = New DocUnit("20pt")
                Case "blockquote"
                    ' A blockquote is indented by a 10pt left padding and gets no other change.
                    docTag.Style.Padding.LEFT.Value = New DocUnit("10pt")
                Case "body"
                Case "br"
                Case "button"
                Case "caption"
                Case "center"
                Case "cite"
                Case "code"
                Case "col"
                Case "colgroup"
                Case "dd"
                Case "del"
                Case "dfn"
                Case "dir"
                Case "div"
                    ' For div the align attribute is parsed again after the defaults, with one Try
                    ' per attribute, so a value that cannot be parsed skips only that attribute.
                    ' It writes the same two alignment properties as the first pass.
                    For Each mystate In docTag.DocStates.FindByState(GetType(AttributeState))
                        With mystate
                            Try
                                Select Case mystate.PreAttributeMatch
                                    Case "align"
                                        docTag.Style.HorizontalAlign.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), mystate.PostAttributeMatch, True)
                                        docTag.Style.TextAlignHorz.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), mystate.PostAttributeMatch, True)
                                End Select
                            Catch ex As Exception
                            End Try
                        End With
                    Next
                Case "dl"
                Case "dt"
                Case "em"
                    docTag.Style.FontItalic.Value = True
                Case "fieldset"
                Case "font"
                    ' font attributes are read only here, not in the first pass. Each attribute
                    ' has its own Try, so a failing face or colour leaves the other font
                    ' attributes applied.
                    For Each mystate In docTag.DocStates.FindByState(GetType(AttributeState))
                        With mystate
                            Try
                                Select Case mystate.PreAttributeMatch
                                    Case "size"
                                        ' The size is stored as the bare number from Val, so
                                        ' size="3" gives DocUnit(3) and size="+1" gives
                                        ' DocUnit(1).
                                        docTag.Style.FontSize.Value = New DocUnit(Val(mystate.PostAttributeMatch))
                                    Case "name"
                                        ' name and face are handled the same way.
                                        ' System.Drawing.FontFamily throws when no installed
                                        ' family has that name, and the Catch then leaves FontName
                                        ' as it was.
                                        docTag.Style.FontName.Value = New DocFontFamily(New Drawing.FontFamily(mystate.PostAttributeMatch))
                                    Case "face"
                                        docTag.Style.FontName.Value = New DocFontFamily(New Drawing.FontFamily(mystate.PostAttributeMatch))
                                    Case "color"
                                        ' ColorTranslator.FromHtml takes "#rrggbb" or a named
                                        ' colour, so "red" and "#ff0000" both give red. Text it
                                        ' cannot read throws and is skipped.
                                        docTag.Style.TextColor.Value = Drawing.ColorTranslator.FromHtml(mystate.PostAttributeMatch)

                                End Select
                            Catch ex As Exception
                            End Try
                        End With
                    Next
                Case "form"
                Case "frame"
                Case "frameset"
                Case "head"
                Case "h1"
                    ' Heading sizes step down from 28pt for h1, through 24, 21, 18 and 15, to 12pt
                    ' for h6.
                    docTag.Style.FontSize.Value = New DocUnit("28pt")
                Case "h2"
                    docTag.Style.FontSize.Value = New DocUnit("24pt")
                Case "h3"
                    docTag.Style.FontSize.Value = New DocUnit("21pt")
                Case "h4"
                    docTag.Style.FontSize.Value = New DocUnit("18pt")
                Case "h5"
                    docTag.Style.FontSize.Value = New DocUnit("15pt")
                Case "h6"
                    docTag.Style.FontSize.Value = New DocUnit("12pt")
                Case "hr"
                Case "html"
                Case "i"
                    docTag.Style.FontItalic.Value = True
                Case "iframe"
                Case "img"
                Case "input"
                Case "ins"
                Case "kbd"
                Case "label"
                Case "legend"
                Case "li"
                Case "link"
                Case "map"
                Case "menu"
                Case "meta"
                Case "noframes"
                Case "noscript"
                Case "object"
                Case "ol"
                Case "optgroup"
                Case "option"
                Case "p"
                    ' Paragraphs get the same per-attribute align handling as div.
                    For Each mystate In docTag.DocStates.FindByState(GetType(AttributeState))
                        With mystate
                            Try
                                Select Case mystate.PreAttributeMatch
                                    Case "align"
                                        docTag.Style.HorizontalAlign.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), mystate.PostAttributeMatch, True)
                                        docTag.Style.TextAlignHorz.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), mystate.PostAttributeMatch, True)
                                End Select
                            Catch ex As Exception
                            End Try
                        End With
                    Next
                Case "param"
                Case "pre"
                Case "q"
                Case "s"
                Case "samp"
                Case "script"
                Case "select"
                Case "small"
                    docTag.Style.FontSize.Value = New DocUnit("6pt")
                Case "span"
                Case "strike"
                    docTag.Style.FontStrikeOut.Value = True
                Case "strong"
                    docTag.Style.FontBold.Value = True
                Case "style"
                Case "sub"
                    ' sub and sup only set TextPosition; the font size is left as it is.
                    docTag.Style.TextPosition.Value = TextPosition.SUBSCRIPT
                Case "sup"
                    docTag.Style.TextPosition.Value = TextPosition.SUPERSCRIPT
                Case "table"
                Case "tbody"
                Case "td"
                Case "textarea"
                Case "tfoot"
                Case "th"
                Case "thead"
                Case "title"
                Case "tr"
                Case "tt"
                Case "u"
                    docTag.Style.FontUnderLine.Value = True
                Case "ul"
                Case "var"
            End Select

            ' Final pass: only class attributes are applied, in attribute order, now after the tag
            ' defaults. A class that is found is therefore adapted twice, once in the first pass
            ' and once here.
            Dim myattribute As AttributeState
            Dim tempClassDef As StyleClass
            For Each myattribute In docTag.DocStates.FindByState(GetType(AttributeState))
                With myattribute
                    Select Case .PreAttributeMatch
                        Case "class"
                            tempClassDef = Nothing
                            For Each [myClass] As StyleClass In _classDefinitions
                                If [myClass].Name.ToLower = myattribute.PostAttributeMatch.ToLower Then
                                    tempClassDef = [myClass]
                                    Exit For
                                End If
                            Next
                            If tempClassDef IsNot Nothing Then
                                classAdapter = New StyleClassAdapter(tempClassDef, docTag.Style)
                                classAdapter.Adapt()
                            End If
                    End Select
                End With
            Next

        End Function

        ''' <summary>
        ''' Styles an image tag. Alignment is first reset to NotSet, then plain attributes are read,
        ''' then class and style attributes are applied in the order written.
        ''' </summary>
        Public Function visitImageListTag(ByVal imageTag As ImageTag) As Boolean Implements IDocTagVisitor.visitImageListTag
            'When Images are translated we do not need to apply an Align Style
            imageTag.Style.HorizontalAlign.Value = Web.UI.WebControls.HorizontalAlign.NotSet
            Dim mystate As AttributeState
            ' Each attribute has its own Try, so an unreadable colour or align value skips only
            ' that attribute. An align attribute still sets HorizontalAlign after the reset above.
            For Each mystate In imageTag.DocStates.FindByState(GetType(AttributeState))
                With mystate
                    Try
                        Select Case mystate.PreAttributeMatch
                            Case "width"
                                ' Image sizes are always pixels: width="120" becomes "120px", and
                                ' width="50%" also becomes "50px", because Val drops the percent
                                ' sign.
                                imageTag.Style.Width.Value = New DocUnit(Val(mystate.PostAttributeMatch) & "px")
                            Case "height"
                                imageTag.Style.Height.Value = New DocUnit(Val(mystate.PostAttributeMatch) & "px")
                            Case "align"
                                imageTag.Style.HorizontalAlign.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), mystate.PostAttributeMatch, True)
                                imageTag.Style.TextAlignHorz.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), mystate.PostAttributeMatch, True)
                            Case "border"
                                imageTag.Style.Border.All = New LineDefinition(Drawing.Color.Black, New DocUnit(Val(mystate.PostAttributeMatch)))
                            Case "bgcolor"
                                imageTag.Style.BgColor.Value = Drawing.ColorTranslator.FromHtml(mystate.PostAttributeMatch)
                            Case "vspace"
                                ' vspace and hspace build System.Web.UI.WebControls.Unit values
                                ' from the number, and that constructor treats a plain number as
                                ' pixels. So vspace="5" gives 5px above and below.
                                imageTag.Style.ImageStyle.VSpace.Value.TOP.Value = New Web.UI.WebControls.Unit(Val(mystate.PostAttributeMatch))
                                imageTag.Style.ImageStyle.VSpace.Value.BOTTOM.Value = New Web.UI.WebControls.Unit(Val(mystate.PostAttributeMatch))
                            Case "hspace"
                                ' hspace fills the LEFT and RIGHT members of the same VSpace value
                                ' whose TOP and BOTTOM vspace sets, so both spacings end up in
                                ' that one box.
                                imageTag.Style.ImageStyle.VSpace.Value.LEFT.Value = New Web.UI.WebControls.Unit(Val(mystate.PostAttributeMatch))
                                imageTag.Style.ImageStyle.VSpace.Value.RIGHT.Value = New Web.UI.WebControls.Unit(Val(mystate.PostAttributeMatch))

                        End Select
                    Catch ex As Exception
                    End Try
                End With
            Next
            Dim tempClassDef As StyleClass = Nothing
            Dim classAdapter As StyleClassAdapter
            ' class and style are handled in a single pass in the order written. For class="a"
            ' style="...", the class is adapted first and the inline text second, and an unknown
            ' class name is skipped. This loop has no Try, so an exception from the adapter
            ' reaches the caller.
            For Each mystate In imageTag.DocStates.FindByState(GetType(AttributeState))
                With mystate
                    If mystate.PreAttributeMatch = "class" Then
                        tempClassDef = Nothing
                        For Each [myClass] As StyleClass In _classDefinitions
                            If [myClass].Name.ToLower = mystate.PostAttributeMatch.ToLower Then
                                tempClassDef = [myClass]
                                Exit For
                            End If
                        Next
                        If tempClassDef IsNot Nothing Then
                            classAdapter = New StyleClassAdapter(tempClassDef, imageTag.Style)
                            classAdapter.Adapt()
                        End If
                    ElseIf mystate.PreAttributeMatch = "style" Then
                        classAdapter = New StyleClassAdapter(mystate.PostAttributeMatch, imageTag.Style)
                        classAdapter.Adapt()
                    End If
                End With
            Next
        End Function

        Public Function visitListItemListTag(ByVal listItemListTag As ListItemListTag) As Boolean Implements IDocTagVisitor.visitListItemListTag

            Dim myState As AttributeState
            ' An align or bgcolor value that cannot be parsed is skipped, so class and style are
            ' still applied.
            For Each myState In listItemListTag.DocStates.FindByState(GetType(AttributeState))
                ' List-item tags take only width, height, align, border and bgcolor from plain
                ' attributes. Every other attribute name falls through here and is left to the
                ' class and style pass.
                Select Case myState.PreAttributeMatch
                    Case "width"
                        ' Width and height keep only the number from Val, with no unit text added,
                        ' unlike the pixel units used for images.
                        listItemListTag.Style.Width.Value = New DocUnit(Val(myState.PostAttributeMatch))
                    Case "height"
                        listItemListTag.Style.Height.Value = New DocUnit(Val(myState.PostAttributeMatch))
                    Case "align"
                        Try
                            listItemListTag.Style.HorizontalAlign.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), myState.PostAttributeMatch, True)
                            listItemListTag.Style.TextAlignHorz.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), myState.PostAttributeMatch, True)
                        Catch ex As Exception
                        End Try
                    Case "border"
                        listItemListTag.Style.Border.All = New LineDefinition(Drawing.Color.Black, New DocUnit(Val(myState.PostAttributeMatch)))
                    Case "bgcolor"
                        Try
                            listItemListTag.Style.BgColor.Value = Drawing.ColorTranslator.FromHtml(myState.PostAttributeMatch)
                        Catch ex As Exception
                        End Try
                End Select
            Next

            Dim tempClassDef As StyleClass
            Dim classAdapter As StyleClassAdapter

            ' Second pass: class and style are applied in the order they appear, after every plain
            ' attribute, so they are written after width, border and the rest.
            For Each myState In listItemListTag.DocStates.FindByState(GetType(AttributeState))

                If myState.PreAttributeMatch = "class" Then
                    tempClassDef = Nothing
                    For Each [myClass] As StyleClass In _classDefinitions
                        If [myClass].Name.ToLower = myState.PostAttributeMatch.ToLower Then
                            tempClassDef = [myClass]
                            Exit For
                        End If
                    Next
                    If tempClassDef IsNot Nothing Then
                        classAdapter = New StyleClassAdapter(tempClassDef, listItemListTag.Style)
                        classAdapter.Adapt()
                    End If
                ElseIf myState.PreAttributeMatch = "style" Then
                    classAdapter = New StyleClassAdapter(myState.PostAttributeMatch, listItemListTag.Style)
                    classAdapter.Adapt()
                End If
            Next

        End Function

        ''' <summary>
        ''' Ordered lists are styled exactly like list items. The two methods differ only in their
        ''' parameter type, so keeping them alike means changing both.
        ''' </summary>
        Public Function visitOrderedListTag(ByVal orderedListTag As OrderedListTag) As Boolean Implements IDocTagVisitor.visitOrderedListTag

            Dim myState As AttributeState
            ' Same order and skipping rules as visitListItemListTag: plain attributes, then
            ' class and style in attribute order.
            For Each myState In orderedListTag.DocStates.FindByState(GetType(AttributeState))
                Select Case myState.PreAttributeMatch
                    Case "width"
                        orderedListTag.Style.Width.Value = New DocUnit(Val(myState.PostAttributeMatch))
                    Case "height"
                        orderedListTag.Style.Height.Value = New DocUnit(Val(myState.PostAttributeMatch))
                    Case "align"
                        Try
                            orderedListTag.Style.HorizontalAlign.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), myState.PostAttributeMatch, True)
                            orderedListTag.Style.TextAlignHorz.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), myState.PostAttributeMatch, True)
                        Catch ex As Exception
                        End Try
                    Case "border"
                        orderedListTag.Style.Border.All = New LineDefinition(Drawing.Color.Black, New DocUnit(Val(myState.PostAttributeMatch)))
                    Case "bgcolor"
                        Try
                            orderedListTag.Style.BgColor.Value = Drawing.ColorTranslator.FromHtml(myState.PostAttributeMatch)
                        Catch ex As Exception
                        End Try
                End Select
            Next

            Dim tempClassDef As StyleClass
            Dim classAdapter As StyleClassAdapter
            ' As for list items, a class name with no matching definition is skipped, and inline
            ' style is always adapted.
            For Each myState In orderedListTag.DocStates.FindByState(GetType(AttributeState))
                If myState.PreAttributeMatch = "class" Then
                    tempClassDef = Nothing
                    For Each [myClass] As StyleClass In _classDefinitions
                        If [myClass].Name.ToLower = myState.PostAttributeMatch.ToLower Then
                            tempClassDef = [myClass]
                            Exit For
                        End If
                    Next
                    If tempClassDef IsNot Nothing Then
                        classAdapter = New StyleClassAdapter(tempClassDef, orderedListTag.Style)
                        classAdapter.Adapt()
                    End If
                ElseIf myState.PreAttributeMatch = "style" Then
                    classAdapter = New StyleClassAdapter(myState.PostAttributeMatch, orderedListTag.Style)
                    classAdapter.Adapt()
                End If
            Next

        End Function

        ''' <summary>
        ''' Styles table, row and cell tags in three passes: common attributes, then attributes that
        ''' depend on the tag name, then class and inline style. Each attribute in every pass has
        ''' its own Try, so one bad value never stops the others, and the second pass can replace
        ''' values from the first.
        ''' </summary>
        Public Function visitTableTag(ByVal htmlTag As TableTag) As Boolean Implements IDocTagVisitor.visitTableTag

            Dim mystate As AttributeState
            For Each mystate In htmlTag.DocStates.FindByState(GetType(AttributeState))
                With mystate
                    Try
                        Select Case mystate.PreAttributeMatch
                            Case "width"
                                ' A width counts as percent only when its text contains "%",
                                ' such as "80%". Any other text, such as "600" or "600px",
                                ' gives pixels ("600px").
                                If Not mystate.PostAttributeMatch.Contains("%") Then
                                    htmlTag.Style.Width.Value = New DocUnit(Val(mystate.PostAttributeMatch) & "px")
                                Else
                                    htmlTag.Style.Width.Value = New DocUnit(Val(mystate.PostAttributeMatch) & "%")
                                End If
                            Case "height"
                                ' Table height keeps only the number here. For table and td tags,
                                ' the second pass replaces it with the raw text.
                                htmlTag.Style.Height.Value = New DocUnit(Val(mystate.PostAttributeMatch))
                            Case "align"
                                htmlTag.Style.HorizontalAlign.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), mystate.PostAttributeMatch, True)
                                htmlTag.Style.TextAlignHorz.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), mystate.PostAttributeMatch, True)
                            Case "border"
                                htmlTag.Style.Border.All = New LineDefinition(Drawing.Color.Black, New DocUnit(Val(mystate.PostAttributeMatch)))
                            Case "bgcolor"
                                htmlTag.Style.BgColor.Value = Drawing.ColorTranslator.FromHtml(mystate.PostAttributeMatch)
                        End Select
                    Catch ex As Exception
                    End Try
                End With
            Next

            ' The second pass switches on the tag's own name, so only table, tr and td get these
            ' extra attributes. A TableTag with any other name gets only the first and third
            ' passes.
            For Each mystate In htmlTag.DocStates.FindByState(GetType(AttributeState))
                With mystate
                    Try
                        Select Case htmlTag.Name
                            Case "table"
                                Select Case mystate.PreAttributeMatch
                                    Case "cellpadding"
                                        ' Table cell padding and spacing are divided by ten:
                                        ' cellpadding="5" gives DocUnit(0.5) and cellpadding="10"
                                        ' gives DocUnit(1). The td case below keeps the number as
                                        ' written, so a td with cellpadding="10" gets DocUnit(10).
                                        htmlTag.Style.TableStyle.CellPadding.Value = New DocUnit(Val(mystate.PostAttributeMatch) / 10)
                                    Case "cellspacing"
                                        htmlTag.Style.TableStyle.CellSpacing.Value = New DocUnit(Val(mystate.PostAttributeMatch) / 10)
                                    Case "align"
                                        htmlTag.Style.HorizontalAlign.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), mystate.PostAttributeMatch, True)
                                        htmlTag.Style.TextAlignHorz.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), mystate.PostAttributeMatch, True)
                                    Case "bgcolor"
                                        ' As in the first pass, the colour is read from the raw
                                        ' text, so "#336699" or a colour name is parsed as
                                        ' written.
                                        htmlTag.Style.BgColor.Value = Drawing.ColorTranslator.FromHtml(mystate.PostAttributeMatch)
                                    Case "border"
                                        ' This sets colour and width on the LineDefinition the
                                        ' first pass created for the same attribute, now with px:
                                        ' border="2" first gives DocUnit(2) there and then "2px"
                                        ' here.
                                        htmlTag.Style.Border.All.LineColor.Value = Drawing.Color.Black
                                        htmlTag.Style.Border.All.LineWidth.Value = New DocUnit(Val(mystate.PostAttributeMatch) & "px")
                                    Case "height"
                                        ' Height goes to DocUnit as raw text, so "100px" or "50%"
                                        ' keeps its unit, replacing the number-only value from the
                                        ' first pass.
                                        htmlTag.Style.Height.Value = New DocUnit(mystate.PostAttributeMatch)

                                End Select
                            Case "tr"
                                Select Case mystate.PreAttributeMatch
                                    Case "align"
                                        ' HorizontalAlign has no Middle member, so "middle" is
                                        ' rewritten to "center" before parsing. The first pass
                                        ' failed on "middle" and skipped it, so this is where the
                                        ' alignment takes effect. The AttributeState itself is
                                        ' changed, so anything reading this attribute later sees
                                        ' "center".
                                        If mystate.PostAttributeMatch.ToLower = "middle" Then
                                            mystate.PostAttributeMatch = "center"
                                        End If
                                        htmlTag.Style.HorizontalAlign.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), mystate.PostAttributeMatch, True)
                                        htmlTag.Style.TextAlignHorz.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), mystate.PostAttributeMatch, True)
                                End Select
                            Case "td"
                                Select Case mystate.PreAttributeMatch
                                    Case "align"
                                        ' Cells get the same "middle" rewrite as rows, changing
                                        ' the stored attribute text as well.
                                        If mystate.PostAttributeMatch.ToLower = "middle" Then
                                            mystate.PostAttributeMatch = "center"
                                        End If
                                        htmlTag.Style.HorizontalAlign.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), mystate.PostAttributeMatch, True)
                                        htmlTag.Style.TextAlignHorz.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), mystate.PostAttributeMatch, True)
                                    Case "bgcolor"
                                        htmlTag.Style.BgColor.Value = Drawing.ColorTranslator.FromHtml(mystate.PostAttributeMatch)
                                    Case "height"
                                        htmlTag.Style.Height.Value = New DocUnit(mystate.PostAttributeMatch)
                                    Case "valign"
                                        ' valign parses into VerticalAlign, which has a Middle
                                        ' member, so "middle" works here without rewriting; a
                                        ' value such as "baseline" throws and is skipped.
                                        htmlTag.Style.VerticalAlign.Value = System.Enum.Parse(GetType(Web.UI.WebControls.VerticalAlign), mystate.PostAttributeMatch, True)
                                    Case "width"
                                        ' Cell width is passed as raw text, so width="25%" keeps
                                        ' its percent unit, unlike the number-or-px choice of the
                                        ' first pass.
                                        htmlTag.Style.Width.Value = New DocUnit(mystate.PostAttributeMatch)
                                    Case "colspan"
                                        ' colspan and rowspan store the plain number from Val, so
                                        ' colspan="3" gives 3 and text without leading digits
                                        ' gives 0.
                                        htmlTag.Style.TableStyle.ColSpan.Value = Val(mystate.PostAttributeMatch)
                                    Case "rowspan"
                                        htmlTag.Style.TableStyle.RowSpan.Value = Val(mystate.PostAttributeMatch)
                                    Case "cellpadding"
                                        htmlTag.Style.TableStyle.CellPadding.Value = New DocUnit(Val(mystate.PostAttributeMatch))
                                    Case "cellspacing"
                                        htmlTag.Style.TableStyle.CellSpacing.Value = New DocUnit(Val(mystate.PostAttributeMatch))
                                End Select

                        End Select
                    Catch ex As Exception
                    End Try
                End With
            Next
            Dim classAdapter As StyleClassAdapter
            ' Third pass: class and style in attribute order. Continue For goes on to the next
            ' attribute when the class name is unknown, leaving the Try without running the
            ' adapter.
            For Each mystate In htmlTag.DocStates.FindByState(GetType(AttributeState))
                With mystate
                    Try
                        If mystate.PreAttributeMatch = "class" Then
                            Dim tempClassDef As StyleClass = Nothing
                            For Each [myClass] As StyleClass In _classDefinitions
                                If [myClass].Name.ToLower = mystate.PostAttributeMatch.ToLower Then
                                    tempClassDef = [myClass]
                                    Exit For
                                End If
                            Next
                            If tempClassDef Is Nothing Then Continue For
                            classAdapter = New StyleClassAdapter(tempClassDef, htmlTag.Style)
                            classAdapter.Adapt()
                        ElseIf mystate.PreAttributeMatch = "style" Then
                            classAdapter = New StyleClassAdapter(mystate.PostAttributeMatch, htmlTag.Style)
                            classAdapter.Adapt()
                        End If
                    Catch ex As Exception
                    End Try
                End With
            Next

        End Function

        ''' <summary>
        ''' Unordered lists follow the same steps and skipping rules as ordered lists and list
        ''' items.
        ''' </summary>
        Public Function visitUnOrderedListTag(ByVal unOrderedListTag As UnOrderedListTag) As Boolean Implements IDocTagVisitor.visitUnOrderedListTag

            Dim myState As AttributeState
            ' Same order and skipping rules as the other list visitors: plain attributes, then
            ' class and style in attribute order.
            For Each myState In unOrderedListTag.DocStates.FindByState(GetType(AttributeState))
                Select Case myState.PreAttributeMatch
                    Case "width"
                        unOrderedListTag.Style.Width.Value = New DocUnit(Val(myState.PostAttributeMatch))
                    Case "height"
                        unOrderedListTag.Style.Height.Value = New DocUnit(Val(myState.PostAttributeMatch))
                    Case "align"
                        Try
                            unOrderedListTag.Style.HorizontalAlign.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), myState.PostAttributeMatch, True)
                            unOrderedListTag.Style.TextAlignHorz.Value = System.Enum.Parse(GetType(Web.UI.WebControls.HorizontalAlign), myState.PostAttributeMatch, True)
                        Catch ex As Exception
                        End Try
                    Case "border"
                        unOrderedListTag.Style.Border.All = New LineDefinition(Drawing.Color.Black, New DocUnit(Val(myState.PostAttributeMatch)))
                    Case "bgcolor"
                        Try
                            unOrderedListTag.Style.BgColor.Value = Drawing.ColorTranslator.FromHtml(myState.PostAttributeMatch)
                        Catch ex As Exception
                        End Try
                End Select
            Next

            Dim tempClassDef As StyleClass
            Dim classAdapter As StyleClassAdapter
            ' class and style are applied last, in the order written, so with style before class
            ' the class is adapted second.
            For Each myState In unOrderedListTag.DocStates.FindByState(GetType(AttributeState))
                If myState.PreAttributeMatch = "class" Then
                    tempClassDef = Nothing
                    For Each [myClass] As StyleClass In _classDefinitions
                        If [myClass].Name.ToLower = myState.PostAttributeMatch.ToLower Then
                            tempClassDef = [myClass]
                            Exit For
                        End If
                    Next
                    If tempClassDef IsNot Nothing Then
                        classAdapter = New StyleClassAdapter(tempClassDef, unOrderedListTag.Style)
                        classAdapter.Adapt()
                    End If
                ElseIf myState.PreAttributeMatch = "style" Then
                    classAdapter = New StyleClassAdapter(myState.PostAttributeMatch, unOrderedListTag.Style)
                    classAdapter.Adapt()
                End If
            Next

        End Function

    End Class

End Namespace
