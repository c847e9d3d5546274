' Contract for a dashboard component: it is initialised with an IDocument, exposes a title and
' description, and raises a navigation event.
Imports Renvetro.Core.Windows.Desktop
Imports Renvetro.Document
Public Interface IDashboardComponent
    Sub Init(ByVal Document As IDocument)
    ReadOnly Property Title As String
    ReadOnly Property Description As String
    Event NavigateInDashboard(ByVal sender As Object, ByVal e As NavigateInDashboardEventArgs)
End Interface
