''' <summary>
''' Stacks child views and acts as one view for them. It saves its editable children, passes
''' navigation notices down to observing children, and relays navigation requests from navigating
''' children through its own Navigate event. Command lookup defers to the active child when that
''' child is a view.
''' </summary>
Public Class Stacker
  Inherits Renvetro.GUI.SimpleStacker
  Implements IEditableView

  ''' <summary>
  ''' Children's Navigate events are forwarded through ForwardNavigate, so subscribers added to this
  ''' stacker later also reach children added earlier.
  ''' </summary>
  Private Sub MyBase_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
    If TypeOf e.Control Is INavigator Then
      AddHandler DirectCast(e.Control, INavigator).Navigate, AddressOf ForwardNavigate
    End If
  End Sub

  ''' <summary>
  ''' Unhooks a removed child so it stops raising this stacker's Navigate.
  ''' </summary>
  Private Sub MyBase_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlRemoved
    If TypeOf e.Control Is INavigator Then
      RemoveHandler DirectCast(e.Control, INavigator).Navigate, AddressOf ForwardNavigate
    End If
  End Sub

  Private Sub ForwardNavigate(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs)
    RaiseEvent Navigate(Sender, EventArgs)
  End Sub

  ''' <summary>
  ''' Saves editable children in Children order and skips all others.
  ''' </summary>
  Public Sub Save() Implements IEditableView.Save
    For Each Control As Control In Children
      If TypeOf Control Is IEditableView Then
        DirectCast(Control, IEditableView).Save()
      End If
    Next
  End Sub

  ''' <summary>
  ''' Broadcasts a navigation notice down to each observing child, the opposite direction to
  ''' ForwardNavigate.
  ''' </summary>
  Public Sub NavigationHandler(ByVal Sender As Object, ByVal EventArgs As NavigationEventArgs) Implements INavigationObserver.NavigationHandler
    For Each Control As Control In Children
      If TypeOf Control Is INavigationObserver Then
        DirectCast(Control, INavigationObserver).NavigationHandler(Sender, EventArgs)
      End If
    Next
  End Sub

  Public Event Navigate As NavigateDelegate Implements INavigator.Navigate

  Private _Commands As New CommandCollection
  ''' <summary>
  ''' While the active child is a view, the getter returns that child's commands, so a collection
  ''' assigned through the setter stays hidden until no such child is active.
  ''' </summary>
  Public Property Commands() As CommandCollection Implements IView.Commands
    Get
      If TypeOf ActiveControl Is IView Then
        Return DirectCast(ActiveControl, IView).Commands
      Else
        Return _Commands
      End If
    End Get
    Set(ByVal value As CommandCollection)
      _Commands = value
    End Set
  End Property

  ''' <summary>
  ''' Unhooks the children still present at disposal, matching the handlers added in
  ''' MyBase_ControlAdded.
  ''' </summary>
  Private Sub Stacker_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    For Each Control As Control In Children
      If TypeOf Control Is INavigator Then
        RemoveHandler DirectCast(Control, INavigator).Navigate, AddressOf ForwardNavigate
      End If
    Next
  End Sub
End Class
