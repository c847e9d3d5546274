Imports System.Xml.Serialization

''' <summary>
''' The table of contents section (the TOCSections group). It is published with the section
''' settings of SectionItem; its HeadingsFont styles the contents entries.
''' </summary>
<XmlRoot("TOCSectionItem")> _
Public Class TOCSectionItem
    Inherits Renvetro.Data.Sections.SectionItem

End Class
