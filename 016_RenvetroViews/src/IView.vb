' Views raise navigation requests, observe other views' requests and expose commands by ID.
Imports System
Imports System.Security.Permissions


<CLSCompliant(True)> _
Public Interface IView
  Inherits INavigator
  Inherits INavigationObserver

#Region "Commands"
  Property Commands() As Renvetro.Views.CommandCollection

#End Region

End Interface
