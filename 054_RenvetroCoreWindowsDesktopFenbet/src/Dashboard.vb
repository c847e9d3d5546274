' Runs the management dashboard as a feature that shows a single dashboard window on demand and
' relays its events to the host. Go creates the window once, handing it the reporter, document and
' components, and later calls just show that same window again. The window reference is the shared
' state: switching Enabled off or closing the window clears it. Both a refused Go and a closed
' window raise Shutdown. Help requests from the window open one fixed topic, and its Navigate
' events are passed on unchanged.
Imports System.Windows.Forms

Imports Renvetro.Core.Feature
Imports Renvetro.Data
Imports Renvetro.Views
Imports Renvetro.Core.Windows.Desktop
Imports Renvetro.Core.Reports
Imports Renvetro.Core.HelpSystem
Imports Renvetro.Document

	
Public Class Dashboard
    Implements IFeature
    Implements INavigator

    Public DashboardComponents As IDictionary(Of String, IDashboardComponent)
    Public DisabledMessage As String

    Private WithEvents DashboardWindow As DashboardWindow
    Public Reports As IReporter
    Public HelpSystem As HelpSystem.IHelpSystem

    Public Property Enabled As Boolean
        Set(value As Boolean)
            _Enabled = value
            ' Only an open window is closed. Clearing the WithEvents field also detaches its
            ' handlers, so the next Go builds a fresh window.
            If Not _Enabled AndAlso Not DashboardWindow Is Nothing Then
                DashboardWindow.Close()
                DashboardWindow = Nothing
            End If
        End Set
        Get
            Enabled = _Enabled
        End Get
    End Property

    Dim _Enabled As Boolean

    Public Sub Go(Document As Document.IDocument, Parent As Object) Implements Feature.IFeature.Go

        ' A disabled feature warns the user and raises Shutdown at once, just as a closed window
        ' does.
        If Not Enabled Then
            MessageBox.Show(DisabledMessage, "Management Dashboard", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            RaiseEvent Shutdown(Me, EventArgs.Empty)
            Exit Sub
        End If

        If DashboardWindow Is Nothing Then

            DashboardWindow = New DashboardWindow

            DashboardWindow.Reports = Me.Reports
            DashboardWindow.Document = Document
            DashboardWindow.DashboardComponents = DashboardComponents
            DashboardWindow.Show()

        Else
            ' The Document passed on this call is not assigned; the window keeps the one it was
            ' created with.
            DashboardWindow.Show()

        End If

    End Sub

    Public Event Navigate As NavigateDelegate Implements INavigator.Navigate


    Private Sub DashboardWindow_HelpButtonClicked(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles DashboardWindow.HelpButtonClicked
        HelpSystem.ShowTopic("Tools_Dashboard", DashboardWindow)
    End Sub

    Private Sub DashboardWindow_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles DashboardWindow.HelpRequested
        HelpSystem.ShowTopic("Tools_Dashboard", DashboardWindow)
    End Sub
	
	Private Sub DashboardWindow_Navigate(
                Sender As Object, 
                EventArgs As NavigationEventArgs) Handles DashboardWindow.Navigate
		
		RaiseEvent Navigate(Sender, EventArgs)
	End Sub

    Private Sub DashboardWindow_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles DashboardWindow.FormClosed
        DashboardWindow = Nothing
        RaiseEvent Shutdown(Me, EventArgs.Empty)
    End Sub

    Public Event Shutdown As Feature.IFeature.ShutdownEventHandler Implements Feature.IFeature.Shutdown

End Class
	
