Imports System.Collections.ObjectModel
Imports System.Xml.Serialization
Imports Renvetro.Data
Imports Renvetro.Data.Styles

Namespace HTML

    ''' <summary>
    ''' A table as published: a TABLE element with TR rows of TD cells, read and written as XML.
    ''' Attribute names are as written (CellSpacing, CellPadding, Border, Width on the table, class
    ''' on a row, style on a cell), and the values must be quoted.
    ''' </summary>
    <CLSCompliant(True)> _
    <XmlRoot("TABLE")> _
    Public Class HTMLTableModel

        Private _border As Integer
        Private _cellPadding As Integer
        Private _cellSpacing As Integer
        Private _width As String
        Private _rows As New Collection(Of HTMLRow)
        Private _styleSheet As StyleCollection

#Region " Properties "

        <XmlAttribute("Border")> _
        Public Property Border() As Integer
            Get
                Return _border
            End Get
            Set(ByVal value As Integer)
                _border = value
            End Set
        End Property

        <XmlAttribute("CellPadding")> _
        Public Property CellPadding() As Integer
            Get
                Return _cellPadding
            End Get
            Set(ByVal value As Integer)
                _cellPadding = value
            End Set
        End Property

        <XmlAttribute("CellSpacing")> _
        Public Property CellSpacing() As Integer
            Get
                Return _cellSpacing
            End Get
            Set(ByVal value As Integer)
                _cellSpacing = value
            End Set
        End Property

        ''' <summary>
        ''' As written: "100%" or a number of pixels.
        ''' </summary>
        <XmlAttribute("Width")> _
        Public Property Width() As String
            Get
                Return _width
            End Get
            Set(ByVal value As String)
                _width = value
            End Set
        End Property

        <XmlElement("TR")> _
        Public ReadOnly Property Rows() As Collection(Of HTMLRow)
            Get
                Return _rows
            End Get
        End Property

        ''' <summary>
        ''' The styles written into the page head by SerializeToHTML; not part of the table.
        ''' </summary>
        <XmlIgnore()> _
        Public Property StyleSheet() As StyleCollection
            Get
                Return _styleSheet
            End Get
            Set(ByVal value As StyleCollection)
                _styleSheet = value
            End Set
        End Property

#End Region

#Region " Factory "

        ''' <summary>
        ''' Reads a serialized table; Nothing or empty text gives a table without rows.
        ''' </summary>
        Public Shared Function CreateHTMLTableModel(ByVal serializedTable As String) As HTMLTableModel
            Dim model As New HTMLTableModel
            If Not String.IsNullOrEmpty(serializedTable) Then
                model.Deserialize(serializedTable)
            End If
            Return model
        End Function

        ''' <summary>
        ''' One TR per row, with the row's style class, and one TD per cell holding the text the
        ''' workbook shows (FormattedText, else Text). Text cells are aligned left and others right,
        ''' unless the cell names its alignment. Cells of the first row carry their column's share
        ''' of the table width. The table spans the page, without border, cells padded by 2.
        ''' Nothing gives a table without rows.
        ''' </summary>
        Public Shared Function CreateHTMLTableModel(ByVal rangeItem As RangeItem) As HTMLTableModel
            Dim model As New HTMLTableModel
            model.CellPadding = 2
            model.Width = "100%"
            If rangeItem Is Nothing OrElse rangeItem.Rows Is Nothing Then
                Return model
            End If

            Dim widths As Collection(Of String) = Nothing
            If rangeItem.Columns IsNot Nothing AndAlso rangeItem.Columns.Count > 0 Then
                widths = rangeItem.Columns.GetWidthPercents
            End If

            Dim isFirstRow As Boolean = True
            For Each thisRow As Row In rangeItem.Rows
                Dim htmlRow As New HTMLRow
                htmlRow.Class = thisRow.ClassStyleID
                Dim index As Integer = 0
                For Each thisCell As Cell In thisRow.Cells
                    Dim htmlCell As New HTMLCell
                    htmlCell.Text = If(thisCell.FormattedText, If(thisCell.Text, ""))

                    Dim align As String = thisCell.Align
                    If String.IsNullOrEmpty(align) Then
                        If thisCell.Value Is Nothing OrElse TypeOf thisCell.Value Is String Then
                            align = "left"
                        Else
                            align = "right"
                        End If
                    End If
                    htmlCell.Style = "text-align:" & align
                    If isFirstRow AndAlso widths IsNot Nothing AndAlso index < widths.Count Then
                        htmlCell.Style &= ";width:" & widths(index) & "%"
                    End If

                    htmlRow.Cells.Add(htmlCell)
                    index += 1
                Next
                model.Rows.Add(htmlRow)
                isFirstRow = False
            Next

            Return model
        End Function

#End Region

#Region " Methods "

        ''' <summary>
        ''' The TABLE element, without an XML declaration. An empty cell is closed with its own
        ''' end tag, as HTML wants it, not as &lt;TD /&gt;.
        ''' </summary>
        Public Function Serialize() As String
            Dim serializer As New XMLSerializerHelper(Of HTMLTableModel)(Me)
            Return System.Text.RegularExpressions.Regex.Replace(serializer.Serialize, "<TD([^>]*?) />", "<TD$1></TD>")
        End Function

        ''' <summary>
        ''' Replaces the table's attributes and rows with those read; the style sheet stays.
        ''' </summary>
        Public Sub Deserialize(ByVal serializedTable As String)
            Dim serializer As New XMLSerializerHelper(Of HTMLTableModel)
            serializer.Deserialize(serializedTable)
            Dim loaded As HTMLTableModel = serializer.TargetObject
            _border = loaded._border
            _cellPadding = loaded._cellPadding
            _cellSpacing = loaded._cellSpacing
            _width = loaded._width
            _rows = loaded._rows
        End Sub

        ''' <summary>
        ''' A whole page showing the table, with the style sheet, if any, in its head.
        ''' </summary>
        Public Function SerializeToHTML() As String
            Dim head As String = ""
            If _styleSheet IsNot Nothing Then
                head = _styleSheet.SerializeToHTML
            End If
            Return "<html><head>" & head & "</head><body>" & Me.Serialize & "</body></html>"
        End Function

#End Region

    End Class

End Namespace
