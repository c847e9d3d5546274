' Application-level exception type for navigation failures, with no added members.
Imports System

Public Class NavigationException
  Inherits ApplicationException

End Class
