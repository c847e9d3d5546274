''' <summary>
''' Modal dialog hosting the wizard. ShowWizard creates a WizardController and wires it to the
''' form's view, navigator, optional tree outline and step title before handing it the steps. The
''' first step is shown before the dialog opens. A controller Close ends with OK and a navigator
''' close with Cancel. On closing, the last navigated view is saved if editable and then the view is
''' predisposed and disposed.
''' </summary>
Public Class WizardForm

#Region " Construction "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Font = GetFont(System.Drawing.SystemFonts.IconTitleFont, 1)

    End Sub

    ''' <summary>
    ''' Adds SizeOffset points to the source font's size, so a 9 pt font with offset 1 gives 10 pt.
    ''' If the family rejects the requested style with ArgumentException, the source font's own
    ''' style is used.
    ''' </summary>
    Private Shared Function GetFont(ByVal Font As Font, ByVal SizeOffset As Integer, Optional ByVal Style As FontStyle = FontStyle.Regular) As Font

        Try
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Style)
        Catch ex As ArgumentException
            'A font has to be a regular font style.
            Return New Font(Font.FontFamily, Font.Size + SizeOffset, Font.Style)
        End Try

    End Function

#End Region

#Region " Visibility "

    ''' <summary>
    ''' Set this before ShowWizard, because the tree outline controller is created only if the panel
    ''' is visible then.
    ''' </summary>
    Public Property ShowOutline() As Boolean
        Get
            Return Not SplitContainer1.Panel1Collapsed
        End Get
        Set(ByVal Value As Boolean)
            SplitContainer1.Panel1Collapsed = Not Value
        End Set
    End Property

    Public Property ShowProgress() As Boolean
        Get
            Return Me.StepTitle.ShowProgress
        End Get
        Set(ByVal Value As Boolean)
            Me.StepTitle.ShowProgress = Value
        End Set
    End Property

#End Region

#Region " Controlling Class "

    Private WithEvents WizardController As WizardController

#End Region

#Region " WizardNavigator "

    ''' <summary>
    ''' Outlines are added before Steps is assigned so they receive OutlineItems. The dialog opens
    ''' only if GoNext shows a first step; otherwise Cancel is returned without showing it.
    ''' </summary>
    Public Shadows Function ShowWizard(ByVal WizardSteps As IWizardSteps, ByVal Parent As Object) As System.Windows.Forms.DialogResult
        WizardController = New WizardController()

        Me.WizardView.Navigator = Me.WizardNavigator
        WizardController.WizardView = Me.WizardView
        WizardController.Navigator = Me.WizardNavigator

        If Me.ShowOutline Then
            OutlineController = New TreeviewOutlineController()
            OutlineController.MaxVisibleLevel = 1
            ' Statuses are shown only when state images exist to draw them.
            OutlineController.ShowStatuses = Me.StateImageList.Images.Count > 0
            OutlineController.AlwaysVisibleLevel = 1
            OutlineController.Treeview = Me.Treeview1
            WizardController.AddOutline(OutlineController)
        End If
        ' The step title is always registered as an outline, so it tracks the selected step as
        ' well.
        WizardController.AddOutline(Me.StepTitle)

        WizardController.Steps = WizardSteps

        If WizardController.GoNext() Then
            Return MyBase.ShowDialog(Parent)
        End If
        Return DialogResult.Cancel
    End Function

    ''' <summary>
    ''' The controller raises Close only after moving past the last step, so this counts as
    ''' finishing with OK.
    ''' </summary>
    Private Sub Wizard_Close(ByVal sender As Object, ByVal e As System.EventArgs) Handles WizardController.Close
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private OutlineController As TreeviewOutlineController

    ''' <summary>
    ''' The current view is saved while it still exists, before Predispose and Dispose tear it down.
    ''' </summary>
    Private Sub WizardForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SaveCurrentView()
        WizardView.Predispose()
        WizardView.Dispose()
    End Sub

    Private Sub WizardNavigator_OnClose(ByVal sender As Object, ByVal e As System.EventArgs) Handles WizardNavigator.OnClose
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private CurrentView As Object

    ''' <summary>
    ''' Remembers the view being navigated to, so it can be saved later on removal or close.
    ''' </summary>
    Private Sub WizardView_Navigating(ByVal Sender As Object, ByVal EventArgs As Renvetro.Views.NavigationEventArgs) Handles WizardView.Navigating
        CurrentView = EventArgs.View
    End Sub

    Private Sub SaveCurrentView()
        If TypeOf CurrentView Is Renvetro.Views.IEditableView Then
            CType(CurrentView, Renvetro.Views.IEditableView).Save()
        End If
    End Sub

    ''' <summary>
    ''' Saves the last navigated view, not necessarily the View argument, before the wizard view
    ''' removes it.
    ''' </summary>
    Private Sub WizardView_RemoveView(ByVal sender As Object, ByVal View As Object) Handles WizardView.RemoveView
        SaveCurrentView()
    End Sub

#End Region

End Class
