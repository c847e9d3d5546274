Option Strict On
Imports System.Xml.Serialization

Namespace Styles
<CLSCompliant(True)> _
Public Enum ParagraphSpacing
    ''' <summary>
    ''' spacing0pt is 0. Every other value equals its point size, so casting gives points, for
    ''' example spacing12pt gives 12.
    ''' </summary>
    spacing0pt
    spacing6pt = 6
    spacing12pt = 12
    spacing18pt = 18
    spacing24pt = 24
    spacing30pt = 30
    spacing36pt = 36
    spacing42pt = 42
    ''' <summary>
    ''' The same sizes under the names the topic settings and the text editor use. They are
    ''' left out of XML, which keeps the names above.
    ''' </summary>
    <XmlIgnore()> Zero = 0
    <XmlIgnore()> Six = 6
    <XmlIgnore()> Twelve = 12
    <XmlIgnore()> Eighteen = 18
    <XmlIgnore()> Twentyfour = 24
    <XmlIgnore()> Thirty = 30
    <XmlIgnore()> Thirtysix = 36
    <XmlIgnore()> Fourtytwo = 42
    <XmlIgnore()> Small = 6
    <XmlIgnore()> Medium = 12
End Enum

End Namespace
