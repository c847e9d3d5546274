' An entry type for sales, using Sales as its XML root name.
Imports System.Xml.Serialization

<XmlRoot("Sales")> _
Public Class Sales

    Inherits EntryBase

End Class
