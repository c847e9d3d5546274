Imports System.Xml.Serialization

''' <summary>
''' A text topic of the plan outline (the Topics group). Legacy plan strings are converted to it.
''' </summary>
<XmlRoot("TopicItem")> _
Public Class TopicItem
    Inherits TextItem

End Class
