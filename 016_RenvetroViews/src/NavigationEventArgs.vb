' Describes a navigation target by key, optional view and title; Cancel starts false, and an
' observer that sets it stops the navigation.
Imports System
Imports System.ComponentModel

<DefaultProperty("View")> _
<CLSCompliant(True)> _
Public Class NavigationEventArgs
  Inherits CancelEventArgs

  Public Key As String
  Public View As Object
  Public Title As String

  Public Sub New()
    MyBase.New(False)
  End Sub

  Public Sub New(ByVal Key As String)
    MyBase.New(False)
    Me.Key = Key
  End Sub

  ''' <summary>
  ''' The constructors chain, so every one starts with Cancel false.
  ''' </summary>
  Public Sub New(ByVal Key As String, ByVal View As Object)
    Me.New(Key)
    Me.View = View
  End Sub

  Public Sub New(ByVal Key As String, ByVal View As Object, ByVal Title As String)
    Me.New(Key, View)
    Me.Title = Title
  End Sub

End Class
