
Namespace My.Resources

    ''' <summary>
    ''' The footer option names and caption, looked up by HeadersFootersControl.
    ''' </summary>
    Friend Class FooterResources

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Renvetro.Data.Sections.Windows.Forms.FooterResources", GetType(FooterResources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property Options() As String
            Get
                Return ResourceManager.GetString("Options")
            End Get
        End Property
    End Class
End Namespace
