Imports System.Xml.Serialization

''' <summary>
''' An organization chart of the plan (the OrganizationalCharts group).
''' </summary>
<XmlRoot("OrgChartItem")> _
Public Class OrgChartItem
    Inherits TreeChartItem

End Class
