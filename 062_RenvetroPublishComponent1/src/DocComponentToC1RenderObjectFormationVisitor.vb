''' <summary>
''' Visits doc tags and builds a C1 render tree. _col maps each visited tag to the render object its
''' children are added to, so every tag must be visited after its parent. A visit with no Return
''' statement returns False, the default for Boolean.
''' </summary>
Public Class DocComponentToC1RenderObjectFormationVisitor
    Implements TSD.Interfaces.IDocTreeTagVisitor

    Private _col As New Hashtable, _parent As TSD.Entity.DocComponentEntity.DocComponent, _imageCollection As Data.BlobItemCollection, _ParagraphStyle As TSD.Entity.DocStyleEntity.DocStyle

    Public Sub New(ByVal imageCollection As Data.BlobItemCollection, ByVal Root As TSD.Entity.DocComponentEntity.DocComponent, ByVal paragraphStyle As TSD.Entity.DocStyleEntity.DocStyle)
        _imageCollection = imageCollection
        _parent = Root
        ' The root always gets an area, and ParentRenderObject returns it as the top of the render
        ' tree.
        _col(_parent) = New C1.C1Preview.RenderArea
        'assign the parent component so to have a link for rendering all child components
        MapComponentStyleToRenderObject(Root.Style, _col(_parent))
        Dim ParentRenderArea As C1.C1Preview.RenderArea

        ParentRenderArea = _col(_parent)

        With ParentRenderArea
            .Width = New C1.C1Preview.Unit("100%")
            .Stacking = 2 'try to render horizontally
        End With

        _ParagraphStyle = paragraphStyle
    End Sub

    Public ReadOnly Property ParentRenderObject() As C1.C1Preview.RenderObject
        Get
            Return _col(_parent)
        End Get
    End Property

    ''' <summary>
    ''' visitContentDocTreeTag - deals with text in between tags
    ''' </summary>
    ''' <param name="docTreeTag">The plain text content as a Doc tag</param>
    ''' <returns>Returns false for false following</returns>
    Public Function visitContentDocTreeTag(ByVal docTreeTag As TSD.Entity.DocTreeTagEntity.DocTreeTag) As Boolean Implements TSD.Interfaces.IDocTreeTagVisitor.visitContentDocTreeTag
        Dim parentRender As C1.C1Preview.RenderObject, _
            content As C1.C1Preview.RenderParagraph = Nothing

        ' The parent must have been visited already; otherwise its entry in _col is missing and
        ' this lookup returns Nothing.
        parentRender = _col(docTreeTag.Parent)

        ' Text that follows another text run or an inline image is appended to that last
        ' paragraph, so adjacent runs flow as one paragraph instead of stacking. The exact type
        ' test excludes subclasses of RenderParagraph.
        If parentRender.Children.Count > 0 Then
            If parentRender.Children(parentRender.Children.Count - 1).GetType Is GetType(C1.C1Preview.RenderParagraph) Then
                content = parentRender.Children(parentRender.Children.Count - 1)
            End If
        End If

        If content Is Nothing Then
            content = New C1.C1Preview.RenderParagraph
            ' A tag is registered only when a new paragraph is made. When the text joins an
            ' existing paragraph, _col gets no entry for this tag.
            _col(docTreeTag) = content 'create a link for rendering children
            parentRender.Children.Add(content)
        End If

        ' When the paragraph is reused, this restyles the whole shared paragraph with the current
        ' tag's style.
        MapComponentStyleToRenderObject(docTreeTag.Style, content)

        For Each docState As TSD.Entity.DocStateEntity.ContentState In docTreeTag.PreDocTag.DocStates
            content.Content.AddText(docState.MatchContent.Replace("\", "\\"), New StyleConverter(docTreeTag.Style).C1Style)
        Next

    End Function

    ''' <summary>
    ''' visitHTMLDocTreeTag
    ''' </summary>
    ''' <remarks>The render object for pre start details will be determined when the current start Doc tag is rendered (i.e. the very first html open tag) </remarks>
    Public Function visitHTMLDocTreeTag(ByVal docTreeTag As TSD.Entity.DocTreeTagEntity.DocTreeTag) As Boolean Implements TSD.Interfaces.IDocTreeTagVisitor.visitHTMLDocTreeTag
        Dim parentRender As C1.C1Preview.RenderObject, _
            render As C1.C1Preview.RenderObject = Nothing

        parentRender = _col(docTreeTag.Parent)

        'does the parent equal to null, if so the current statement represents the highest start tag the component
        'hence the style of the root component should be taken on
        If docTreeTag.Parent.Parent Is Nothing Then
            MapComponentStyleToRenderObject(docTreeTag.Parent.Style, _col(docTreeTag.Parent))
        End If

        Select Case docTreeTag.Name
            Case "!--" 'defines a comment
            Case "!DOCTYPE" 'defines the document type
            Case "a" 'defines an anchor
            Case "abbr" 'defines an abbreviation
            Case "acronym" 'defines an acronym
            Case "address" 'defines an address element
            Case "applet" 'deprecated. defines an applet
            Case "area" 'defines an area inside an image-map
            Case "b" 'defines bold text
            Case "base" 'defines a base URL for all the links in a page
            Case "basefont" 'deprecated. defines a base font
            Case "bdo" 'defines the direction of text display
            Case "big" 'defines big text
            Case "blockquote" 'defines a long quotation
                render = New C1.C1Preview.RenderArea
                MapComponentStyleToRenderObject(docTreeTag.Style, render)
                render.Width = "100%"
                ' Set after the style mapping, so a fixed 25px indent replaces any left padding
                ' from the tag's style.
                render.Style.Padding.Left = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(New TSD.Entity.DocStyleEntity.DocUnit("25px"))
            Case "body" 'defines the body element
            Case "br" 'defines a single line break
                render = New C1.C1Preview.RenderArea
                ' A br becomes an area holding a single space.
                render.Children.Add(New C1.C1Preview.RenderText(" "))
                MapComponentStyleToRenderObject(docTreeTag.Style, render)
            Case "button" 'defines a push button
            Case "caption" 'defines a table caption
            Case "center" 'deprecated. defines centered text
            Case "cite" 'defines a citation
            Case "code" 'defines computer code text
            Case "col" 'defines attributes for table columns
            Case "colgroup" 'defines groups of table columns
            Case "dd" 'defines a definition description
            Case "del" 'defines deleted text
            Case "dfn" 'defines a definition term
            Case "dir" 'deprecated. defines a directory list
            Case "div" 'defines a section in a document
                render = New C1.C1Preview.RenderArea
                MapComponentStyleToRenderObject(docTreeTag.Style, render)
            Case "dl" 'defines a definition list
            Case "dt" 'defines a definition term
            Case "em" 'defines emphasized text
            Case "fieldset" 'defines a field set
            Case "font" 'deprecated. defines text font, size, and color
            Case "form" 'defines a form
            Case "frame" 'defines a sub window (a frame)
            Case "frameset" 'defines a set of frames
            Case "head" 'defines information about the document
            Case "h1" 'defines header 1
                render = New C1.C1Preview.RenderArea
                MapComponentStyleToRenderObject(docTreeTag.Style, render)
                ' The space gives the heading area content even when the heading has no text of
                ' its own.
                render.Children.Add(New C1.C1Preview.RenderText(" "))
            Case "h2" 'defines header 2
                render = New C1.C1Preview.RenderArea
                MapComponentStyleToRenderObject(docTreeTag.Style, render)
                render.Children.Add(New C1.C1Preview.RenderText(" "))
            Case "h3" 'defines header 3
                render = New C1.C1Preview.RenderArea
                MapComponentStyleToRenderObject(docTreeTag.Style, render)
                render.Children.Add(New C1.C1Preview.RenderText(" "))
            Case "h4" 'defines header 4
                render = New C1.C1Preview.RenderArea
                MapComponentStyleToRenderObject(docTreeTag.Style, render)
                render.Children.Add(New C1.C1Preview.RenderText(" "))
            Case "h5" 'defines header 5
                render = New C1.C1Preview.RenderArea
                MapComponentStyleToRenderObject(docTreeTag.Style, render)
                render.Children.Add(New C1.C1Preview.RenderText(" "))
            Case "h6" 'defines header 6
                render = New C1.C1Preview.RenderArea
                MapComponentStyleToRenderObject(docTreeTag.Style, render)
                render.Children.Add(New C1.C1Preview.RenderText(" "))
            Case "hr" 'defines a horizontal line
                render = New C1.C1Preview.RenderArea
                MapComponentStyleToRenderObject(docTreeTag.Style, render)
                With render
                    .Stacking = 2
                    .Height = "2pt"
                    .Style.BackColor = Drawing.Color.Gainsboro
                End With
            Case "html" 'defines an html document
            Case "i" 'defines italic text
            Case "iframe" 'defines an inline sub window (frame)
            Case "img" 'defines an image
            Case "input" 'defines an input field
            Case "ins" 'defines inserted text
            Case "kbd" 'defines keyboard text
            Case "label" 'defines a label for a form control
            Case "legend" 'defines a title in a field set
            Case "li" 'defines a list item
            Case "link" 'defines a resource reference
            Case "map" 'defines an image-map
            Case "menu" 'deprecated. defines a menu list
            Case "meta" 'defines meta information
            Case "noframes" 'defines a noframe section
            Case "noscript" 'defines a noscript section
            Case "object" 'defines an embedded object
            Case "ol" 'defines an ordered list
            Case "optgroup" 'defines an option group
            Case "option" 'defines an option in a drop-down list
            Case "p" 'defines a paragragh
                render = New C1.C1Preview.RenderArea
                MapComponentStyleToRenderObject(docTreeTag.Style, render)
                render.Width = "100%"
                ' Top and bottom padding come from the shared paragraph style passed to the
                ' constructor, not from this tag. They override any padding set by the mapping
                ' above.
                render.Style.Padding.Bottom = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(Me._ParagraphStyle.Padding.BOTTOM.Value)
                render.Style.Padding.Top = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(Me._ParagraphStyle.Padding.TOP.Value)
            Case "param" 'defines a parameter for an object
            Case "pre" 'defines preformatted text
            Case "q" 'defines a short quotation
            Case "s" 'deprecated. defines strikethrough text
            Case "samp" 'defines sample computer code
            Case "script" 'defines a script
            Case "select" 'defines a selectable list
            Case "small" 'defines small text
            Case "span" 'defines a section in a document
            Case "strike" 'deprecated. defines strikethrough text
            Case "strong" 'defines strong text
            Case "style" 'defines a style definition
            Case "sub" 'defines subscripted text
            Case "sup" 'defines superscripted text
            Case "table" 'defines a table
            Case "tbody" 'defines a table body
            Case "td" 'defines a table cell
            Case "textarea" 'defines a text area
            Case "tfoot" 'defines a table footer
            Case "th" 'defines a table header cell
            Case "thead" 'defines a table header
            Case "title" 'defines the document title
                render = New C1.C1Preview.RenderArea
                MapComponentStyleToRenderObject(docTreeTag.Style, render)
                render.Stacking = 2
            Case "tr" 'defines a table row
            Case "tt" 'defines teletype text
            Case "u" 'defines underlined text
            Case "ul" 'defines an unordered list
            Case "var" 'defines a variable
        End Select

        'no render object has been created for a tag, therefore the parent object is considered the render object
        'for children
        If render Is Nothing Then
            _col(docTreeTag) = parentRender
        Else
            ' This applies only to render objects created in this method, never to inherited
            ' containers.
            render.Style.LineSpacing = 100
            _col(docTreeTag) = render 'create a link for rendering children
            parentRender.Children.Add(render)
        End If

    End Function

    ''' <summary>
    ''' visitItemListDocTreeTag - preDoc Group Index = 1 is always 'li'
    ''' </summary>
    Public Function visitItemListDocTreeTag(ByVal itemListTreeTag As TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.ItemListDocTreeTag) As Boolean Implements TSD.Interfaces.IDocTreeTagVisitor.visitItemListDocTreeTag
        Dim blankRender As C1.C1Preview.RenderObject = New C1.C1Preview.RenderArea, _
         ItemText As C1.C1Preview.RenderParagraph, _
         table As C1.C1Preview.RenderTable, _
         i As Integer, _
         comp As TSD.Entity.DocComponentEntity.DocComponent, _
         bullet As C1.C1Preview.ParagraphImage, _
         parentRender As C1.C1Preview.RenderObject

        parentRender = _col(itemListTreeTag.Parent)

        MapComponentStyleToRenderObject(itemListTreeTag.Style, blankRender)
        ItemText = New C1.C1Preview.RenderParagraph
        With ItemText
            .Style.Padding.Right = New C1.C1Preview.Unit(3, C1.C1Preview.UnitTypeEnum.Pixel)
        End With
        table = New C1.C1Preview.RenderTable

        ' If the parent is neither an ordered nor an unordered list, the label cell stays empty.
        If TypeOf itemListTreeTag.Parent Is TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.OrderedListDocTreeTag Then
            i = 0
            For Each comp In CType(CType(itemListTreeTag.Parent, TSD.Entity.DocComponentEntity.DocComponent), _
                    TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.OrderedListDocTreeTag).Children
                'check whether the parent has any sibling component prior to itself which is also a 'li' tag
                If comp Is itemListTreeTag Then
                    Exit For
                ElseIf TypeOf comp Is TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.ItemListDocTreeTag Then
                    ' Counts only earlier siblings that are list items whose DocStates(1) text is
                    ' "li", in any case. For example, the third li has two such siblings before
                    ' it, so i is 2 and the label is "3.  ".
                    If CType(CType(comp, TSD.Entity.DocComponentEntity.DocComponent), TSD.Entity.DocTreeTagEntity.DocTreeTag).PreDocTag.DocStates(1).MatchContent.ToLower = "li" Then
                        i += 1
                    End If
                End If
            Next
            ItemText.Content.AddText(i + 1 & ".  ", New StyleConverter(itemListTreeTag.Style).C1Style)

        ElseIf TypeOf itemListTreeTag.Parent Is TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.UnOrderedListDocTreeTag Then
            bullet = New C1.C1Preview.ParagraphImage( _
                TSD.Constant.ImageResource.GetHTMLListImage( _
                CType(CType(itemListTreeTag.Parent, TSD.Entity.DocComponentEntity.DocComponent), TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.UnOrderedListDocTreeTag).Token, _
                itemListTreeTag.Style.FontSize.Value))
            ItemText.Content.Add(bullet)
        End If

        ' The root area's left padding keeps its unit; 0.1 is then added. If that padding were 2mm,
        ' the result would be 2.1mm.
        Dim rootPadLeft As C1.C1Preview.Unit = CType(_col(_parent), C1.C1Preview.RenderObject).Style.Padding.Left
        table.Style.Padding.Left = New C1.C1Preview.Unit(rootPadLeft.Value + 0.1, rootPadLeft.Units)
        table.Style.Padding.Right = New C1.C1Preview.Unit(10, C1.C1Preview.UnitTypeEnum.Pixel)

        ' Column 0 carries the number or bullet. Column 1 carries blankRender, which becomes the
        ' container for the item's content.
        table.Cells.Item(0, 0).RenderObject = ItemText
        table.Cells.Item(0, 1).RenderObject = blankRender

        table.Cells.Item(0, 0).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Top
        table.Cells.Item(0, 0).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
        table.Cells.Item(0, 0).VertSplitBehavior = C1.C1Preview.CellSplitBehaviorEnum.Auto

        table.Cells.Item(0, 1).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Top
        table.Cells.Item(0, 1).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
        table.Cells.Item(0, 1).VertSplitBehavior = C1.C1Preview.CellSplitBehaviorEnum.Auto

        table.Rows(0).CanSplit = True
        table.Cols(0).CanSplit = True
        table.Cols(0).SizingMode = C1.C1Preview.TableSizingModeEnum.Star

        table.SplitVertBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfNeeded
        ' Children of the li go into blankRender, while the table that holds it is added to the
        ' parent container.
        _col(itemListTreeTag) = blankRender 'create a link for rendering children
        parentRender.Children.Add(table)

    End Function

    ''' <summary>
    ''' visitOrderedListDocTreeTag
    ''' </summary>
    Public Function visitOrderedListDocTreeTag(ByVal orderedListTreeTag As TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.OrderedListDocTreeTag) As Boolean Implements TSD.Interfaces.IDocTreeTagVisitor.visitOrderedListDocTreeTag
        Dim render As C1.C1Preview.RenderObject = New C1.C1Preview.RenderArea, _
            parentRender As C1.C1Preview.RenderObject

        parentRender = _col(orderedListTreeTag.Parent)

        ' Only a list with a direct li child gets its own area. Otherwise the list is transparent
        ' and its children use the parent container.
        If orderedListTreeTag.HasDirectListItemChild Then
            render = New C1.C1Preview.RenderArea
            MapComponentStyleToRenderObject(orderedListTreeTag.Style, render)
            With render
                ' Vertical padding equals the list's font size; a 12pt font adds 12pt above and
                ' below. A list nested in another list is also indented by the same amount.
                .Style.Padding.Top = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(orderedListTreeTag.Style.FontSize.Value)
                .Style.Padding.Bottom = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(orderedListTreeTag.Style.FontSize.Value)
                'if parent is 'ul' or 'ol' tag
                If (TypeOf CType(orderedListTreeTag, TSD.Entity.DocComponentEntity.DocComponent).Parent Is TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.UnOrderedListDocTreeTag Or _
                            TypeOf CType(orderedListTreeTag, TSD.Entity.DocComponentEntity.DocComponent).Parent Is TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.OrderedListDocTreeTag) Then
                    .Style.Padding.Left = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(orderedListTreeTag.Style.FontSize.Value)
                End If
            End With
            _col(orderedListTreeTag) = render 'create a link for rendering children
            parentRender.Children.Add(render)
        Else
            _col(orderedListTreeTag) = parentRender
        End If

    End Function

    ''' <summary>
    ''' visitTableDocTreeTag
    ''' </summary>
    ''' <param name="tableTreeTag"></param>
    ''' <remarks>
    ''' 1) Logic for 'tr' doc tags: No flag setting is required
    ''' 2) Logic for 'td' doc tags: Searches for the table parent and set a cell within the componentone table
    ''' </remarks>
    Public Function visitTableDocTreeTag(ByVal tableTreeTag As TSD.Entity.DocTreeTagEntity.TableDocTreeTag) As Boolean Implements TSD.Interfaces.IDocTreeTagVisitor.visitTableDocTreeTag
        Dim parentRender As C1.C1Preview.RenderObject, _
            render As C1.C1Preview.RenderObject = Nothing

        parentRender = _col(tableTreeTag.Parent)

        ' A table gets a RenderTable, and a tr maps to the same container as its parent, so rows
        ' add no render object. A td gets a cell area placed by row and column index.
        If tableTreeTag.PreDocTag.Name = "table" Then
            render = New C1.C1Preview.RenderTable
            render.Width = "100%"
            render.Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
            CType(render, C1.C1Preview.RenderTable).ColumnSizingMode = C1.C1Preview.TableSizingModeEnum.Star
            CType(render, C1.C1Preview.RenderTable).RowSizingMode = C1.C1Preview.TableSizingModeEnum.Star
            ' A single space is added to the parent ahead of every table.
            parentRender.Children.Add(New C1.C1Preview.RenderText(" "))

            parentRender.Children.Add(render)
            CType(render, C1.C1Preview.RenderTable).SplitHorzBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfLarge
            _col(tableTreeTag) = render
        ElseIf tableTreeTag.PreDocTag.Name = "tr" Then
            _col(tableTreeTag) = parentRender
        ElseIf tableTreeTag.PreDocTag.Name = "td" Then
            'Then start a cell
            render = New C1.C1Preview.RenderArea

            'Must render at least one paragraph to the area (but do NOT set the stye to blank
            'As this effects the style of the entire cell (width/height, padding etc)
            Dim blankRender As New C1.C1Preview.RenderParagraph
            blankRender.Content.Add(New C1.C1Preview.ParagraphText(" "))
            render.Children.Add(blankRender)

            Dim structureRowTag As TSD.Entity.DocTreeTagEntity.DocTreeTag = Nothing, _
                structuralTableTag As TSD.Entity.DocTreeTagEntity.DocTreeTag = Nothing

            'Locate the row and table parent tag
            structureRowTag = tableTreeTag
            ' Walk upward until a tr is found. If a table is met first, the td is not inside a row
            ' of that table, and the cell placement below is skipped.
            While structureRowTag.Name <> "tr"
                If structureRowTag.Parent Is Nothing Then Exit While
                If structureRowTag.Name = "table" Then
                    structureRowTag = Nothing
                    Exit While
                End If
                structureRowTag = structureRowTag.Parent
            End While

            'If BOTH a tr and a table have been found then set the current table cell
            'to this row and column
            If Not structureRowTag Is Nothing AndAlso structureRowTag.Name = "tr" Then
                structuralTableTag = tableTreeTag
                ' Stops at the first table above the cell, which is the direct parent table when
                ' tables are nested.
                While structuralTableTag.Name <> "table"
                    If structuralTableTag.Parent Is Nothing Then Exit While
                    structuralTableTag = structuralTableTag.Parent
                End While
                If Not structuralTableTag Is Nothing And structuralTableTag.Name = "table" Then
                    'There may be situations in a tag based document which contain nested tables
                    'if we dont get the DIRECT table parent then we will get in a fine mess here
                    'Work out which position the td is horizonately AND vertically i.e. not just the horizontal position!
                    'Ie this filters through ONLY the children of the direct parent table,
                    'figures out which table it is (ie horizontally) and only THEN figures out
                    'which row it is in!
                    Dim closestHorPos As Integer = 0
                    For Each child As Object In CType(structureRowTag, TSD.Entity.DocComponentEntity.DocComponent).Children
                        If TypeOf child Is TSD.Entity.DocTreeTagEntity.TableDocTreeTag Then
                            If child Is tableTreeTag Then
                                Exit For
                            Else
                                ' Positions count td cells, not spans. After a td with colspan 2,
                                ' the next td still lands in column 1. Only TableDocTreeTag
                                ' children are counted, so other tags in the row do not shift the
                                ' index.
                                If child.PreDocTag.Name = "td" Then closestHorPos += 1
                            End If
                        End If
                    Next

                    'Now figure out the vertical position
                    Dim closestVertPos As Integer = 0
                    ' Only rows that are direct children of the table are counted. A tr nested
                    ' under another element inside the table is not included in the row index.
                    For Each child As Object In CType(structuralTableTag, TSD.Entity.DocComponentEntity.DocComponent).Children
                        If TypeOf child Is TSD.Entity.DocTreeTagEntity.TableDocTreeTag Then
                            If child Is structureRowTag Then
                                Exit For
                            Else
                                If child.PreDocTag.Name = "tr" Then closestVertPos += 1
                            End If
                        End If
                    Next

                    ' The table tag must already have been visited so that its RenderTable is
                    ' stored in _col.
                    Dim structuralTable As C1.C1Preview.RenderTable = _col(structuralTableTag)
                    structuralTable.Cols(closestHorPos).Width = "100%"
                    structuralTable.Cells(closestVertPos, closestHorPos).RenderObject = render
                    structuralTable.Cells(closestVertPos, closestHorPos).VertSplitBehavior = C1.C1Preview.CellSplitBehaviorEnum.Auto
                    structuralTable.Rows(closestVertPos).CanSplit = True
                    structuralTable.Cells(closestVertPos, closestHorPos).SpanCols = tableTreeTag.Style.TableStyle.ColSpan.Value
                    structuralTable.Cells(closestVertPos, closestHorPos).SpanRows = tableTreeTag.Style.TableStyle.RowSpan.Value

                    structuralTable.Cells(closestVertPos, closestHorPos).Style.TextAlignHorz = tableTreeTag.Style.HorizontalAlign.Value

                    structuralTable.Cells(closestVertPos, closestHorPos).Style.BackColor = tableTreeTag.Style.BgColor.Value
                    structuralTable.Cells(closestVertPos, closestHorPos).Style.TextAlignVert = tableTreeTag.Style.VerticalAlign.Value

                    structuralTable.Cells(closestVertPos, closestHorPos).CellStyle.Padding.All = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(tableTreeTag.Style.TableStyle.CellPadding.Value)
                    structuralTable.Cells(closestVertPos, closestHorPos).CellStyle.Spacing.All = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(tableTreeTag.Style.TableStyle.CellSpacing.Value)
                    ' Copies the table's borders as they are at this moment. Border settings
                    ' applied to the table later do not reach this cell.
                    structuralTable.Cells(closestVertPos, closestHorPos).Style.Borders = structuralTable.Style.Borders
                End If
            End If

            _col(tableTreeTag) = render 'create a link for rendering children

        End If

        ' For a tr, render is Nothing here and the mapping returns at once.
        MapComponentStyleToRenderObject(tableTreeTag.Style, render)
        Select Case tableTreeTag.PreDocTag.Name
            Case "table"
                With CType(render, C1.C1Preview.RenderTable)
                    .CellStyle.Spacing.All = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(tableTreeTag.Style.TableStyle.CellSpacing.Value)
                    .CellStyle.Padding.All = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(tableTreeTag.Style.TableStyle.CellPadding.Value)
                    If tableTreeTag.Style.Width.HasBeenSet Then _
                        .Width = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(tableTreeTag.Style.Width.Value)
                    If tableTreeTag.Style.Height.HasBeenSet Then _
                        .Height = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(tableTreeTag.Style.Height.Value)
                End With
            Case "td"
                If tableTreeTag.Style.Width.HasBeenSet Then
                    ' ConvertTo changes the tag's stored width to pixels in place before it is
                    ' turned into a C1 unit.
                    tableTreeTag.Style.Width.Value.ConvertTo(TSD.Converter.SizeConverter.ConversionType.Pixel)
                    render.Width = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(tableTreeTag.Style.Width.Value)
                End If
        End Select
    End Function

    ''' <summary>
    ''' visitUnOrderedListDocTreeTag 
    ''' </summary>
    Public Function visitUnOrderedListDocTreeTag(ByVal unOrderedListTreeTag As TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.UnOrderedListDocTreeTag) As Boolean Implements TSD.Interfaces.IDocTreeTagVisitor.visitUnOrderedListDocTreeTag
        Dim render As C1.C1Preview.RenderObject = Nothing, _
            parentRender As C1.C1Preview.RenderObject

        parentRender = _col(unOrderedListTreeTag.Parent)

        ' Only a list with a direct li child gets its own area. Otherwise the list is transparent
        ' and its children use the parent container.
        If unOrderedListTreeTag.HasDirectListItemChild Then
            render = New C1.C1Preview.RenderArea
            MapComponentStyleToRenderObject(unOrderedListTreeTag.Style, render)
            With render
                .Style.Padding.Top = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(unOrderedListTreeTag.Style.FontSize.Value)
                .Style.Padding.Bottom = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(unOrderedListTreeTag.Style.FontSize.Value)
                'Level out the parent if this is a list as the characters are no longer sized.  They take the oringial font size
                'of which the list was declared.
                'if parent is 'ul' or 'ol' tag
                If (TypeOf CType(unOrderedListTreeTag, TSD.Entity.DocComponentEntity.DocComponent).Parent Is TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.UnOrderedListDocTreeTag Or _
                    TypeOf CType(unOrderedListTreeTag, TSD.Entity.DocComponentEntity.DocComponent).Parent Is TSD.Entity.DocTreeTagEntity.ListDocTreeTagEntity.OrderedListDocTreeTag) Then
                    .Style.Padding.Left = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(unOrderedListTreeTag.Style.FontSize.Value)
                End If
            End With
            _col(unOrderedListTreeTag) = render 'create a link for rendering children
            parentRender.Children.Add(render)
        Else
            _col(unOrderedListTreeTag) = parentRender
        End If

    End Function
    ''' <summary>
    ''' visitImageDocTreeTag
    ''' </summary>
    Public Function visitImageDocTreeTag(ByVal imageTreeTag As TSD.Entity.DocTreeTagEntity.ImageDocTreeTag) As Boolean Implements TSD.Interfaces.IDocTreeTagVisitor.visitImageDocTreeTag
        Dim parentRender As C1.C1Preview.RenderObject, _
            render As C1.C1Preview.RenderObject = Nothing, _
            img As Drawing.Image

        parentRender = _col(imageTreeTag.Parent)

        img = Nothing
        ' IDs match case-insensitively. The loop does not stop at a match, so with duplicate IDs
        ' the last matching blob is used. The bytes are decoded with the JPEG format argument.
        For Each image As Data.BlobItem In _imageCollection
            If image.ID.ToLower = imageTreeTag.LongID.ToLower Then
                If Not img Is Nothing Then img.Dispose()
                img = TSD.Converter.DocImageConverter.ConvertByteArrayToImage(image.Data, Drawing.Imaging.ImageFormat.Jpeg)
            End If
        Next
        ' With no matching blob, nothing is added and _col gets no entry for this tag.
        If Not img Is Nothing Then

            ' Only images without horizontal alignment flow inline in a paragraph. An aligned
            ' image becomes a separate RenderImage with explicit width and height.
            If imageTreeTag.Style.HorizontalAlign.Value = Web.UI.WebControls.HorizontalAlign.NotSet Then
                If imageTreeTag.Style.Width.HasBeenSet And Not imageTreeTag.Style.Height.HasBeenSet Then
                    ' A missing dimension keeps the aspect ratio. A 400x300 image with width 200
                    ' gets height 300*200/400 = 150px. The width is first converted to pixels; a
                    ' percentage width keeps the source pixel size.
                    Dim knownWidth As Double = img.Width
                    If imageTreeTag.Style.Width.Value.Type <> Web.UI.WebControls.UnitType.Percentage Then
                        imageTreeTag.Style.Width.Value.ConvertTo(TSD.Converter.SizeConverter.ConversionType.Pixel)
                        knownWidth = imageTreeTag.Style.Width.Value.Value
                    End If
                    imageTreeTag.Style.Height.Value = New TSD.Entity.DocStyleEntity.DocUnit((img.Height * knownWidth / img.Width) & "px")
                End If
                If Not imageTreeTag.Style.Width.HasBeenSet And imageTreeTag.Style.Height.HasBeenSet Then
                    Dim knownHeight As Double = img.Height
                    If imageTreeTag.Style.Height.Value.Type <> Web.UI.WebControls.UnitType.Percentage Then
                        imageTreeTag.Style.Height.Value.ConvertTo(TSD.Converter.SizeConverter.ConversionType.Pixel)
                        knownHeight = imageTreeTag.Style.Height.Value.Value
                    End If
                    imageTreeTag.Style.Width.Value = New TSD.Entity.DocStyleEntity.DocUnit((img.Width * knownHeight / img.Height) & "px")
                End If

                'A horizontal alignment should not break two words, therefore add an ID to a current render paragragraph
                If parentRender.Children.Count > 0 Then
                    If parentRender.Children(parentRender.Children.Count - 1).GetType Is GetType(C1.C1Preview.RenderParagraph) Then
                        render = parentRender.Children(parentRender.Children.Count - 1)
                    End If
                End If
                If render Is Nothing Then
                    render = New C1.C1Preview.RenderParagraph
                    CType(render, C1.C1Preview.RenderParagraph).SplitHorzBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfNeeded
                    CType(render, C1.C1Preview.RenderParagraph).SplitVertBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfNeeded
                    _col(imageTreeTag) = render 'create a link for rendering children
                    parentRender.Children.Add(render)
                End If
                MapComponentStyleToRenderObject(imageTreeTag.Style, render)
                Dim resizedImg As Drawing.Image = ResizePhyiscalImage(img, imageTreeTag.Style.Width.Value, imageTreeTag.Style.Height.Value)
                If Not resizedImg Is img Then img.Dispose()
                img = resizedImg
                Dim parImage As New C1.C1Preview.ParagraphImage(img, New StyleConverter(imageTreeTag.Style).C1Style)
                CType(render, C1.C1Preview.RenderParagraph).Content.Add(parImage)
            Else
                render = New C1.C1Preview.RenderImage(img)
                CType(render, C1.C1Preview.RenderImage).SplitHorzBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfNeeded
                CType(render, C1.C1Preview.RenderImage).SplitVertBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfNeeded
                MapComponentStyleToRenderObject(imageTreeTag.Style, render)
                render.Width = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(imageTreeTag.Style.Width.Value)
                render.Height = TSD.Converter.DocUnitConverter.ConvertToComponentOneUnit(imageTreeTag.Style.Height.Value)
                _col(imageTreeTag) = render 'create a link for rendering children
                parentRender.Children.Add(render)
            End If
            ' This overwrites the entry set above. The children of an image are therefore always
            ' attached to the enclosing container, never to the paragraph or the RenderImage.
            _col(imageTreeTag) = parentRender 'create a link for rendering children
        End If
        Return Nothing
    End Function

    Private Function ResizePhyiscalImage(ByVal srcImage As Drawing.Image, _
                               ByVal hypotheticalWidth As TSD.Entity.DocStyleEntity.DocUnit, _
                               ByVal hypotheticalHeight As TSD.Entity.DocStyleEntity.DocUnit) As Drawing.Image

        Dim width As Integer = srcImage.Width, _
            height As Integer = srcImage.Height

        ' A percentage dimension keeps the source pixel size. Any other unit is converted to
        ' pixels in place, which also changes the tag's style value.
        If hypotheticalWidth.Type <> Web.UI.WebControls.UnitType.Percentage Then
            hypotheticalWidth.ConvertTo(TSD.Converter.SizeConverter.ConversionType.Pixel)
            width = CInt(hypotheticalWidth.Value)
        End If

        If hypotheticalHeight.Type <> Web.UI.WebControls.UnitType.Percentage Then
            hypotheticalHeight.ConvertTo(TSD.Converter.SizeConverter.ConversionType.Pixel)
            height = CInt(hypotheticalHeight.Value)
        End If

        ' Resize takes height before width.
        Return TSD.ImageControl.Resize(srcImage, height, width)

    End Function

    Private Sub MapComponentStyleToRenderObject(ByVal DocStyle As TSD.Entity.DocStyleEntity.DocStyle, ByVal renderObject As C1.C1Preview.RenderObject)
        ' The converter is only constructed and then discarded, so any effect on
        ' renderObject.Style must come from its constructor. A Nothing render object is ignored.
        If renderObject Is Nothing Then Return
        'assign all styles from style class to renderObject
        Dim style As StyleConverter = New StyleConverter(DocStyle, renderObject.Style)
    End Sub

End Class
