''' <summary>
''' Navigator of a wizard nested in a page of another wizard. Its buttons are the parent's: where
''' the inner wizard is not at its first or last step, the parent is told it can still go back or
''' on. Nothing raises OnBack or OnNext here, since the parent's buttons reach the inner wizard
''' through the page's GoBack and GoNext.
''' </summary>
Public Class SubWizardNavigator
    Implements IWizardNavigator

    Public Event OnBack(ByVal sender As Object, ByVal e As EventArgs) Implements IWizardNavigator.OnBack
    Public Event OnNext(ByVal sender As Object, ByVal e As EventArgs) Implements IWizardNavigator.OnNext

    Public ParentNavigator As IWizardNavigator

    Public WriteOnly Property AtStart() As Boolean Implements IWizardNavigator.AtStart
        Set(ByVal value As Boolean)
            If ParentNavigator IsNot Nothing Then ParentNavigator.CanGoBack = Not value
        End Set
    End Property

    Public WriteOnly Property AtEnd() As Boolean Implements IWizardNavigator.AtEnd
        Set(ByVal value As Boolean)
            If ParentNavigator IsNot Nothing Then ParentNavigator.CanGoNext = Not value
        End Set
    End Property

    Public WriteOnly Property CanGoBack() As Boolean Implements IWizardNavigator.CanGoBack
        Set(ByVal value As Boolean)
            If ParentNavigator IsNot Nothing Then ParentNavigator.CanGoBack = value
        End Set
    End Property

    Public WriteOnly Property CanGoNext() As Boolean Implements IWizardNavigator.CanGoNext
        Set(ByVal value As Boolean)
            If ParentNavigator IsNot Nothing Then ParentNavigator.CanGoNext = value
        End Set
    End Property

End Class
