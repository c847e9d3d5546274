Namespace Renvetro.Core.AppResources

    ''' <summary>
    ''' Shows the product's resources, at ResourceId when one is given.
    ''' </summary>
    Public Interface IAppResources
        Sub Go(ByVal Parent As Object, Optional ByVal ResourceId As String = Nothing)
    End Interface

End Namespace
