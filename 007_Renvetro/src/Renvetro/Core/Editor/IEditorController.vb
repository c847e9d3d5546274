' Declares the contract an editor controller meets. It holds the data item, its editor view and
' command set, and saves on request or through event handlers. It raises events for progress,
' selection changes, start-node lookup and visitor navigation, and inherits observer and navigator
' members.
Namespace Renvetro.Core.Editor
<CLSCompliant(False)> _
Public Interface IEditorController
    Inherits Renvetro.Editor.IObserver, Renvetro.Views.INavigator


    Property Item() As Data.IDataItem
    Property EditorView() As Renvetro.Editor.IEditorView
    Property Commands() As Renvetro.Views.CommandCollection

    Sub Save()

    Sub NotifySave(ByVal sender As Object, ByVal e As System.EventArgs)

    Sub NotifyRefresh(ByVal sender As Object, ByVal e As System.EventArgs)

    Event GetStartNode(ByVal sender As Object, ByVal e As Data.GetStartNodeEventArgs)
    Event ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
    <CLSCompliant(False)> _
    Event SelectionChange(ByVal sender As Object)
    Event VisitorNavigate(ByVal sender As Object, ByVal e As Data.VisitorNavigateEventArgs)

End Interface
End Namespace
