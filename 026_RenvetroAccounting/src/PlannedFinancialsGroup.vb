' The planned figures, written under a Planned root element when serialized alone.
Imports System.Xml.Serialization

<XmlRoot("Planned")> _
Public Class PlannedFinancialsGroup
    Inherits FinancialsGroup

End Class
