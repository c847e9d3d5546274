' Contract for a view that joins a model, a text editor and a chart display, plus flags for
' unsaved changes and chart visibility.
Imports System
Imports System.Web
Public Interface ITreeChartView
    Property Model() As TreeChartModel
    ReadOnly Property TextEditor() As ITreeChartTextEditor
    ReadOnly Property DisplayTreeChart() As IDisplayTreechart
    Property IsDirty() As Boolean
    Property ChartVisible() As Boolean
End Interface
