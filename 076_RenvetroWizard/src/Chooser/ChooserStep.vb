Namespace Chooser

    ''' <summary>
    ''' The first step of a WizardChooser. Its View is normally an IChooser listing IWizardChoice
    ''' items, and the steps of the chosen one follow this step. A step with no chooser view keeps
    ''' the Choice given to it. The chooser's Advance (a double-click) moves on as Next does.
    ''' </summary>
    Public Class ChooserStep
        Inherits WizardStep
        Implements IWizardNavigator

        Public Event OnBack(ByVal sender As Object, ByVal e As EventArgs) Implements IWizardNavigator.OnBack
        Public Event OnNext(ByVal sender As Object, ByVal e As EventArgs) Implements IWizardNavigator.OnNext

        Private WithEvents ChooserView As Collections.IChooser
        Private _Choice As Collections.ISimpleItem

        Public Overrides Property View() As Object
            Get
                Return MyBase.View
            End Get
            Set(ByVal value As Object)
                MyBase.View = value
                ChooserView = TryCast(value, Collections.IChooser)
            End Set
        End Property

        Public Property Choice() As Collections.ISimpleItem
            Get
                If ChooserView IsNot Nothing Then Return ChooserView.SelectedChoice
                Return _Choice
            End Get
            Set(ByVal value As Collections.ISimpleItem)
                _Choice = value
                If ChooserView IsNot Nothing Then ChooserView.SelectedChoice = value
            End Set
        End Property

        ''' <summary>
        ''' The wizard cannot go on until something is chosen.
        ''' </summary>
        Public Overrides Sub Validate()
            If Choice Is Nothing Then Throw New ValidateException
            MyBase.Validate()
        End Sub

        Private Sub ChooserView_Advance(ByVal sender As Object, ByVal e As EventArgs) Handles ChooserView.Advance
            RaiseEvent OnNext(Me, EventArgs.Empty)
        End Sub

        ' Back and Next are the wizard's own; this step only asks for Next.
        Public WriteOnly Property AtStart() As Boolean Implements IWizardNavigator.AtStart
            Set(ByVal value As Boolean)
            End Set
        End Property
        Public WriteOnly Property AtEnd() As Boolean Implements IWizardNavigator.AtEnd
            Set(ByVal value As Boolean)
            End Set
        End Property
        Public WriteOnly Property CanGoBack() As Boolean Implements IWizardNavigator.CanGoBack
            Set(ByVal value As Boolean)
            End Set
        End Property
        Public WriteOnly Property CanGoNext() As Boolean Implements IWizardNavigator.CanGoNext
            Set(ByVal value As Boolean)
            End Set
        End Property

    End Class

End Namespace
