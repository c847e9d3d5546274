' The actual figures, written under an Actual root element when serialized alone.
Imports System.Xml.Serialization

<XmlRoot("Actual")> _
Public Class ActualFinancialsGroup

    Inherits FinancialsGroup

End Class
