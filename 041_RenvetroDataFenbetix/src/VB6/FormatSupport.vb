' Holds classes that XmlSerializer reads and writes, one per group of cell format attributes:
' font, alignment, number format, borders and fill pattern. Each public field or property maps to
' one XML attribute, named by its XmlAttribute argument, which can differ from the member name,
' for example "CrForeground" for ColorForeground.
Namespace VB6

  Public Class FontVB6

    <Xml.Serialization.XmlAttribute("Name")> _
    Public Name As String

    <Xml.Serialization.XmlAttribute("Size")> _
    Public Size As Integer

    <Xml.Serialization.XmlAttribute("Color")> _
    Public Color As Integer

    ''' <summary>
    ''' Not serialized directly; BoldAsString fills it from the "Bold" attribute.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> _
    Public Bold As Boolean

    <Xml.Serialization.XmlIgnore()> _
    Public Italic As Boolean

    <Xml.Serialization.XmlAttribute("Bold")> _
    Public Property BoldAsString() As String
      Get
        ' Returning Nothing means XmlSerializer writes no Bold attribute, so this property only
        ' takes part in reading.
        Return Nothing
      End Get
      Set(ByVal value As String)
        'Because in VB6 when True is written, the value Null is written into the file
        Select Case value.ToLower
          Case "false"
            Me.Bold = True
          Case "true"
            Me.Bold = False
        End Select
      End Set
    End Property

    <Xml.Serialization.XmlAttribute("Italic")> _
    Public Property ItalicAsString() As String
      Get
        ' Like BoldAsString, no Italic attribute is written on output.
        Return Nothing
      End Get
      Set(ByVal value As String)
        'Because in VB6 when True is written, the value Null is written into the file
        Select Case value.ToLower
          Case "false"
            Me.Italic = True
          Case "true"
            Me.Italic = False
        End Select
      End Set
    End Property

  End Class

  Public Class AlignmentVB6
    <Xml.Serialization.XmlAttribute("Horizontal")> _
    Public Horizontal As Integer
    <Xml.Serialization.XmlAttribute("Vertical")> _
    Public Vertical As Integer
  End Class

  Public Class NumberFormatVB6
    <Xml.Serialization.XmlAttribute("Format")> _
    Public Format As String
  End Class

  Public Class BorderVB6
    <Xml.Serialization.XmlAttribute("Left")> _
    Public Left As Integer
    <Xml.Serialization.XmlAttribute("Right")> _
    Public Right As Integer
    <Xml.Serialization.XmlAttribute("Top")> _
    Public Top As Integer
    <Xml.Serialization.XmlAttribute("Bottom")> _
    Public Bottom As Integer
  End Class

  Public Class PatternVB6
    <Xml.Serialization.XmlAttribute("Fill")> _
    Public Fill As Integer
    <Xml.Serialization.XmlAttribute("CrForeground")> _
    Public ColorForeground As Integer
    <Xml.Serialization.XmlAttribute("CrBackground")> _
    Public ColorBackground As Integer
  End Class

End Namespace
