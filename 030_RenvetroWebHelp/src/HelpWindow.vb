' Relays the embedded browser's Navigating event outward as this form's own event, passing the
' form as sender.
Imports System.Windows.Forms
Public Class HelpWindow
  Event Navigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs)
  Private Sub WebBrowser1_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles WebBrowser1.Navigating
    RaiseEvent Navigating(Me, e)
  End Sub
End Class
