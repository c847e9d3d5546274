''' <summary>
''' The Back, Next and Close buttons along the bottom of a wizard. Back is off at the first step
''' unless the page itself can go back; Next reads Finish at the last step unless the page itself
''' can still go on.
''' </summary>
Public Class WizardNavigator
    Inherits UserControl
    Implements IWizardNavigator

    Public Event OnBack(ByVal sender As Object, ByVal e As EventArgs) Implements IWizardNavigator.OnBack
    Public Event OnNext(ByVal sender As Object, ByVal e As EventArgs) Implements IWizardNavigator.OnNext
    Public Event OnClose(ByVal sender As Object, ByVal e As EventArgs)

    Private WithEvents ButtonBack As New Button
    Private WithEvents ButtonNext As New Button
    Private WithEvents ButtonClose As New Button
    Private _AtStart As Boolean = True
    Private _AtEnd As Boolean
    Private _CanGoBack As Boolean
    Private _CanGoNext As Boolean
    Private _AllowClose As Boolean = True
    Private _Cancel As Boolean

    Public Sub New()
        Dim Buttons As New FlowLayoutPanel
        Buttons.Dock = DockStyle.Fill
        Buttons.FlowDirection = FlowDirection.RightToLeft
        Buttons.Margin = New Padding(0)
        ' Right to left: Close at the right edge, then Next, then Back.
        For Each Button As Button In New Button() {ButtonClose, ButtonNext, ButtonBack}
            Button.Size = New Size(75, 23)
            Buttons.Controls.Add(Button)
        Next
        ButtonBack.Text = "< Back"
        Controls.Add(Buttons)
        UpdateButtons()
    End Sub

    Public Property AllowClose() As Boolean
        Get
            Return _AllowClose
        End Get
        Set(ByVal value As Boolean)
            _AllowClose = value
            UpdateButtons()
        End Set
    End Property

    ''' <summary>
    ''' The close button reads Cancel instead of Close.
    ''' </summary>
    Public Property Cancel() As Boolean
        Get
            Return _Cancel
        End Get
        Set(ByVal value As Boolean)
            _Cancel = value
            UpdateButtons()
        End Set
    End Property

    ''' <summary>
    ''' Set by the controller on each new step; what the previous page said it could do is
    ''' forgotten.
    ''' </summary>
    Public WriteOnly Property AtStart() As Boolean Implements IWizardNavigator.AtStart
        Set(ByVal value As Boolean)
            _AtStart = value
            _CanGoBack = False
            UpdateButtons()
        End Set
    End Property

    Public WriteOnly Property AtEnd() As Boolean Implements IWizardNavigator.AtEnd
        Set(ByVal value As Boolean)
            _AtEnd = value
            _CanGoNext = False
            UpdateButtons()
        End Set
    End Property

    ''' <summary>
    ''' Set by a page that moves within itself.
    ''' </summary>
    Public WriteOnly Property CanGoBack() As Boolean Implements IWizardNavigator.CanGoBack
        Set(ByVal value As Boolean)
            _CanGoBack = value
            UpdateButtons()
        End Set
    End Property

    Public WriteOnly Property CanGoNext() As Boolean Implements IWizardNavigator.CanGoNext
        Set(ByVal value As Boolean)
            _CanGoNext = value
            UpdateButtons()
        End Set
    End Property

    Private Sub UpdateButtons()
        ButtonBack.Enabled = Not _AtStart OrElse _CanGoBack
        ButtonNext.Text = If(_AtEnd AndAlso Not _CanGoNext, "Finish", "Next >")
        ButtonClose.Visible = _AllowClose
        ButtonClose.Text = If(_Cancel, "Cancel", "Close")
    End Sub

    Private Sub ButtonBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonBack.Click
        RaiseEvent OnBack(Me, EventArgs.Empty)
    End Sub

    Private Sub ButtonNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonNext.Click
        RaiseEvent OnNext(Me, EventArgs.Empty)
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonClose.Click
        RaiseEvent OnClose(Me, EventArgs.Empty)
    End Sub

End Class
