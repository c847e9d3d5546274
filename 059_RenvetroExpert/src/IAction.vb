''' <summary>
''' Contract for an executable step: Go returns a result, CallService requests services.
''' </summary>
Public Interface IAction
    Event CallService As ActionServiceHandler
    Function Go() As Object
End Interface
