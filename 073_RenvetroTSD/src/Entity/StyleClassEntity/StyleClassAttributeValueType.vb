Namespace Entity.StyleClassEntity
Public Enum StyleClassAttributeValueType
    ''' <summary>
    ''' NotSet is 0, the value of an unassigned field. Members have no explicit values, so
    ''' reordering or inserting a member changes the numbers of those after it.
    ''' </summary>
    NotSet

    ''' <summary>
    ''' <P Class="MsoNormal" style="TEXT-ALIGN: justify; MARGIN: 0in 0in 0pt"><FONT style="FONT-FAMILY:
    ''' 'Times New Roman'; FONT-SIZE: 12pt; mso-fareast-font-family: 'Times New Roman'"> </FONT></P>
    ''' <P Class="MsoNormal" style="TEXT-ALIGN: justify; MARGIN: 0in 0in 0pt"></P>
    ''' </summary>
    FontFamily

    Size

    ''' <summary>
    ''' <P style="FONT-SIZE: 15pt">
    ''' </summary>
    StyleCode

    ''' <summary>
    ''' <FONT-FAMILY: Root; COLOR: #000000; WORD-SPACING: normal; TEXT-TRANSFORM: none; FONT-STYLE: normal; mso-border-alt: none windowtext 0in; FONT-WEIGHT: normal; FONT-VARIANT: normal; TEXT-INDENT: 0px; mso-border-alt: none windowtext 0in; mso-border-alt: none windowtext 0in; mso-element: frame; mso-element-frame-hspace: 9pt; mso-element-wrap: around; mso-element-anchor-vertical: paragraph; mso-element-anchor-horizontal: margin; mso-element-top: -0.25in; mso-height-rule: exactly; mso-element-frame-height: 28.5pt; LETTER-SPACING: normal; TEXT-ALIGN: left; mso-line-height-rule: exactly; mso-yfti-dtable: frame; mso-yfti-tbllook: 480; mso-padding-alt: 0in 5.4pt 0in 5.4pt; mso-yfti-firstrow: yes; mso-yfti-lastfirstrow: yes; mso-yfti-firstcol: yes; mso-yfti-lastcol: yes">
    ''' </summary>
    [Variant]

    ''' <summary>
    ''' <FONT-FAMILY: Root; FONT-SIZE: 10pt; COLOR: #000000; mso-ansi-language: EN-US; FONT-WEIGHT: bold; mso-bidi-font-weight: normal; mso-fareast-language: EN-CA">
    ''' </summary>
    Weight

    ''' <summary>
    ''' <Color = "White">
    ''' </summary>
    Color

    ''' <summary>
    ''' align= "left"
    ''' </summary>
    Alignment

    ''' <summary>
    ''' <TEXT-DECORATION: none; LETTER-SPACING: -0.3pt; mso-text-raise: -3.0pt; TEXT-ALIGN: justify>
    ''' </summary>
    Decoration

    ''' <summary>
    ''' text-transform: uppercase;
    ''' </summary>
    TextTransform
End Enum
End Namespace
