' Default table styles for publishing, numbered from 1, so 0 matches no member.
Imports System.Xml.Serialization

Namespace Sections

    <CLSCompliant(True)> _
    Public Enum PublishTableDefaultStyle
        Classic1 = 1
        Colorful2 = 2
        Columns5 = 3
        Simple1 = 4
        List6 = 5
        Normal = 6
    End Enum
End Namespace
