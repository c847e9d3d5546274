''' <summary>
''' Back and next controls whose state flags are write-only, with OnBack and OnNext reporting
''' requests.
''' </summary>
Public Interface IWizardNavigator
    WriteOnly Property CanGoBack As Boolean
    Event OnBack(sender As Object, e As EventArgs)
    WriteOnly Property CanGoNext As Boolean
    Event OnNext(sender As Object, e As EventArgs)
    WriteOnly Property AtStart As Boolean
    WriteOnly Property AtEnd As Boolean
End Interface
