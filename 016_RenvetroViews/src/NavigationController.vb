Imports System
Imports System.ComponentModel
Imports System.Collections.Generic

''' <summary>
''' Holds the registered views and runs navigation between them. CurrentId and CurrentTitle keep the
''' last navigation that no view canceled.
''' </summary>
Public Class NavigationController
  Implements ICollection(Of IView)
  Public Event Navigated(ByVal sender As Object, ByVal e As Renvetro.Views.NavigationEventArgs)
  Public CurrentId As String
  Public CurrentTitle As String
  Private Items As List(Of IView)

  Public Sub New()
    Items = New List(Of IView)
  End Sub
  Public Sub OnNavigate(ByVal NavigationInfo As Renvetro.Views.NavigationEventArgs)
    ' The controller is the sender here, so no view is skipped.
    Navigate(Me, NavigationInfo)
  End Sub

  Private Sub Navigate(ByVal sender As Object, ByVal EventArgs As Renvetro.Views.NavigationEventArgs)

    ' Navigating to the current key does nothing. VB treats Nothing and "" as equal, so before any
    ' navigation a Nothing or "" key is ignored too.
    If CurrentId = EventArgs.Key Then
      Exit Sub
    End If

    'inform all downstream views about the navigation request
    ' - Should only care about the cancel event of the most derived one,
    'and we will have to iterate through all, because we want everybody
    'to have an opportunity to tidy up (save what they want to save)

    For Each View As IView In Items
      ' The requesting view is not asked about its own request.
      If View IsNot sender Then
        ' Handlers must not add or remove views here, or the List enumerator throws.
        View.NavigationHandler(sender, EventArgs)
        ' The first cancel ends everything. Later views are not told, Navigated is not raised, and
        ' CurrentId stays unchanged.
        If EventArgs.Cancel Then
          Exit Sub
        End If
      End If
    Next
    ' Navigated fires before CurrentId is updated, so handlers still see the previous key.
    RaiseEvent Navigated(Me, EventArgs)

    'if all subscribers returned without canceling the navigation event,
    'update our current state.
    CurrentId = EventArgs.Key
    CurrentTitle = EventArgs.Title

  End Sub

#Region "IList Methods"

#Region "Routed Methods"

  Public Sub Add(ByVal item As Renvetro.Views.IView) _
  Implements System.Collections.Generic.ICollection(Of Renvetro.Views.IView).Add
    ' Adding the same view twice attaches it twice, so its handler then runs twice.
    AddHandler item.Navigate, AddressOf Navigate
    Items.Add(item)
  End Sub

  Public Sub Clear() _
  Implements System.Collections.Generic.ICollection(Of Renvetro.Views.IView).Clear
    ' Every view is detached before the list is cleared, so cleared views can no longer start
    ' navigation.
    For Each view As IView In Items
      RemoveHandler view.Navigate, AddressOf Navigate
    Next
    Items.Clear()
  End Sub

  Public Function Contains(ByVal item As Renvetro.Views.IView) _
      As Boolean Implements System.Collections.Generic.ICollection(Of Renvetro.Views.IView).Contains
    Return Items.Contains(item)
  End Function

  Public Sub CopyTo(ByVal array() As Renvetro.Views.IView, ByVal arrayIndex As Integer) _
      Implements System.Collections.Generic.ICollection(Of Renvetro.Views.IView).CopyTo
    Items.CopyTo(array, arrayIndex)
  End Sub

  Public ReadOnly Property Count() As Integer _
      Implements System.Collections.Generic.ICollection(Of Renvetro.Views.IView).Count
    Get
      Return Items.Count
    End Get
  End Property

  Public ReadOnly Property IsReadOnly() As Boolean _
      Implements System.Collections.Generic.ICollection(Of Renvetro.Views.IView).IsReadOnly
    Get
      Return False
    End Get
  End Property

  Public Function Remove(ByVal item As Renvetro.Views.IView) As Boolean _
      Implements System.Collections.Generic.ICollection(Of Renvetro.Views.IView).Remove
    ' The handler is detached even when the view was not in the list.
    RemoveHandler item.Navigate, AddressOf Navigate
    Return Items.Remove(item)
  End Function

  Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of Renvetro.Views.IView) _
      Implements System.Collections.Generic.IEnumerable(Of Renvetro.Views.IView).GetEnumerator
    Return Items.GetEnumerator()
  End Function

  'Must name these differently from each other, to avoid ambiguity.
  'Can't use one and let the other default, because they are NOT REALLY THE SAME.
  Public Function GetEnumerator1() As System.Collections.IEnumerator _
      Implements System.Collections.IEnumerable.GetEnumerator
    Return Items.GetEnumerator()
  End Function
#End Region


#End Region

End Class
