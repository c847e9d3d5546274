' Declares the tab-navigator contract the controller drives and the event argument that carries a
' tab's key.
Imports Renvetro.Views.AlternateViews

Public Interface ITabbedNavigator

    Event SelectedTabChanged(ByVal sender As Object, ByVal e As TabChangedEventArgs)

    Property Visible() As Boolean

    Sub SelectTab(ByVal Key As String)

    Sub CreateTab(ByVal View As IAlternateView)

    Sub ClearTabs()
End Interface

Public Class TabChangedEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' The chosen tab's name, which the navigators set from the view's ID.
    ''' </summary>
    Public Key As String

    Public Sub New(ByVal Key As String)
        Me.Key = Key
    End Sub
End Class
