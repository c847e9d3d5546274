''' <summary>
''' Used in a hierarchy of service locators in which sub-locators need to be able to request services from parent
''' locators. Normal service locators will call GetService(Key) in turn to each sub locator. However if it is a dependency
''' service locator then it will call this overload and the dependency service locator is responsible for ensuring that 
''' it calls GetService(Key,ServiceLocator) on itself (if it is a dependency service locator) or GetService(Key) on itself
''' (if it is a normal locator).
''' </summary>
Public Interface IDependencyServiceLocator
  Inherits IServiceLocator
  ''' <summary>
  ''' Implementations hand the ServiceLocator argument on unchanged to nested dependency locators,
  ''' so every level sees the locator the lookup started from.
  ''' </summary>
  Shadows Function GetService(ByVal Key As Object, ByVal ServiceLocator As IServiceLocator) As Object
End Interface
