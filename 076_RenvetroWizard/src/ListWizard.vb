' A user control that shows a step wizard as an outline list plus a grouped view area. The
' constructor wires the outline, the view and a sub-navigator into one WizardController. Back and
' next calls go either to the controller or straight to the view, depending on HandleNavigation.
' Events from the view and the controller are raised again to the host. AutoHeight and ViewHeight
' size the control to the group box's bottom while a step is shown, or to the outline's bottom
' while the view area is hidden. Setting Wizard hides the view area until the view next raises
' Navigating.
Imports Renvetro.Views

Public Class ListWizard
    Implements IWizardHost, Renvetro.Views.INavigator

    Public Event Navigated(ByVal Sender As Object, ByVal EventArgs As Renvetro.Views.NavigationEventArgs)
    ''' <summary>
    ''' When this is set before the control loads, the load handler moves the controller forward
    ''' once, so a first step opens without user action.
    ''' </summary>
    Public MoveFirst As Boolean = False

    Public WithEvents WizardController As New WizardController
    ''' <summary>
    ''' This is the navigator handed to the controller. The public Navigator property reads and
    ''' writes its ParentNavigator and never replaces this object.
    ''' </summary>
    Private _Navigator As New SubWizardNavigator
    Private _HandleNavigation As Boolean = False
    Private _AllowLink As Boolean = False
    Private _AutoHeight As Boolean = False
    ''' <summary>
    ''' Height in pixels given to the group box while AutoHeight is on. It is kept while AutoHeight
    ''' is off, so turning AutoHeight on later applies it.
    ''' </summary>
    Private _ViewHeight As Integer = 300

    Public Sub New()
        InitializeComponent()
        Me.WizardController.AddOutline(WizardOutline)
        WizardController.WizardView = WizardView
        WizardController.Navigator = _Navigator

    End Sub

    Public Property AllowLink() As Boolean
        Get
            Return _AllowLink
        End Get
        Set(ByVal value As Boolean)
            _AllowLink = value
            LinkLabel1.Visible = _AllowLink
        End Set
    End Property

    Public Property StepHeading() As String
        Get
            Return GroupBox1.Text
        End Get
        Set(ByVal value As String)
            GroupBox1.Text = value
        End Set
    End Property

    Public Property AutoHeight() As Boolean
        Get
            Return _AutoHeight
        End Get
        Set(ByVal value As Boolean)
            _AutoHeight = value
            ' Docking to Top lets the group box keep an explicit height, so the control can shrink
            ' to its bottom edge. Fill makes it follow the control's size instead.
            If _AutoHeight Then
                GroupBox1.Dock = DockStyle.Top
                GroupBox1.Height = _ViewHeight
                Me.Height = GroupBox1.Bottom
            Else
                GroupBox1.Dock = DockStyle.Fill
            End If
        End Set
    End Property

    Public Property StateImageList() As ImageList
        Get
            Return WizardOutline.StateImageList
        End Get
        Set(ByVal Value As ImageList)
            WizardOutline.StateImageList = Value
        End Set
    End Property

    Public Property ShowCheckBoxes() As Boolean
        Get
            Return WizardOutline.ShowCheckBoxes
        End Get
        Set(ByVal Value As Boolean)
            WizardOutline.ShowCheckBoxes = Value
        End Set
    End Property

    Public Property ViewHeight() As Integer
        Get
            Return _ViewHeight
        End Get
        Set(ByVal value As Integer)
            _ViewHeight = value
            ' The value is stored even when AutoHeight is off, and is only applied once AutoHeight
            ' is set.
            If _AutoHeight Then
                GroupBox1.Height = _ViewHeight
                Me.Height = GroupBox1.Bottom
            End If
        End Set
    End Property

    Public Property HandleNavigation() As Boolean
        Get
            Return _HandleNavigation
        End Get
        Set(ByVal value As Boolean)
            _HandleNavigation = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
      System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Wizard() As IWizardSteps
        Get
            Return WizardController.Steps
        End Get
        Set(ByVal value As IWizardSteps)
            WizardController.Steps = value
            ' New steps hide the view area until the view raises Navigating. With AutoHeight on,
            ' the control shrinks to the outline, so an outline ending at 120 gives a height of
            ' 120.
            Panel1.Visible = False
            GroupBox1.Visible = False
            If _AutoHeight Then
                Me.Height = WizardOutline.Bottom
            End If
        End Set
    End Property

    Public Function GoBack() As Boolean Implements IWizardHost.GoBack
        ' With HandleNavigation on, the controller decides the move; otherwise the view moves
        ' itself.
        If _HandleNavigation Then
            Return WizardController.GoBack
        Else
            Return WizardView.GoBack()
        End If
    End Function

    Public Function GoNext() As Boolean Implements IWizardHost.GoNext
        If _HandleNavigation Then
            Return WizardController.GoNext
        Else
            Return WizardView.GoNext()
        End If
    End Function

    <System.ComponentModel.Browsable(False), _
      System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Navigator() As IWizardNavigator Implements IWizardHost.Navigator
        Get
            Return _Navigator.ParentNavigator
        End Get
        Set(ByVal value As IWizardNavigator)
            ' The same parent navigator goes to both the sub-navigator and the view.
            _Navigator.ParentNavigator = value
            WizardView.Navigator = value
        End Set
    End Property

    Private Sub ListWizard_Load(ByVal sender As Object, _
                  ByVal e As System.EventArgs) Handles MyBase.Load
        If MoveFirst Then
            WizardController.GoNext()
        End If
    End Sub

    Private Sub WizardView_Navigating(ByVal Sender As Object, ByVal EventArgs As Renvetro.Views.NavigationEventArgs) Handles WizardView.Navigating
        ' The event is raised first, so the host's handlers run before the view area is shown and
        ' the height is recalculated.
        RaiseEvent Navigating(Sender, EventArgs)
        GroupBox1.Visible = True
        Panel1.Visible = True
        If _AutoHeight Then
            Me.Height = GroupBox1.Bottom
        End If

    End Sub

    Private Sub ListWizard_FontChanged(ByVal sender As Object, _
                           ByVal e As System.EventArgs) Handles Me.FontChanged
        Dim C As Control, ChangeControl As Control

        ' The sender is this control, so its font is the base. The heading is 4 points larger, so
        ' 8.25 becomes 12.25 in Regular style. Controls inside the group box get the base font
        ' unchanged.
        ChangeControl = sender
        GroupBox1.Font = GetFont(ChangeControl.Font, 4)

        For Each C In GroupBox1.Controls
            C.Font = ChangeControl.Font
        Next
        ChangeControl = Nothing
    End Sub

    Private Shared Function GetFont(ByVal Font As Font, ByVal SizeOffset As Integer, Optional ByVal Style As FontStyle = Drawing.FontStyle.Regular) As Font
        'Large fonst used for headings
        Try
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch ex As ArgumentException
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try
    End Function

    Public Shadows Event Navigating As NavigateDelegate Implements IWizardHost.Navigating

    Public Event RemoveView As IWizardHost.RemoveViewEventHandler Implements IWizardHost.RemoveView

    Private Sub WizardView_RemoveView(ByVal sender As Object, ByVal View As Object) Handles WizardView.RemoveView
        RaiseEvent RemoveView(sender, View)
    End Sub

    Public Sub Predispose() Implements IWizardHost.Predispose

        WizardView.Predispose()

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Asks the host to navigate to the key of the controller's current step, so a current step
        ' must exist when the link is clicked.
        RaiseEvent Navigate(Me, New NavigationEventArgs(WizardController.CurrentStep.Key))
    End Sub

    Public Shadows Event Navigate As NavigateDelegate Implements Views.INavigator.Navigate

    Private Sub WizardOutline_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles WizardOutline.Resize
        ' While the view area is hidden, the outline is the lowest part, so the control follows
        ' the outline's bottom.
        If _AutoHeight AndAlso Not GroupBox1.Visible Then
            Me.Height = WizardOutline.Bottom
        End If
    End Sub

    Private Sub GroupBox1_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupBox1.LocationChanged
        ' Moving the group box changes its bottom without resizing it, so the height is recomputed
        ' here while it is shown.
        If _AutoHeight AndAlso GroupBox1.Visible Then
            Me.Height = GroupBox1.Bottom
        End If
    End Sub

    Private Sub WizardController_Navigated(ByVal Sender As Object, ByVal EventArgs As Renvetro.Views.NavigationEventArgs) Handles WizardController.Navigated
        RaiseEvent Navigated(Sender, EventArgs)
    End Sub
End Class
