' Describes the XML serialization shape of a style list. Each Style element becomes a StyleVB6
' holding a StyleID attribute plus Font, Alignment, Number, Border and Pattern child elements.
Imports System.Xml.Serialization
Imports System.Collections.ObjectModel

Namespace VB6
Public Class StylesVB6
    <XmlElement("Style")> _
    Public Styles As Collection(Of StyleVB6)
End Class

Public Class StyleVB6
    <XmlAttribute("StyleID")> _
    Public StyleID As String
    <XmlElement("Font")> _
    Public Font As FontVB6
    <XmlElement("Alignment")> _
    Public Alignment As AlignmentVB6
    <XmlElement("Number")> _
    Public Number As NumberFormatVB6
    <XmlElement("Border")> _
    Public Border As BorderVB6
    <XmlElement("Pattern")> _
    Public Pattern As PatternVB6
End Class
End Namespace
