Imports System.ComponentModel
Imports System.Xml.Serialization
Imports Renvetro.Data
Imports Renvetro.Data.Styles

''' <summary>
''' One cell of a table row, written as a "C" element of its row. The value is kept as it came
''' from the workbook (text, number, Boolean or date); Text is that value as a string. The number
''' format and style are held by ID only, and the items themselves are asked for through the
''' GetNumberFormat and GetStyle events, which the cell collection, the row and the row collection
''' pass up to the RangeItem holding the formats.
''' </summary>
<CLSCompliant(True)> _
<XmlRoot("C")> _
Public Class Cell
    Implements ICell

    Public Event GetStyle(ByVal sender As Object, ByVal e As GetStyleEventArgs) Implements ICell.GetStyle
    Public Event GetNumberFormat(ByVal sender As Object, ByVal e As GetNumberFormatEventArgs) Implements ICell.GetNumberFormat

#Region " private member variables "
    Private _value As Object
    Private _formula As String
    Private _formattedText As String
    Private _numberFormatId As String
    Private _styleId As String
    Private _align As String
#End Region

    Public Sub New()
    End Sub

#Region " public properties "

    ''' <summary>
    ''' Written to XML through SerializedValue, which keeps the value's type.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Value() As Object Implements ICell.Value
        Get
            Return _value
        End Get
        Set(ByVal value As Object)
            _value = value
        End Set
    End Property

    ''' <summary>
    ''' The value as written to XML: element V for text, N for a Double, I for an Integer, M for a
    ''' Decimal, B for a Boolean and D for a date. A value of any other type is written as its
    ''' text.
    ''' </summary>
    <XmlElement("V", GetType(String)), _
    XmlElement("N", GetType(Double)), _
    XmlElement("I", GetType(Integer)), _
    XmlElement("M", GetType(Decimal)), _
    XmlElement("B", GetType(Boolean)), _
    XmlElement("D", GetType(DateTime)), _
    EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property SerializedValue() As Object
        Get
            If _value Is Nothing OrElse TypeOf _value Is String OrElse TypeOf _value Is Double _
                OrElse TypeOf _value Is Integer OrElse TypeOf _value Is Decimal _
                OrElse TypeOf _value Is Boolean OrElse TypeOf _value Is DateTime Then
                Return _value
            End If
            Return Convert.ToString(_value)
        End Get
        Set(ByVal value As Object)
            _value = value
        End Set
    End Property

    ''' <summary>
    ''' The value as a string, Nothing when there is no value. Setting it stores the string as the
    ''' value.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Text() As String
        Get
            If _value Is Nothing Then
                Return Nothing
            End If
            Return Convert.ToString(_value)
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    ''' <summary>
    ''' The formula without its leading "=".
    ''' </summary>
    <XmlAttribute("F")> _
    Public Property Formula() As String Implements ICell.Formula
        Get
            Return _formula
        End Get
        Set(ByVal value As String)
            _formula = value
        End Set
    End Property

    ''' <summary>
    ''' The text as the workbook shows it, kept only where it differs from Text.
    ''' </summary>
    <XmlAttribute("T")> _
    Public Property FormattedText() As String
        Get
            Return _formattedText
        End Get
        Set(ByVal value As String)
            _formattedText = value
        End Set
    End Property

    <XmlAttribute("NF")> _
    Public Property NumberFormatId() As String Implements ICell.NumberFormatId
        Get
            Return _numberFormatId
        End Get
        Set(ByVal value As String)
            _numberFormatId = value
        End Set
    End Property

    <XmlAttribute("S")> _
    Public Property StyleId() As String Implements ICell.StyleId
        Get
            Return _styleId
        End Get
        Set(ByVal value As String)
            _styleId = value
        End Set
    End Property

    ''' <summary>
    ''' Horizontal alignment of a text cell, "center" or "right"; Nothing leaves the default.
    ''' </summary>
    <XmlAttribute("A")> _
    Public Property Align() As String
        Get
            Return _align
        End Get
        Set(ByVal value As String)
            _align = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing when the cell has no format ID or no handler knows it.
    ''' </summary>
    <XmlIgnore()> _
    Public ReadOnly Property NumberFormat() As NumberFormatItem Implements ICell.NumberFormat
        Get
            If String.IsNullOrEmpty(_numberFormatId) Then
                Return Nothing
            End If
            Dim e As New GetNumberFormatEventArgs(_numberFormatId)
            RaiseEvent GetNumberFormat(Me, e)
            Return e.NumberFormat
        End Get
    End Property

    ''' <summary>
    ''' The same item as NumberFormat: its Text is the whole format, with all its sections.
    ''' </summary>
    <XmlIgnore()> _
    Public ReadOnly Property LongNumberFormat() As NumberFormatItem Implements ICell.LongNumberFormat
        Get
            Return Me.NumberFormat
        End Get
    End Property

    ''' <summary>
    ''' Nothing when the cell has no style ID or no handler knows it.
    ''' </summary>
    <XmlIgnore()> _
    Public ReadOnly Property Style() As StyleItem Implements ICell.Style
        Get
            If String.IsNullOrEmpty(_styleId) Then
                Return Nothing
            End If
            Dim e As New GetStyleEventArgs(_styleId)
            RaiseEvent GetStyle(Me, e)
            Return e.Style
        End Get
    End Property

#End Region

#Region " public methods "

    Public Function Serialize() As String Implements ICell.Serialize
        Dim serializer As New XMLSerializerHelper(Of Cell)(Me)
        Return serializer.Serialize
    End Function

    ''' <summary>
    ''' Reads into a new cell and copies its fields, so the value keeps its type (copying the
    ''' properties would pass it through Text as a string).
    ''' </summary>
    Public Sub Deserialize(ByVal serializedData As String) Implements ICell.Deserialize
        Dim serializer As New XMLSerializerHelper(Of Cell)
        serializer.Deserialize(serializedData)
        Dim loaded As Cell = serializer.TargetObject
        _value = loaded._value
        _formula = loaded._formula
        _formattedText = loaded._formattedText
        _numberFormatId = loaded._numberFormatId
        _styleId = loaded._styleId
        _align = loaded._align
    End Sub

#End Region

End Class
