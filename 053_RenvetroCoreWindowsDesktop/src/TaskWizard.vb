' Shows a wizard's step outline in a tree view and the task progress on a progress bar. The shared
' constructor recolors the global Office 2007 progress chunks for all instances, and the instance
' constructor binds WizardOutline to Treeview1, which CurrentItem reads through. Assigning
' OutlineItems decides whether progress is tracked: ISteps values go to TaskProgressController,
' whose PercentChanged event updates the bar's text and value.
Imports Renvetro.GUI
Imports Renvetro.Core
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Rendering
Imports Renvetro.Views
Imports Renvetro.Wizard

Public Class TaskWizard
    Inherits UserControl
    Implements IView


    Public WizardOutline As New TreeviewOutlineController

    Private WithEvents TaskProgressController As New TaskProgressController

    ''' <summary>
    ''' Runs once for the type; DirectCast throws InvalidCastException unless GlobalManager.Renderer
    ''' is an Office2007Renderer. The chunk blends from LimeGreen at 0 to Lime at 100.
    ''' </summary>
    Shared Sub New()
        With DirectCast(GlobalManager.Renderer, Office2007Renderer).ColorTable.ProgressBarItem.Chunk.Colors
            .Clear()
            .Add(New BackgroundColorBlend(Color.LimeGreen, 0.0F))
            .Add(New BackgroundColorBlend(Color.Lime, 100.0F))
        End With
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Must follow InitializeComponent, which creates Treeview1; CurrentItem relies on this
        ' link.
        Me.WizardOutline.Treeview = Me.Treeview1
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public ReadOnly Property CurrentItem() As IStep
        Get
            Return WizardOutline.CurrentItem
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public WriteOnly Property OutlineItems() As Wizard.IWizardSteps
        Set(ByVal value As Wizard.IWizardSteps)
            ' Only ISteps values drive progress, and the bar restarts at Minimum; any other value,
            ' including Nothing, hides the bar and detaches the controller.
            If TypeOf (value) Is ISteps Then
                Me.ProgressBar.Value = Me.ProgressBar.Minimum
                Me.ProgressBar.Visible = True
                Me.TaskProgressController.Steps = DirectCast(value, ISteps)
            Else
                Me.ProgressBar.Visible = False
                Me.TaskProgressController.Steps = Nothing
            End If
        End Set
    End Property

    Public Sub NavigationHandler(ByVal Sender As Object, ByVal EventArgs As Views.NavigationEventArgs) Implements Views.INavigationObserver.NavigationHandler

    End Sub

#Region " IView Implementation "

    Private Event Navigate As Renvetro.Views.NavigateDelegate Implements Renvetro.Views.IView.Navigate

    Private _Commands As New Renvetro.Views.CommandCollection

    Private Property Commands() As Renvetro.Views.CommandCollection Implements Views.IView.Commands
        Get
            Return _Commands
        End Get
        Set(ByVal value As Views.CommandCollection)
            _Commands = value
        End Set
    End Property

#End Region

    Private _Bordercolor As Color = Color.Black

    Public Property Bordercolor As Color
        Get
            Return _Bordercolor
        End Get
        Set(ByVal value As Color)
            _Bordercolor = value
            Me.Invalidate()
        End Set
    End Property

    Private Sub TaskProgressController_PercentChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles TaskProgressController.PercentChanged
        ' Subtraction binds tighter than &, so Total 5 and Completed 2 give "3 Tasks Remaining".
        Me.ProgressBar.Text = TaskProgressController.Total - TaskProgressController.Completed & " Tasks Remaining"
        Me.ProgressBar.Value = e.ProgressPercentage
    End Sub

End Class
