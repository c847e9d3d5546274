Imports System.ComponentModel
Imports Renvetro.Views

''' <summary>
''' Implementers must also satisfy IObserver and IEditableView.
''' </summary>
Public Interface IEditorView
    Inherits IObserver, IEditableView
    ''' <summary>
    ''' Passes only the sender, so handlers must read any state from the view itself.
    ''' </summary>
    Event AfterEditorInitialized(ByVal sender As Object)
    Event IsDirtyChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Event NotifySave(ByVal sender As Object, ByVal e As System.EventArgs)
    Event NotifyRefresh(ByVal sender As Object, ByVal e As System.EventArgs)
    Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
    Event SelectionChange(ByVal sender As Object)
    ''' <summary>
    ''' Nothing here makes setting this raise IsDirtyChanged; implementations must do that.
    ''' </summary>
    Property IsDirty() As Boolean
End Interface
