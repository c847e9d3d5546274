Imports System.Xml.Serialization

''' <summary>
''' One column of a table: its width in points and in characters, whether the workbook hides
''' it, and the label shown above it.
''' </summary>
<CLSCompliant(True)> _
<XmlRoot("Column")> _
Public Class Column
    Implements IColumn

    Private _width As Double
    Private _widthInChars As Double
    Private _isHidden As Boolean
    Private _columnLabel As String

    ''' <summary>
    ''' Width in points.
    ''' </summary>
    <XmlAttribute("Width")> _
    Public Property Width() As Double Implements IColumn.Width
        Get
            Return _width
        End Get
        Set(ByVal value As Double)
            _width = value
        End Set
    End Property

    ''' <summary>
    ''' Width in characters, as the workbook gives a column width.
    ''' </summary>
    <XmlAttribute("WidthInChars")> _
    Public Property WidthInChars() As Double Implements IColumn.WidthInChars
        Get
            Return _widthInChars
        End Get
        Set(ByVal value As Double)
            _widthInChars = value
        End Set
    End Property

    <XmlAttribute("IsHidden")> _
    Public Property IsHidden() As Boolean Implements IColumn.IsHidden
        Get
            Return _isHidden
        End Get
        Set(ByVal value As Boolean)
            _isHidden = value
        End Set
    End Property

    <XmlAttribute("Label")> _
    Public Property ColumnLabel() As String Implements IColumn.ColumnLabel
        Get
            Return _columnLabel
        End Get
        Set(ByVal value As String)
            _columnLabel = value
        End Set
    End Property

End Class
