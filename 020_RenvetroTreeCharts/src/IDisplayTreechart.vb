' Contract for a component that is given a TreeChartModel and told to refresh.
Imports System.Web
Public Interface IDisplayTreechart
    Property Model() As TreeChartModel
    Sub Refresh()
End Interface
