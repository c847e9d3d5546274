Imports System.ComponentModel

''' <summary>
''' A step that is not itself a control. View holds (or names) what the wizard view shows for it;
''' a step without a View is passed over. Children are the step's sub-steps, and a Virtual step
''' shows only through them. Title, Enabled and Navigatable report their changes.
''' </summary>
Public Class WizardStep
    Implements IStep

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub OnPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)
    End Sub

    Public Overridable Property Key() As String Implements IWizardStep.Key

    Private _Title As String
    Public Overridable Property Title() As String Implements IWizardStep.Title
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            If _Title <> value Then
                _Title = value
                OnPropertyChanged(Me, New PropertyChangedEventArgs("Title"))
            End If
        End Set
    End Property

    Public Overridable Property View() As Object Implements IWizardStep.View

    Private _Children As IWizardSteps
    ''' <summary>
    ''' Steps of the new children that are IStep get this step as their Parent.
    ''' </summary>
    Public Overridable Property Children() As IWizardSteps Implements IStep.Children
        Get
            Return _Children
        End Get
        Set(ByVal value As IWizardSteps)
            _Children = value
            If TypeOf value Is IEnumerable Then
                For Each Child As Object In CType(value, IEnumerable)
                    If TypeOf Child Is IStep Then CType(Child, IStep).Parent = Me
                Next
            End If
        End Set
    End Property

    Public Property Parent() As IStep Implements IStep.Parent

    Private _Navigatable As Boolean = True
    Public Property Navigatable() As Boolean Implements IStep.Navigatable
        Get
            Return _Navigatable
        End Get
        Set(ByVal value As Boolean)
            If _Navigatable <> value Then
                _Navigatable = value
                OnPropertyChanged(Me, New PropertyChangedEventArgs("Navigatable"))
            End If
        End Set
    End Property

    Private _Enabled As Boolean = True
    Public Property Enabled() As Boolean Implements IStep.Enabled
        Get
            Return _Enabled
        End Get
        Set(ByVal value As Boolean)
            If _Enabled <> value Then
                _Enabled = value
                OnPropertyChanged(Me, New PropertyChangedEventArgs("Enabled"))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Top-level steps are level 1. The children of a virtual step take its place, so they share
    ''' its level.
    ''' </summary>
    Public ReadOnly Property Level() As Integer Implements IStep.Level
        Get
            If Parent Is Nothing Then Return 1
            If Parent.Virtual Then Return Parent.Level
            Return Parent.Level + 1
        End Get
    End Property

    Public Property [Virtual]() As Boolean Implements IStep.Virtual

    Public Overridable Sub Validate() Implements IWizardStep.Validate
    End Sub
    Public Overridable Sub Hide() Implements IWizardStep.Hide
    End Sub
    Public Overridable Sub Init() Implements IWizardStep.Init
    End Sub
    Public Overridable Sub Show() Implements IWizardStep.Show
    End Sub
    Public Overridable Sub Destroy() Implements IWizardStep.Destroy
    End Sub

End Class
