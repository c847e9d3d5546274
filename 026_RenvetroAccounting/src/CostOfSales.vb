' An entry type for cost of sales, using CostOfSales as its XML root name.
Imports System.Xml.Serialization

<XmlRoot("CostOfSales")> _
Public Class CostOfSales

    Inherits EntryBase

End Class
