''' <summary>
''' Commands keyed by their ID. Each member's AfterExecute is re-raised as this collection's
''' AfterExecute, wrapped in a CommandEventArgs.
''' </summary>
<CLSCompliant(True)> _
Public Class CommandCollection
  Inherits System.Collections.ObjectModel.KeyedCollection(Of String, ICommand)

#Region "Events"

  Public Event AfterExecute(ByVal sender As Object, ByVal e As CommandEventArgs)

#End Region

#Region "Protected Methods"

  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ICommand)
    ' The base insert runs first, so a duplicate ID throws before any handler is attached.
    MyBase.InsertItem(index, item)
    ' Removing the handler first means it is never attached twice.
    RemoveHandler item.AfterExecute, AddressOf NotifyAfterExecute
    AddHandler item.AfterExecute, AddressOf NotifyAfterExecute
  End Sub

  Protected Overrides Sub RemoveItem(ByVal index As Integer)
    ' Detach while Item(index) still refers to the command being removed.
    RemoveHandler Me.Item(index).AfterExecute, AddressOf NotifyAfterExecute
    MyBase.RemoveItem(index)
  End Sub

  Protected Overrides Sub ClearItems()
    ' Detach from every command before the list is emptied.
    For Each command As ICommand In Me.Items
      RemoveHandler command.AfterExecute, AddressOf NotifyAfterExecute
    Next
    MyBase.ClearItems()
  End Sub

  Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As ICommand)
    Dim oldItem As ICommand = Me.Items(index)
    ' The base replace runs first, so a duplicate ID throws before any handler is changed.
    MyBase.SetItem(index, item)
    RemoveHandler oldItem.AfterExecute, AddressOf NotifyAfterExecute
    RemoveHandler item.AfterExecute, AddressOf NotifyAfterExecute
    AddHandler item.AfterExecute, AddressOf NotifyAfterExecute
  End Sub

  Protected Overrides Function GetKeyForItem(ByVal item As ICommand) As String
    Return item.ID
  End Function

#End Region

  Private Sub NotifyAfterExecute(ByVal sender As Object)
    ' The sender must be an ICommand or DirectCast throws.
    Dim args As New CommandEventArgs(DirectCast(sender, ICommand))
    RaiseEvent AfterExecute(Me, args)
  End Sub

  ' Lookup an element in the list by its string identifier.
  ' Changed from default behavior to return a NullCommand object
  ' when not found instead of throwing an exception
  ' This allows code like:
  '     views.Commands("CanDoThis").Enabled = False
  ' to work even if the command collection does not contain
  ' an implementation for CanDoThis
  Default Public Overloads ReadOnly Property Item(ByVal key As String) As ICommand
    Get

      Dim result As ICommand = Nothing

      ' Any exception here is swallowed and treated as not found. For example, Contains throws on
      ' a Nothing key.
      Try
        ' NOTE: Contains will not throw an exception if the key is not present.
        If Me.Contains(key) Then
          result = MyBase.Item(key)
        End If
      Catch ex As Exception
      End Try

      If result Is Nothing Then
        ' A new NullCommand is made on each call and never stored in the collection.
        Return New NullCommand(key)
      Else
        Return result
      End If

    End Get
  End Property

End Class
