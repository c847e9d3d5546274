Namespace Renvetro.Core.Registration

    ''' <summary>
    ''' Lets the user register the product.
    ''' </summary>
    Public Interface IRegistration
        Sub Go(ByVal Parent As Object)
    End Interface

End Namespace
