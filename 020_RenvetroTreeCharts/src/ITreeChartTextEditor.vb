' Contract for an editor bound to one selected node, with dirty tracking, Save and a save event.
Imports System
Imports System.Web
Public Interface ITreeChartTextEditor
    Event SaveSelectedItem(ByVal sender As Object)
    Property SelectedItem() As TreeChartNode
    Property IsDirty() As Boolean
    Sub Save()
End Interface
