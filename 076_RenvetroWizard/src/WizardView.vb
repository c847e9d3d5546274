' Hosts one step control at a time, fills the view with it, and forwards back/next, commands and
' navigation calls to it. ShowStep tears down the previous control through Predispose before
' wiring the new one, so event hooks and the navigator belong to the control on show. When the
' shown control is itself a host or navigator, its Navigating, Navigate and RemoveView events are
' relayed to this view's subscribers, which lets wizards nest.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Renvetro.Views

Public Class WizardView
    Implements Renvetro.Wizard.IWizardView, IView

    Public Event Navigating As NavigateDelegate Implements IWizardHost.Navigating
    ''' <summary>
    ''' The step control currently shown; it is Nothing before the first ShowStep and after
    ''' Predispose.
    ''' </summary>
    Private CurrentControl As Control
    Public Event RemoveView(sender As Object, View As Object) Implements IWizardHost.RemoveView
    Private _navigator As IWizardNavigator
    ''' <summary>
    ''' A fallback command collection, used only while the shown control is not an IView.
    ''' </summary>
    Private _Commands As CommandCollection
    Public Event Navigate As NavigateDelegate Implements INavigator.Navigate

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Property Navigator As IWizardNavigator Implements IWizardHost.Navigator
        Get
            Return _navigator
        End Get
        Set(value As IWizardNavigator)
            _navigator = value
        End Set
    End Property

    Public Sub RemoveStep(Optional Key As String = "") Implements IWizardView.RemoveStep

    End Sub

    Private Sub OnRemoveView(sender As Object, View As Object)
        RaiseEvent RemoveView(sender, View)
    End Sub

    ''' <summary>
    ''' Undoes what ShowStep wired: it clears the nested navigator, detaches relayed events, and
    ''' lets a nested host predispose its own child first. It then removes the control and raises
    ''' RemoveView with it.
    ''' </summary>
    Public Sub Predispose() Implements IWizardHost.Predispose
        If CurrentControl IsNot Nothing Then
            If TypeOf CurrentControl Is IWizardHost Then
                With CType(CurrentControl, IWizardHost)
                    .Navigator = Nothing
                    ' NavigatingEvent is the delegate behind this class's own Navigating event, so
                    ' the nested host's notifications went straight to this view's subscribers.
                    RemoveHandler .Navigating, NavigatingEvent
                    .Predispose()
                    RemoveHandler .RemoveView, AddressOf OnRemoveView
                End With
            End If
            If TypeOf CurrentControl Is INavigator Then
                RemoveHandler CType(CurrentControl, INavigator).Navigate, NavigateEvent
            End If
            Me.Controls.Remove(CurrentControl)
            RaiseEvent RemoveView(Me, CurrentControl)
            CurrentControl = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Layout is suspended across the swap; Navigating is raised after the old control is gone and
    ''' before the new one is added.
    ''' </summary>
    Public Sub ShowStep(NavigationInfo As NavigationEventArgs) Implements IWizardView.ShowStep
        Me.SuspendLayout()

        Me.Predispose()

        RaiseEvent Navigating(Me, NavigationInfo)

        ' NavigationInfo.View must be a Control, or the cast throws.
        CurrentControl = CType(NavigationInfo.View, Control)
        CurrentControl.Dock = DockStyle.Fill
        If TypeOf CurrentControl Is INavigator Then
            AddHandler CType(CurrentControl, INavigator).Navigate, NavigateEvent
        End If

        If TypeOf CurrentControl Is IWizardHost Then
            With CType(CurrentControl, IWizardHost)
                ' Nested hosts get this view's navigator, the same reference that Predispose
                ' clears again.
                .Navigator = Me.Navigator
                AddHandler .Navigating, NavigatingEvent
                AddHandler .RemoveView, AddressOf OnRemoveView
            End With
        End If

        Me.Controls.Add(CurrentControl)
        Me.ResumeLayout()
    End Sub

#Region "Backgoing"

    ''' <summary>
    ''' Delegates to the shown control when it is a host; otherwise it returns the default False.
    ''' </summary>
    Public Function GoBack() As Boolean Implements IWizardHost.GoBack
        If TypeOf CurrentControl Is IWizardHost Then
            Return CType(CurrentControl, IWizardHost).GoBack()
        End If
    End Function

    ''' <summary>
    ''' Delegates to the shown control when it is a host; otherwise it returns the default False.
    ''' </summary>
    Public Function GoNext() As Boolean Implements IWizardHost.GoNext
        If TypeOf CurrentControl Is IWizardHost Then
            Return CType(CurrentControl, IWizardHost).GoNext()
        End If
    End Function


#End Region

#Region "Navigation Observer"

    Public Sub NavigationHandler(Sender As Object, EventArgs As NavigationEventArgs) Implements INavigationObserver.NavigationHandler
        ' Forwards navigation notifications only when the shown control is an IView.
        If TypeOf CurrentControl Is IView Then
            CType(CurrentControl, INavigationObserver).NavigationHandler(Sender, EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' The getter prefers the shown view's commands; a value set here is returned only while no
    ''' IView is shown, and a collection is created on first read if none was set.
    ''' </summary>
    Public Property Commands As CommandCollection Implements IView.Commands
        Get
            If TypeOf CurrentControl Is IView Then
                Return CType(CurrentControl, IView).Commands
            Else
                If _Commands Is Nothing Then
                    _Commands = New CommandCollection()
                End If
                Return _Commands
            End If
        End Get
        Set(value As CommandCollection)
            _Commands = value
        End Set
    End Property

    ''' <summary>
    ''' Controls implementing ILinger are detached from this view without being disposed.
    ''' </summary>
    Private Sub WizardView_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If CurrentControl IsNot Nothing Then
            If Not TypeOf CurrentControl Is ILinger Then
                CurrentControl.Dispose()
            End If
            Me.Controls.Remove(CurrentControl)
        End If
    End Sub

#End Region

End Class
