Public Interface IObserver
    ''' <summary>
    ''' Update takes no arguments, so an observer must fetch any new state itself.
    ''' </summary>
    Sub Update()
End Interface
