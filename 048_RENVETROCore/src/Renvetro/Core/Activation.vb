Namespace Renvetro.Core.Activation

    ''' <summary>
    ''' Checks activation and asks for it; True when the program may go on.
    ''' </summary>
    Public Interface IActivator
        Function Go(ByVal Parent As Object) As Boolean
    End Interface

End Namespace
