''' <summary>
''' Holds a list of service locators, all are searched for a particular key. The first service located is returned.
''' </summary>
Public Class ServiceLocators
  Inherits System.Collections.Generic.List(Of Renvetro.ServiceLocator.IServiceLocator)
  Implements Renvetro.ServiceLocator.IDependencyServiceLocator, Renvetro.ServiceLocator.IServiceLocator

  Public Overloads Function GetService(ByVal Key As Object) As Object Implements Renvetro.ServiceLocator.IServiceLocator.GetService
    Return GetService(Key, Me)
  End Function

  Public Overloads Function GetService(ByVal Key As Object, ByVal ServiceLocator As Renvetro.ServiceLocator.IServiceLocator) As Object Implements IDependencyServiceLocator.GetService
    ' List order is priority, so earlier locators win.
    For Each SL As IServiceLocator In Me
      Dim ServiceLocated As Object
      If TypeOf (SL) Is IDependencyServiceLocator Then
        ' Passes the caller's top-level locator on, not this list.
        ServiceLocated = DirectCast(SL, IDependencyServiceLocator).GetService(Key, ServiceLocator)
      Else
        ServiceLocated = SL.GetService(Key)
      End If
      ' Only a non-Nothing result stops the search; a stored Nothing looks the same as a missing
      ' key.
      If Not ServiceLocated Is Nothing Then Return ServiceLocated
    Next
    Return Nothing
  End Function

End Class
