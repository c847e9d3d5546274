' Lets an object request navigation by raising Navigate with NavigationEventArgs for a controller.
Imports System
Imports System.Security.Permissions


<CLSCompliant(True)> _
Public Delegate Sub NavigateDelegate(ByVal Sender As Object, ByVal EventArgs As Renvetro.Views.NavigationEventArgs)

<CLSCompliant(True)> _
  Public Interface INavigator
  Event Navigate As NavigateDelegate
End Interface
