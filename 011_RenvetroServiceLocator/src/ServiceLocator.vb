''' <summary>
''' Holds a collection of services of any object type indexed by a key which can be
''' of any type as well (usually a string). Used classically for searching for service
''' classes/instances by their interface name.
''' 
''' This servicelocator uses the sequence of applying the key to parent locators, but then
''' it uses the first service it finds. Therefore the collection of parent ServiceLocator objects
''' will prioritise services found in locators nearer to the start of the list.
''' </summary>
Public Class ServiceLocator
  Inherits System.Collections.Specialized.HybridDictionary
  Implements IDependencyServiceLocator, IServiceLocator

  ''' <summary>
  ''' Called if the Key exists in this ServiceLocator
  ''' </summary>
  ''' <param name="Key">The Key to found in this ServiceLocator.Items dictionary.</param>
  Public Overloads Function GetService(ByVal Key As Object) As Object Implements IServiceLocator.GetService
    ' Starts the lookup with this locator as the top level passed down to nested dependency
    ' locators.
    Return GetService(Key, Me)
  End Function

  ''' <summary>
  ''' Can be called via a dependency injection context in which the dependency is already coming from a lower
  ''' service locator and the ServiceLocator parameter is the higher level.
  ''' </summary>
  ''' <param name="Key">The Key to found in this ServiceLocator.Items dictionary.</param>
  ''' <param name="ServiceLocator">The original highest level ServiceLocator for the services collection.</param>
  Public Overloads Function GetService(ByVal Key As Object, ByVal ServiceLocator As Renvetro.ServiceLocator.IServiceLocator) As Object Implements IDependencyServiceLocator.GetService
    ' A missing key gives Nothing, which is returned as not found.
    Dim Item As Object = Me.Item(Key)
    ' Entries that are locators are asked again with the same Key until a non-locator value, or
    ' Nothing, comes back.
    While TypeOf (Item) Is IServiceLocator
      If TypeOf (Item) Is IDependencyServiceLocator Then
        ' Passes the caller's top-level locator down instead of Me.
        Item = DirectCast(Item, IDependencyServiceLocator).GetService(Key, ServiceLocator)
      Else
        Item = DirectCast(Item, IServiceLocator).GetService(Key)
      End If
    End While
    Return Item
  End Function

End Class
