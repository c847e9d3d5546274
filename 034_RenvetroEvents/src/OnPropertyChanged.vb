' Forwards PropertyChanged events from Source to Action, filtered by property name; an empty name
' passes every change.
Imports System.ComponentModel

Public Class OnPropertyChanged
    ''' <summary>
    ''' Because of WithEvents, assigning a new source detaches the old one.
    ''' </summary>
    Public WithEvents Source As INotifyPropertyChanged
    Public [Property] As String
    Public Action As IEventHandler(Of PropertyChangedEventArgs)
    Private Sub Source_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles Source.PropertyChanged

        If String.IsNullOrEmpty([Property]) OrElse e.PropertyName = [Property] Then

            Action.HandleEvent(sender, e)

        End If
    End Sub
End Class
