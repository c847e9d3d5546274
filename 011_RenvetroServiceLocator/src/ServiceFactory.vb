''' <summary>
''' Holds functionality for locating a service instance according to its interface.
''' This servicelocator uses the sequence of applying the key to the dictionary (of
''' service factories).
''' </summary>
<System.ComponentModel.DefaultProperty("Typename")> _
Public Class ServiceFactory
  Implements IServiceLocator

  Private _Typename As String
  Public Type As System.Type
  Public Singleton As Boolean = True
  Private _Instance As Object

  Public Sub New()
  End Sub

  Public Sub New(ByVal Singleton As Boolean)
    Me.Singleton = Singleton
  End Sub

  Public Sub New(ByVal Typename As String)
    _Typename = Typename
  End Sub

  Public Sub New(ByVal Typename As String, ByVal Singleton As Boolean)
    _Typename = Typename
    Me.Singleton = Singleton
  End Sub

  Public Property Typename() As String
    Get
      Return _Typename
    End Get
    Set(ByVal Value As String)
      _Typename = Value
      ' Clearing the cached Type makes the next lookup resolve the new name.
      Type = Nothing
      _Instance = Nothing
    End Set
  End Property

  Public Function GetService(ByVal Key As Object) As Object Implements IServiceLocator.GetService
    ' Singleton resolves the type once and caches it; GetType throws if the name cannot be
    ' resolved. The Key is ignored.
    If Type Is Nothing AndAlso Singleton Then Type = System.Type.GetType(_Typename, True)
    ' Singleton creates one instance and reuses it; otherwise each call creates a new instance.
    If Not Singleton Then
      If Not Type Is Nothing Then Return System.Activator.CreateInstance(Type) Else Return System.Activator.CreateInstance(System.Type.GetType(_Typename, True))
    End If
    If _Instance Is Nothing Then _Instance = System.Activator.CreateInstance(Type)
    Return _Instance
  End Function

End Class
