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
End Enum

End Namespace
