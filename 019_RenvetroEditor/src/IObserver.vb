' Contract for receiving general updates, navigation events and property change notifications.
Imports Renvetro.Views

Public Interface IObserver
    Sub Update()
    Sub OnNavigate(ByVal sender As Object, ByVal e As NavigationEventArgs)
    Sub OnPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
End Interface
