Option Strict On
Namespace Styles
''' <summary>
''' None through Thick take 0 to 3, so a heavier weight compares greater.
''' </summary>
<CLSCompliant(True)> _
Public Enum LineWeight
    None
    Thin
    Medium
    Thick
End Enum

End Namespace

Namespace Styles

<CLSCompliant(True)> _
Public Enum LineSpacing
    SingleSpacing
    OnePointFiveSpacing
    DoubleSpacing
    ''' <summary>
    ''' The same spacings under the names the topic settings and the text editor use; left out
    ''' of XML.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> [Single] = SingleSpacing
    <System.Xml.Serialization.XmlIgnore()> ThreeHalve = OnePointFiveSpacing
    <System.Xml.Serialization.XmlIgnore()> [Double] = DoubleSpacing
End Enum

<CLSCompliant(True)> _
Public Enum LineStyle
    None
    DashDotDot
    DashDot
    Dot
    Dash
    SlantDashDot
    Continuous
    [Double]
End Enum
End Namespace
