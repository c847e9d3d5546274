' Adds handlers for selection refresh, item clicks and closing combo box drop-downs to the
' inherited navigation members.
Imports Renvetro.Views
Namespace Windows
Public Interface IToolStripController
    Inherits INavigator, INavigationObserver
    Sub NotifySelectionChange(ByVal sender As Object)
    Sub NotifyButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Sub NotifyDropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs)
End Interface
End Namespace
