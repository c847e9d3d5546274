' Builds an Aspose.Words table from a table node's HTML text and writes it at the current
' DocumentBuilder position. Assigning PublishTableNode parses its Text into the HTMLTableModel
' that InsertTable walks row by row and cell by cell. Each cell's text is written with an
' alignment taken from its inline style. After the table ends, wide tables get column widths from
' the first row's style percentages, and every paragraph and run gets the font of the section's
' "Table" style, or Arial 8 if there is none. PublishSectionNodeStack must be set before
' InsertTable runs, because the content indent is read from its top entry.
Imports Aspose
Imports Aspose.Words
Imports Aspose.Words.Drawing
Imports Renvetro.Publish

Imports Renvetro.Tables.HTML
Imports Renvetro.Data.Styles
Imports Renvetro.Data.Sections

Public Class RenderTableFactory
    ''' <summary>
    ''' Supplies the style collection that InsertTable and TableFont read; the margins come from
    ''' PublishSectionNodeStack instead.
    ''' </summary>
    Public PublishSectionNode As PublishSectionNode 'Parent section
    ''' <summary>
    ''' Parsed form of PublishTableNode.Text, rebuilt each time PublishTableNode is assigned.
    ''' </summary>
    Private _hTMLTable As HTMLTableModel
    Private _publishTableNode As PublishTableNode
    Private _documentBuilder As DocumentBuilder

    ''' <summary>
    ''' Assigning through the PublishTableNode property, not the field, is what parses the table
    ''' HTML at construction time.
    ''' </summary>
    Public Sub New(
            ByVal publishTableNode As PublishTableNode,
            ByVal publishSectionNode As PublishSectionNode,
            ByVal documentBuilder As DocumentBuilder)

        Me.PublishSectionNode = publishSectionNode
        Me.PublishTableNode = publishTableNode
        _documentBuilder = documentBuilder
    End Sub

    Public Property PublishTableNode As PublishTableNode
        Get
            Return _publishTableNode
        End Get
        Set(ByVal value As PublishTableNode)
            _publishTableNode = value
            ' Each assignment reparses, so HTMLTable always matches the current node.
            _hTMLTable = HTMLTableModel.CreateHTMLTableModel(value.Text)
        End Set
    End Property

    Public ReadOnly Property HTMLTable As HTMLTableModel
        Get
            Return _hTMLTable
        End Get
    End Property

    Public Sub InsertTable(ByVal style As String,
            ByVal bodyBookmarkID As String)

        '' If the bookmark was supplied position the DOM 
        '' to the bookmark's location.
        Dim asposeTable As Table
        Dim aspWidth As Double 'Table width
        ' A model with no rows produces no table, no bookmark and no style changes.
        If HTMLTable.Rows.Count > 0 Then
            Dim docTable As Table
            aspWidth = 0.0
            ' With a bookmark ID, space after is zeroed, the bookmark opened and a paragraph break
            ' inserted before StartTable, so the bookmark range encloses the table; the bookmark
            ' is closed and automatic spacing restored once the table ends.
            If bodyBookmarkID IsNot Nothing Then
                _documentBuilder.ParagraphFormat.SpaceAfterAuto = False
                _documentBuilder.ParagraphFormat.SpaceAfter = 0
                _documentBuilder.StartBookmark(bodyBookmarkID)
                _documentBuilder.InsertBreak(BreakType.ParagraphBreak)
            End If

            ' Start the table
            docTable = _documentBuilder.StartTable

            _documentBuilder.CurrentParagraph.ParagraphFormat.StyleName = "RenvetroTable1"
            ' Peek throws if the stack is empty. ContentIndent is in inches, so 0.5 becomes 36
            ' points, and that amount is set as LeftIndent on every row below; zero or negative
            ' leaves rows unindented.
            Dim margins = Me.PublishSectionNodeStack.Peek.Head.PageSetup.Margins
            If margins.ContentIndent > 0 Then
                aspWidth = ConvertUtil.InchToPoint(margins.ContentIndent)
            End If
            margins = Nothing

            For Each row As HTMLRow In HTMLTable.Rows 'PARSED ROW
                Dim asposeRow As Row 'We need to access this variable so declare outside
                For Each cell As HTMLCell In row.Cells

                    ' Every HTML cell becomes one Aspose cell even when its text is Nothing, so
                    ' each Aspose row has as many cells as its HTML row, which AdjustTableWidth
                    ' relies on.
                    Dim asposeCell = _documentBuilder.InsertCell

                    'Apply horizontal alignment of cell contents 
                    If cell.Text IsNot Nothing Then
                        ' No style means right alignment. The checks are case-sensitive substring
                        ' tests, and "left" wins over "center" when both appear; any other style,
                        ' such as one holding only a width, also falls back to right. A cell whose
                        ' text is Nothing gets no alignment and no text.
                        If cell.Style Is Nothing Then
                            _documentBuilder.ParagraphFormat.Alignment = ParagraphAlignment.Right
                        Else
                            If cell.Style.Contains("left") Then
                                _documentBuilder.ParagraphFormat.Alignment = ParagraphAlignment.Left
                            ElseIf cell.Style.Contains("center") Then
                                _documentBuilder.ParagraphFormat.Alignment = ParagraphAlignment.Center
                            Else
                                _documentBuilder.ParagraphFormat.Alignment = ParagraphAlignment.Right
                            End If
                        End If
                        _documentBuilder.Write(cell.Text)

                    End If

                Next

                ' Create a new row in the table.
                asposeRow = _documentBuilder.EndRow()
                ' EndRow closes the row the InsertCell calls built; the indent is set per row
                ' because Aspose keeps left indent in each row's format.
                asposeRow.RowFormat.LeftIndent = aspWidth

            Next

            ' Signal that we have finished building the table.
            asposeTable = _documentBuilder.EndTable()
            ' Runs after EndTable so the finished rows and their indents can be measured.
            AdjustTableWidth(asposeTable)

            If bodyBookmarkID IsNot Nothing Then
                _documentBuilder.EndBookmark(bodyBookmarkID)
                _documentBuilder.ParagraphFormat.SpaceAfterAuto = True
            End If

            ' Styles come from PublishSectionNode, unlike the margins read from the stack top
            ' above.
            Dim stls As Renvetro.Data.Styles.StyleCollection = Me.PublishSectionNode.Head.Styles
            ApplyStyleFormatting(docTable, stls)

        End If

    End Sub

    ''' <summary>
    ''' Only tables whose first row has more than 12 cells are resized. Available width is page
    ''' width minus both margins, the current paragraph's left indent and the first row's indent;
    ''' for example, 612 - 72 - 72 - 0 - 36 = 432 points, so a column fraction of 0.415 gives about
    ''' 179 points. Autofit is turned off per row so the fixed widths hold, and the cell-count guard
    ''' skips columns that a shorter row lacks.
    ''' </summary>
    Private Sub AdjustTableWidth(ByVal asposeTable As Table)
        'Calculate table width
        If asposeTable.Rows.Count > 0 AndAlso
           asposeTable.Rows(0).Cells.Count > 12 Then

            Dim rowsCount = asposeTable.Rows.Count
            Dim colsCount = asposeTable.Rows(0).Cells.Count

            Dim tblWidth = _documentBuilder.PageSetup.PageWidth -
                           _documentBuilder.PageSetup.LeftMargin -
                           _documentBuilder.PageSetup.RightMargin -
                           _documentBuilder.CurrentParagraph.ParagraphFormat.LeftIndent -
                           asposeTable.Rows(0).RowFormat.LeftIndent

            If tblWidth > 0 Then
                'Get the width distribution based on styling
                Dim colWidthList = GetColumnWidthPercentages()

                Dim anyColumnWidthPercentages = False 'Flag
                For Each cw In colWidthList
                    If cw <> 0 Then anyColumnWidthPercentages = True
                Next

                ' When no first-row cell carries a width, the table keeps its autofit layout.
                If anyColumnWidthPercentages Then
                    For row = 0 To rowsCount - 1
                        Dim aspRow = asposeTable.Rows(row)
                        aspRow.RowFormat.AllowAutoFit = False
                        For col = 0 To colsCount - 1
                            If col < aspRow.Cells.Count Then
                                aspRow.Cells(col).CellFormat.Width = colWidthList(col) * tblWidth
                            End If
                        Next
                    Next
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Parses width values from inline styles
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetColumnWidthPercentages() As Double()
        'Parse the width value in the style for each cell in the first row
        Dim cellWidth(Me.HTMLTable.Rows(0).Cells.Count - 1) As Double

        ' Fractions come from the first HTML row only, and the array length equals that row's cell
        ' count, matching colsCount in AdjustTableWidth. Any exception while parsing a cell's
        ' style, including a missing style, leaves that entry at 0.
        For i = 0 To cellWidth.Length - 1
            Try
                Dim localstyles = New HTMLInlineStyleParser(Me.HTMLTable.Rows(0).Cells(i).Style)
                cellWidth(i) = localstyles.GetWidthValue() / 100
            Catch ex As Exception
                'Suppress
            End Try
        Next

        'If the sum of the cell widths is > 1 scale the widths down proportionally
        Dim cellWidthsSum = 0.0
        For Each cw In cellWidth
            cellWidthsSum += cw
        Next
        ' Over-full widths are normalised against the sum plus 0.005. For example, 50, 40 and 30
        ' percent give 0.5, 0.4 and 0.3 (sum 1.2), which become about 0.415, 0.332 and 0.249,
        ' totalling slightly under 1. Sums of 1 or less are returned unscaled.
        If cellWidthsSum > 1 Then
            For i = 0 To cellWidth.Length - 1
                '' Reduce width by small fraction to prevent wrapping of last column
                cellWidth(i) = cellWidth(i) / (cellWidthsSum + 0.005)
            Next
        End If

        Return cellWidth
    End Function

    ''' <summary>
    ''' Must hold at least one section before InsertTable runs; only its top entry is read, and only
    ''' for the content indent.
    ''' </summary>
    Public Property PublishSectionNodeStack As Stack(Of PublishSectionNode)
    ''' <summary>
    ''' Font of the section's "Table" style, or Nothing when there is no section or no such style;
    ''' the Arial 8 fallback is not applied here.
    ''' </summary>
    Public ReadOnly Property TableFont As System.Drawing.Font
        Get
            If Me.PublishSectionNode IsNot Nothing Then
                If Me.PublishSectionNode.Head.Styles.Contains("Table") Then
                    Dim aStyleItem = Me.PublishSectionNode.Head.Styles("Table")
                    Return aStyleItem.Font.Font
                End If
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Apply formatting to the documentbuilder's output based on 
    ''' style formatting in the document else default to Arial 8.
    ''' </summary>
    ''' <param name="table"></param>
    ''' <param name="styles"></param>
    ''' <remarks></remarks>
    Private Sub ApplyStyleFormatting(ByVal table As Table, ByVal styles As Renvetro.Data.Styles.StyleCollection)

        ' The Arial font can be disposed right after use because ApplyTableFont copies only its
        ' name and point size.
        If styles.Contains("Table") Then
            Dim aStyleItem As StyleItem = styles("Table")
            ApplyTableStyle(table, aStyleItem)
        Else
            Using useFont As New System.Drawing.Font("Arial", 8)
                ApplyTableFont(table, useFont)
            End Using
        End If

    End Sub

    Private Sub ApplyTableStyle(ByVal table As Table, ByVal styleItem As StyleItem)
        Dim aFont = styleItem.Font.Font
        ApplyTableFont(table, aFont)
    End Sub

    ''' <summary>
    ''' Sets name and point size both on each paragraph's style font, which is a document-level
    ''' style object, and on each run, so the direct run formatting matches the style.
    ''' </summary>
    Private Sub ApplyTableFont(ByVal table As Table, ByVal tableFont As System.Drawing.Font)
        For Each row As Row In table.Rows
            For Each cell As Cell In row.Cells
                For Each para As Paragraph In cell.Paragraphs
                    para.ParagraphFormat.Style.Font.Name = tableFont.Name
                    para.ParagraphFormat.Style.Font.Size = tableFont.SizeInPoints
                    For Each run As Run In para.Runs
                        run.Font.Name = tableFont.Name
                        run.Font.Size = tableFont.SizeInPoints
                    Next
                Next
            Next
        Next

    End Sub


End Class
