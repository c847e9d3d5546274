' Lets a view react to, or cancel, a navigation request.
Imports System
Imports System.Security.Permissions


<CLSCompliant(True)> _
Public Interface INavigationObserver
  Sub NavigationHandler(ByVal Sender As Object, ByVal EventArgs As Renvetro.Views.NavigationEventArgs)
End Interface
