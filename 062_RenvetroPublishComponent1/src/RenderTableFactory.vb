' Converts one published table node, whose Text holds HTML, into a ComponentOne RenderTable for
' the preview document. Assigning PublishTableNode parses that text into the HTMLTableModel, which
' Convert and the styling helpers then read. Convert copies the cell text and sizes the table
' against the page width from the section's page setup. It then picks a style from the section's
' styles and hands it to ApplyStyleFormatting. That method layers table, column, row and cell
' formatting through the smaller Apply helpers. Convert reads the section node's Head, so the
' section node must be set before it runs.
Imports System.Drawing
Imports C1.C1Preview
Imports Renvetro.Data.Sections
Imports Renvetro.Data.Styles
Imports Renvetro.Publish
Imports Renvetro.Tables.HTML

Public Class RenderTableFactory
    ''' <summary>
    ''' Supplies the page setup and the named styles; Convert reads its Head without checking for
    ''' Nothing.
    ''' </summary>
    Public PublishSectionNode As PublishSectionNode
    ''' <summary>
    ''' Parsed form of the table node's Text, rebuilt each time PublishTableNode is assigned.
    ''' </summary>
    Private _hTMLTable As HTMLTableModel
    Private _publishTableNode As PublishTableNode

    ''' <summary>
    ''' The table node goes through its property so the HTML model is parsed here; the section node
    ''' is only stored.
    ''' </summary>
    Public Sub New(publishTableNode As PublishTableNode, publishSectionNode As PublishSectionNode)
        Me.PublishSectionNode = publishSectionNode
        Me.PublishTableNode = publishTableNode
    End Sub

    Public Property PublishTableNode() As PublishTableNode
        Get
            Return Me._publishTableNode
        End Get
        Set(value As PublishTableNode)
            Me._publishTableNode = value
            ' Parsing on every assignment keeps HTMLTable in step with the node; the node must not
            ' be Nothing, since its Text is read here.
            Me._hTMLTable = HTMLTableModel.CreateHTMLTableModel(Me.PublishTableNode.Text)
        End Set
    End Property

    Public ReadOnly Property HTMLTable() As HTMLTableModel
        Get
            Return Me._hTMLTable
        End Get
    End Property

    ''' <summary>
    ''' Cells are addressed by running row and column counters, giving one render row per HTML row
    ''' and one column per cell position; positions that a shorter HTML row never reaches get no
    ''' RenderObject.
    ''' </summary>
    Public Function Convert() As C1.C1Preview.RenderTable
        Dim ret As New RenderTable()
        Dim currRow = 0
        Dim currCol = 0
        ' Left padding given to every cell's text, as a length string that Unit parses.
        Dim borderSize As New Unit("1mm")

        For Each row As HTMLRow In Me.HTMLTable.Rows
            For Each cell As HTMLCell In row.Cells
                Dim tableCell As TableCell = ret.Cells(currRow, currCol)
                ' If this is a blank cell, put a padded space in -- that keeps the boarders from doing strange things.
                Dim rText As New RenderText
                rText.Style.Padding.Left = borderSize
                If cell.Text Is Nothing Then
                    rText.Text = " "
                Else
                    rText.Text = cell.Text
                End If
                tableCell.RenderObject = rText
                currCol += 1
            Next
            currRow += 1
            ' The column counter restarts so each HTML row fills from column 0.
            currCol = 0
        Next

        ' Width left for the table in points: the page width in inches times 72, minus margins and
        ' content indent, which are taken as inches. Portrait with Left 1, Right 1 and
        ' ContentIndent 0.5 gives 612 - 180 = 432. Any other orientation leaves 0.
        Dim availableWidth As Double = 0
        Dim margins As Renvetro.Data.Sections.Margins = Me.PublishSectionNode.Head.PageSetup.Margins
        Select Case Me.PublishSectionNode.Head.PageSetup.PageOrientation
            Case PageSetup.Orientation.Portrait
                availableWidth = 8.5 * 72 - (72 * (margins.Left + margins.Right + margins.ContentIndent))
            Case PageSetup.Orientation.Landscape
                availableWidth = 11 * 72 - (72 * (margins.Left + margins.Right + margins.ContentIndent))
        End Select

        Dim widthPercentage As Integer = 100
        ' Only a table narrower than the available width gets a percentage width; otherwise
        ' widthPercentage stays 100 and ret.Width is not set. With Width 216 and 432 available,
        ' 21600 \ 432 gives 50, so the table becomes "50%"; the \ operator drops any remainder.
        If availableWidth > Me.PublishTableNode.Width Then
            widthPercentage = CInt(100 * Me.PublishTableNode.Width \ availableWidth)
            ret.Width = CStr(widthPercentage) & "%"
        End If

        Dim tableStyle As StyleItem = Nothing
        ' The node's StyleID is looked up first, then the section's "Table" style. If neither exists,
        ' tableStyle stays Nothing and the Arial 8 default applies.
        If Not String.IsNullOrEmpty(Me.PublishTableNode.StyleID) _
        AndAlso Me.PublishSectionNode.Head.Styles.Contains(Me.PublishTableNode.StyleID) Then
            tableStyle = Me.PublishSectionNode.Head.Styles(Me.PublishTableNode.StyleID)
        End If
        If tableStyle Is Nothing AndAlso Me.PublishSectionNode.Head.Styles.Contains("Table") Then
            tableStyle = Me.PublishSectionNode.Head.Styles("Table")
        End If

        ' widthPercentage is passed on so the column widths from the first HTML row can be scaled
        ' by it.
        ApplyStyleFormatting(ret, tableStyle, widthPercentage)

        'tweak so that a row that has only one column gets expanded to all columns
        If ret.Cols.Count > 1 Then
            ' This runs after styling. A row counts as single-column when every cell after the
            ' first is blank or holds no RenderText. With 4 columns, the first cell is given
            ' SpanCols 4.
            For j = 0 To ret.Rows.Count - 1
                Dim expandedColumn = True
                For i = 1 To ret.Cols.Count - 1
                    Dim tc = ret.Cells(j, i)
                    If tc.RenderObject IsNot Nothing AndAlso TypeOf (tc.RenderObject) Is RenderText Then
                        If Trim(CType(tc.RenderObject, RenderText).Text) <> "" Then
                            expandedColumn = False
                            Exit For
                        End If
                    End If
                Next
                If expandedColumn Then
                    ret.Cells(j, 0).SpanCols = ret.Cols.Count
                End If
            Next
        End If


        Return ret
    End Function

    ''' <summary>
    ''' Applies formatting in a fixed order: whole-table style, first and last column styles,
    ''' even/odd column colors, then even/odd row colors or, failing those, per-row class styles,
    ''' and last the per-cell alignment and column widths from the HTML inline styles. Named
    ''' sub-styles are looked up in the chosen style's own Styles collection, not in the section's.
    ''' </summary>
    Private Sub ApplyStyleFormatting(ByVal renderTable As C1.C1Preview.RenderTable, ByVal style As Renvetro.Data.Styles.StyleItem, ByVal widthPercentage As Integer)
        Dim lastCol As Integer
        Dim lastRow As Integer
        Dim hasNativeRowStyles As Boolean

        'Apply table styles to render object.
        Dim tableStyles As StyleCollection = Nothing

        If style IsNot Nothing Then
            tableStyles = style.Styles
            ApplyTableStyle(renderTable, style)
        Else
            Dim defaultFont = New Font("Arial", 8.0)
            renderTable.Style.Font = defaultFont
            ' An empty collection makes every later Contains check false, so a table without a
            ' style gets only the font plus alignment and widths.
            tableStyles = New StyleCollection()
        End If

        If tableStyles.Contains("TableFirstColumn") Then
            Dim firstColumnStyle As StyleItem = tableStyles("TableFirstColumn")
            Dim firstColumnFont As Font = firstColumnStyle.Font.Font
            ApplyColumnStyle(renderTable, firstColumnStyle, 0)
        End If

        If tableStyles.Contains("TableLastColumn") Then
            Dim lastColumnStyle As StyleItem = tableStyles("TableLastColumn")
            Dim lastColumnFont As Font = lastColumnStyle.Font.Font
            ' With a single column this is column 0 again, so the last-column style is applied
            ' over the first-column one.
            ApplyColumnStyle(renderTable, lastColumnStyle, renderTable.Cols.Count - 1)
        End If

        'This code does a pass to do colors to the columns, but it doesn't handle the color of the first column
        If tableStyles.Contains("TDEven") Or tableStyles.Contains("TDOdd") Then
            'Specifically do the even/odd colors for the columns.
            Dim tdEvenStyle As StyleItem = Nothing
            If tableStyles.Contains("TDEven") Then
                tdEvenStyle = tableStyles("TDEven")
            End If

            Dim tdOddStyle As StyleItem = Nothing
            If tableStyles.Contains("TDOdd") Then
                tdOddStyle = tableStyles("TDOdd")
            End If

            ' Either argument may be Nothing; the helper then skips that parity.
            ApplyColumnEvenOddStyles(renderTable, tdEvenStyle, tdOddStyle)
        End If

        hasNativeRowStyles = False
        'This does a pass to set the row colors.
        If tableStyles.Contains("TREven") Or tableStyles.Contains("TROdd") Then
            'Specifically do the even/odd colors for the rows.
            Dim trEvenStyle As StyleItem = Nothing
            If tableStyles.Contains("TREven") Then
                trEvenStyle = tableStyles("TREven")

            End If

            Dim trOddStyle As StyleItem = Nothing
            If tableStyles.Contains("TROdd") Then
                trOddStyle = tableStyles("TROdd")
            End If

            ApplyRowEvenOddStyles(renderTable, trEvenStyle, trOddStyle)
            ' Even/odd row styles replace the row class styles: the class pass below is skipped
            ' whenever either exists.
            hasNativeRowStyles = True
        End If

        lastCol = renderTable.Cols.Count - 1
        lastRow = renderTable.Rows.Count - 1
        ' An empty table gets -1 and returns here.
        If lastRow < 0 Then
            Return
        End If
        If Not hasNativeRowStyles Then
            'This does a pass to apply the row class styles to the rows.
            For i = 0 To lastRow
                ' Row i of the render table matches row i of the HTML model, because Convert
                ' numbered both the same way.
                Dim rowClass = HTMLTable.Rows(i).Class
                If rowClass IsNot Nothing AndAlso tableStyles.Contains(rowClass) Then
                    Dim currRow = renderTable.Rows(i)
                    Dim rowStyle As StyleItem = tableStyles(rowClass)
                    ApplyStyleItemBorders(currRow.Style, rowStyle)
                    ApplyStyleItemColors(currRow.Style, rowStyle)
                End If
            Next
        End If


        'Set the cell alignment and widths 
        For i = 0 To lastRow
            For j = 0 To lastCol
                ' Cells missing from a shorter HTML row are skipped.
                If j < HTMLTable.Rows(i).Cells.Count AndAlso HTMLTable.Rows(i).Cells(j).Style IsNot Nothing Then
                    Dim rawStyle = HTMLTable.Rows(i).Cells(j).Style
                    Dim inlineStyle As New Renvetro.Tables.HTML.HTMLInlineStyleParser(rawStyle)
                    ' Any alignment other than middle-left or middle-center, including none
                    ' parsed, ends up right-aligned.
                    If inlineStyle.Alignment Is AlignmentEnumClass.MiddleLeft Then
                        renderTable.Cells(i, j).Style.TextAlignHorz = AlignHorzEnum.Left
                    ElseIf inlineStyle.Alignment Is AlignmentEnumClass.MiddleCenter Then
                        renderTable.Cells(i, j).Style.TextAlignHorz = AlignHorzEnum.Center
                    Else
                        renderTable.Cells(i, j).Style.TextAlignHorz = AlignHorzEnum.Right
                    End If
                    'OK, set the cell width here....this code is a bit of a hack, but it works.
                    If i = 0 Then
                        ' Val reads the leading number once "%" is removed, so "40%" gives 40 and
                        ' text without a number gives 0. That value is scaled by the table's
                        ' percentage: 40 with widthPercentage 50 gives 20, so the column becomes
                        ' "20%". Only first-row cells set widths.
                        Dim newWidth As Integer = CType(Val(Replace(inlineStyle.Width, "%", "")), Integer)
                        newWidth = (newWidth * widthPercentage) \ 100
                        renderTable.Cols(j).Width = CStr(newWidth) + "%"
                    End If
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Colors and borders are set before the font; the style's Font is read without a Nothing
    ''' check.
    ''' </summary>
    Private Sub ApplyTableStyle(ByVal renderTable As C1.C1Preview.RenderTable, ByVal styleItem As StyleItem)
        ApplyStyleItemColors(renderTable.Style, styleItem)
        ApplyStyleItemBorders(renderTable.Style, styleItem)
        renderTable.Style.Font = styleItem.Font.Font
    End Sub

    ''' <summary>
    ''' Parity is by zero-based index, so the first column counts as even.
    ''' </summary>
    Private Sub ApplyColumnEvenOddStyles(ByVal renderTable As C1.C1Preview.RenderTable, ByVal tableColumnEvenStyle As StyleItem, ByVal tableColumnOddStyle As StyleItem)


        For i As Integer = 0 To renderTable.Cols.Count - 1
            If i Mod 2 = 0 Then
                If tableColumnEvenStyle IsNot Nothing Then
                    ApplyStyleItemColors(renderTable.Cols(i).Style, tableColumnEvenStyle)
                End If
            Else
                If tableColumnOddStyle IsNot Nothing Then
                    ApplyStyleItemColors(renderTable.Cols(i).Style, tableColumnOddStyle)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The first row counts as even, by the same zero-based parity.
    ''' </summary>
    Private Sub ApplyRowEvenOddStyles(ByVal renderTable As C1.C1Preview.RenderTable, ByVal tableRowEvenStyle As StyleItem, ByVal tableRowOddStyle As StyleItem)


        For i As Integer = 0 To renderTable.Rows.Count - 1
            If i Mod 2 = 0 Then
                If tableRowEvenStyle IsNot Nothing Then
                    ApplyStyleItemColors(renderTable.Rows(i).Style, tableRowEvenStyle)
                End If
            Else
                If tableRowOddStyle IsNot Nothing Then
                    ApplyStyleItemColors(renderTable.Rows(i).Style, tableRowOddStyle)
                End If
            End If
        Next
    End Sub

    Private Sub ApplyColumnStyle(ByVal renderTable As C1.C1Preview.RenderTable, ByVal styleItem As StyleItem, ByVal column As Integer)
        ' Colors are parsed once, before the loop, and reused for every row.
        Dim columnBackColor As New Color
        If styleItem.BackColor IsNot Nothing Then
            columnBackColor = ColorTranslator.FromHtml(styleItem.BackColor)
        End If
        Dim columnForeColor As New Color
        If styleItem.ForeColor IsNot Nothing Then
            columnForeColor = ColorTranslator.FromHtml(styleItem.ForeColor)
        End If

        For i As Integer = 0 To renderTable.Rows.Count - 1
            Dim tableCell As C1.C1Preview.TableCell = renderTable.Cells(i, column)
            ' Row 0 keeps its colors but still receives the column font below.
            If i <> 0 Then
                If styleItem.BackColor IsNot Nothing Then
                    tableCell.Style.BackColor = columnBackColor
                End If
                If styleItem.ForeColor IsNot Nothing Then
                    tableCell.Style.TextColor = columnForeColor
                End If
            End If
            If styleItem.Font IsNot Nothing Then
                tableCell.Style.Font = styleItem.Font.Font
            End If

        Next

    End Sub


    ''' <summary>
    ''' Only the colors the style defines are written, so a Nothing color leaves the target's color
    ''' as it was. ColorTranslator.FromHtml takes HTML color text such as a #RRGGBB value or a color
    ''' name.
    ''' </summary>
    Private Sub ApplyStyleItemColors(ByVal c1Style As C1.C1Preview.Style, ByVal styleItem As StyleItem)
        If styleItem.BackColor IsNot Nothing Then
            c1Style.BackColor = ColorTranslator.FromHtml(styleItem.BackColor)
        End If
        If styleItem.ForeColor IsNot Nothing Then
            c1Style.TextColor = ColorTranslator.FromHtml(styleItem.ForeColor)
        End If

    End Sub

    ''' <summary>
    ''' When Borders exists, all four edges are overwritten; an edge that is Nothing comes back from
    ''' GetLineDef as Nothing.
    ''' </summary>
    Private Sub ApplyStyleItemBorders(ByVal c1Style As C1.C1Preview.Style, ByVal styleItem As StyleItem)
        If styleItem.Borders IsNot Nothing Then
            c1Style.Borders.Bottom = GetLineDef(styleItem.Borders.EdgeBottom)
            c1Style.Borders.Top = GetLineDef(styleItem.Borders.EdgeTop)
            c1Style.Borders.Right = GetLineDef(styleItem.Borders.EdgeRight)
            c1Style.Borders.Left = GetLineDef(styleItem.Borders.EdgeLeft)

        End If
    End Sub

    Private Function GetLineDef(ByVal styleBorder As StyleBorder) As C1.C1Preview.LineDef
        Dim weight As String
        Dim ret As C1.C1Preview.LineDef = Nothing

        If styleBorder IsNot Nothing Then
            weight = "1pt" 'default
            ' None maps to an empty line; Thin and Medium both give 1pt, Thick gives 1.5pt, and
            ' any other weight keeps the 1pt default.
            Select Case styleBorder.Weight
                Case LineWeight.None
                    weight = "0pt"
                Case LineWeight.Medium
                    weight = "1pt"
                Case LineWeight.Thin
                    weight = "1pt"
                Case LineWeight.Thick
                    weight = "1.5pt"
            End Select
            If weight = "0pt" Then
                ret = C1.C1Preview.LineDef.Empty
            Else
                ret = New C1.C1Preview.LineDef(weight, ColorTranslator.FromHtml(styleBorder.Color))
            End If
        End If


        Return ret

    End Function

    ''' <summary>
    ''' Reads only the section's "Table" style, not the node's StyleID that Convert tries first;
    ''' gives Nothing when the section is unset or has no such style.
    ''' </summary>
    Public ReadOnly Property TableFont() As Font
        Get
            If Me.PublishSectionNode IsNot Nothing AndAlso Me.PublishSectionNode.Head.Styles.Contains("Table") Then
                Return Me.PublishSectionNode.Head.Styles("Table").Font.Font
            End If
            Return Nothing
        End Get
    End Property


End Class
