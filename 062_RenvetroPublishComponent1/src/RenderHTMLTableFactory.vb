Imports System.Linq
Imports System.Text
Imports Renvetro.Tables.HTML
Imports System.Drawing
Imports Renvetro.Publish.TextConverters

''' <summary>
''' Builds a C1Preview RenderTable from a serialized HTML table. The table model is parsed once, in
''' the constructor.
''' </summary>
Public Class RenderHTMLTableFactory
    Private _serializedTable As String
    Private _font As Font
    Private _htmlTable As HTMLTableModel
    Public Sub New(ByVal serializedTable As String, ByVal font As Font)
        _serializedTable = serializedTable
        _htmlTable = CreateHTMLTableModel(_serializedTable)
        Me.Font = font

    End Sub
    Private Function CreateHTMLTableModel(ByVal serializedTable As String)
        'originally, new HTMLTableModel.Deserialize(serializedTable)
        ' worked well, until we began using wp images in table cells.  Then it occurred
        ' when a certain attribute was missing a "=" sign...no = should exist for width though --
        ' resolving that as well as some other problems, we poured the logic here that previously
        ' was in HTMLTableModel.Deserialize logic, except where a TD tag was found, the cell's string
        ' was excapulated so to only send the logic the attribute portion of the tag while
        ' ignoring the cell's text which could be anythinging including xhtml, xml, or other.
        ' we simulate what the model needs to see by changing those elements contents into
        ' html entities as shown below
        serializedTable = Replace(serializedTable, "cellspacing=", "CellSpacing=", 1, -1, CompareMethod.Text)
        serializedTable = Replace(serializedTable, "cellpadding=", "CellPadding=", 1, -1, CompareMethod.Text)
        serializedTable = Replace(serializedTable, "border=", "Border=", 1, -1, CompareMethod.Text)
        serializedTable = Replace(serializedTable, "width=", "Width=", 1, -1, CompareMethod.Text)
        ' This runs after the renames, so the renamed attributes get their quotes too. The renames
        ' are case-insensitive, which brings every casing to one form.
        serializedTable = MassageAttributes(serializedTable)
        'convert renvetro tables cells such as
        '<TD valign=top width=7><P>|</P></TD>
        '<TD width=200><img#RENVETRO://cda327de-0700-4dad-b2b7-4ee550793f2f.png#></TD>
        Dim fixedSerializedHTMLTable As String = ""
        Dim lastIndex As Integer
        Dim upToCell As String
        Dim nextIndex
        Dim cellString As String
        ' Each cell is copied with its inner text entity-encoded, so the model parses only the tag
        ' attributes. Every "<TD" must have a "</TD>" after it.
        While serializedTable.IndexOf("<TD", StringComparison.OrdinalIgnoreCase) <> -1
            lastIndex = serializedTable.IndexOf("<TD", StringComparison.OrdinalIgnoreCase)
            nextIndex = serializedTable.IndexOf("</TD>", lastIndex, StringComparison.OrdinalIgnoreCase)
            upToCell = serializedTable.Substring(0, lastIndex)
            fixedSerializedHTMLTable &= upToCell
            cellString = serializedTable.Substring(lastIndex, nextIndex + Len("</TD>") - lastIndex)
            fixedSerializedHTMLTable &= EncodeTD(cellString)
            ' 5 is Len("</TD>"). The remaining text after this cell goes through the loop again.
            serializedTable = serializedTable.Substring(nextIndex + 5)
        End While
        If serializedTable <> "" Then
            fixedSerializedHTMLTable &= serializedTable
        End If
        Dim m As New HTMLTableModel
        ' Reading the XML undoes the cell encoding, so each cell's Text holds its original markup.
        m.Deserialize(fixedSerializedHTMLTable)
        Return m
    End Function
    ''' <summary>
    ''' Inside tags, an unquoted value after "=" gets quotes. The closing quote goes before the next
    ''' space, "&gt;" or "/". For example, &lt;TD valign=top width=7&gt; becomes &lt;TD valign="top"
    ''' width="7"&gt;.
    ''' </summary>
    Private Function MassageAttributes(ByVal serializedTable As String) As String
        'ensure quotes each attribute's value, except where missing
        'an equal sign such as width
        Dim val As String = ""
        Dim characterLen As Integer = serializedTable.Length - 1
        Dim isTag As Boolean = True
        Dim isMissingQuote As Boolean = False
        For i As Integer = 0 To characterLen
            Dim s As String = serializedTable.Substring(i, 1)
            Select Case s
                Case "<"
                    val &= "<"
                    isTag = True
                Case "="
                    If isTag AndAlso serializedTable.Substring(i + 1, 1) <> """" Then
                        'missing quote after =
                        isMissingQuote = True
                        val &= "="""
                    Else
                        val &= "="
                    End If
                Case " ", ">", "/"
                    If isMissingQuote Then
                        val &= """" & serializedTable.Substring(i, 1)
                        isMissingQuote = False
                    Else
                        val &= serializedTable.Substring(i, 1)
                    End If
                    If serializedTable.Substring(i, 1) = ">" Then
                        isMissingQuote = False
                        isTag = False
                    End If
                Case Else
                    val &= serializedTable.Substring(i, 1)
            End Select
        Next
        Return val
    End Function
    ''' <summary>
    ''' Text between the first "&gt;" and "&lt;/TD&gt;" has &amp;, &lt; and &gt; turned into
    ''' &amp;amp;, &amp;lt; and &amp;gt;. For example, &lt;TD&gt;&lt;P&gt;|&lt;/P&gt;&lt;/TD&gt; becomes
    ''' &lt;TD&gt;&amp;lt;P&amp;gt;|&amp;lt;/P&amp;gt;&lt;/TD&gt;.
    ''' </summary>
    Private Function EncodeTD(ByVal tdString As String) As String
        'This is just all a fluke right now for images
        'in a table cells. seems that cellspacing="0" reads
        'better then cellSpacing = "0" so no more extra code
        'for renvetro specific documents
        'unless we start using it past just imaging.

        'Change all text in <td ...>TEXT</td> into html encoding
        'as the table model cares not to see the text
        Dim cellText As String
        Dim i As Integer = tdString.IndexOf(">")
        Dim j As Integer = tdString.IndexOf("</TD>", StringComparison.OrdinalIgnoreCase)
        cellText = tdString.Substring(i + 1, j - (i + 1))
        cellText = Replace(cellText, "&", "&amp;")
        cellText = Replace(cellText, "<", "&lt;")
        cellText = Replace(cellText, ">", "&gt;")
        Return tdString.Substring(0, i + 1) & _
               cellText & _
               tdString.Substring(j)
    End Function
    Public Function Convert() As C1.C1Preview.RenderTable
        Dim i As Integer
        Dim j As Integer
        Dim rtable As New C1.C1Preview.RenderTable

        i = 0
        j = 0
        ' CellPadding is read as quarter millimetres, so CellPadding 8 gives "2mm".
        Dim pad As New C1.C1Preview.Unit((Me.HTMLTable.CellPadding / 4) & "mm")
        rtable.Style.GridLines.All = GetLineDef(Me.HTMLTable.Border)
        ' Only percentage widths are passed on. Any other width leaves the table at its default
        ' width.
        If Me.HTMLTable.Width IsNot Nothing AndAlso Right(Me.HTMLTable.Width, 1) = "%" Then
            rtable.Width = Me.HTMLTable.Width
        End If
        Dim converter As New HTMLtoRTF(Me.Font)
        Dim rtfText As String

        ' Cells fill the grid by position in model order, and j restarts at 0 for each row.
        For Each row As HTMLRow In HTMLTable.Rows
            For Each cell As HTMLCell In row.Cells
                Dim tableCell As C1.C1Preview.TableCell = rtable.Cells.Item(i, j)
                rtfText = converter.Convert(cell.Text)
                ' A cell with no converted text still gets a single-space text object, so the cell
                ' renders.
                If rtfText Is Nothing Then
                    Dim rtext As New C1.C1Preview.RenderText
                    rtext.Text = " "
                    tableCell.RenderObject = rtext
                Else
                    Dim rrichtext As New C1.C1Preview.RenderRichText(rtfText)
                    rrichtext.Style.Padding.All = pad
                    tableCell.RenderObject = rrichtext
                End If
                j = j + 1
            Next
            i = i + 1
            j = 0

        Next
        Return rtable
    End Function
    Private Sub ApplyColumnWidths(ByVal rendertable As C1.C1Preview.RenderTable)
        'get dimensions for our columns wrt whats in the html
        Dim ColumnWidth As New System.Collections.ObjectModel.Collection(Of String)
        Dim NumColumns As Integer
        Dim UseToSetColSize As Boolean = True
        Dim TotalWidthOfColumns As Integer

        For Each row As HTMLRow In HTMLTable.Rows
            Dim columnIndex As Integer = 0
            For Each cell As HTMLCell In row.Cells
                If UseToSetColSize Then
                    If cell.Text Is Nothing Then
                        ColumnWidth.Add(0)
                    Else
                        ColumnWidth.Add(cell.Text.Length)
                    End If
                Else
                    If cell.Text IsNot Nothing AndAlso ColumnWidth(columnIndex) < cell.Text.Length Then
                        ColumnWidth(columnIndex) = cell.Text.Length
                    End If
                End If
                columnIndex += 1
            Next
            UseToSetColSize = False
        Next

        TotalWidthOfColumns = 0
        For Each width As Integer In ColumnWidth
            TotalWidthOfColumns += width
        Next

        'determine widths based upon percentages of cell width:total width
        Dim ColWidthOfTable As New System.Collections.ObjectModel.Collection(Of Integer)
        For Each width As Integer In ColumnWidth
            ColWidthOfTable.Add(CInt(Math.Round(width / TotalWidthOfColumns * 100)))
        Next


        NumColumns = 0
        For Each col As C1.C1Preview.TableCol In rendertable.Cols
            col.Width = ColWidthOfTable(NumColumns) & "%"
            NumColumns += 1
        Next
    End Sub
    Public ReadOnly Property HTMLTable() As HTMLTableModel
        Get
            Return _htmlTable
        End Get
    End Property
    Public Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal value As Font)
            _font = value
        End Set
    End Property
    Public ReadOnly Property SerializedTable() As String
        Get
            Return _serializedTable
        End Get
    End Property

    ''' <summary>
    ''' Border 1 to 6 maps to 1pt to 3.5pt in 0.5pt steps, and 0 gives no grid lines. Any other
    ''' value, including negatives, gives 4pt.
    ''' </summary>
    Private Function GetLineDef(ByVal border As Integer) As C1.C1Preview.LineDef
        Dim linedef As C1.C1Preview.LineDef = Nothing

        Select Case border
            Case 0
                ' Leave linedef = Nothing, should be no lines! :)
            Case 1
                linedef = New C1.C1Preview.LineDef(New C1.C1Preview.Unit("1pt"), Color.Black)
            Case 2
                linedef = New C1.C1Preview.LineDef(New C1.C1Preview.Unit("1.5pt"), Color.Black)
            Case 3
                linedef = New C1.C1Preview.LineDef(New C1.C1Preview.Unit("2pt"), Color.Black)
            Case 4
                linedef = New C1.C1Preview.LineDef(New C1.C1Preview.Unit("2.5pt"), Color.Black)
            Case 5
                linedef = New C1.C1Preview.LineDef(New C1.C1Preview.Unit("3pt"), Color.Black)
            Case 6
                linedef = New C1.C1Preview.LineDef(New C1.C1Preview.Unit("3.5pt"), Color.Black)
            Case Else
                linedef = New C1.C1Preview.LineDef(New C1.C1Preview.Unit("4pt"), Color.Black)
        End Select

        Return linedef

    End Function
End Class
