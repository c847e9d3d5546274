''' <summary>
''' Services are stored against a key and this is returned on GetService(Key)
''' </summary>
Public Interface IServiceLocator
  ''' <summary>
  ''' Nothing means not found, so ServiceLocators moves on to its next locator.
  ''' </summary>
  Function GetService(ByVal Key As Object) As Object
End Interface
