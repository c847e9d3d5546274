' Application-level exception type for validation failures, with no added members.
Imports System

Public Class ValidationException
  Inherits ApplicationException

End Class
