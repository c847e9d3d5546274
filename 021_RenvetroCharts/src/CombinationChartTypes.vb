' Holds the chart types of a combination chart, serialized as repeated type elements.
Imports System.Xml.Serialization

Public Class CombinationChartTypes
<XmlElement("type")> _
Public Items As New Collections.ObjectModel.Collection(Of ChartTypeEnum)
End Class
