' Chart content node, serialized under the XML root PublishChartNode, with all members inherited.
Imports System.Xml.Serialization
Imports Renvetro.Data
Imports Renvetro.Data.Plans.ChartTypes

<XmlRoot("PublishChartNode")> Public Class PublishChartNode : Inherits PublishImageNode

End Class
