' Shows a set of dashboard components inside one window, one tab per entry of a keyed dictionary
' and one component in the panel at a time. Assigning DashboardComponents rebuilds the tabs. A tab
' change looks up the component by the tab's name, and ShowComponent docks it, initialises it with
' Document and moves Navigate forwarding to it. A component can switch tabs itself by raising
' NavigateInDashboard with a key. The window closes from its button or when Document raises
' OnClose.
Imports Renvetro.Core.Reports
Imports Renvetro.Core.HelpSystem
Imports Renvetro.Core.Feature
Imports Renvetro.Document
Imports Renvetro.Data

Public Class DashboardWindow
    Implements Renvetro.Views.INavigator
    Public WithEvents Document As Renvetro.Document.IDocument
    Public Reports As IReporter
    Private WithEvents CurrentDashboardComponent As IDashboardComponent
    Private _DashboardComponents As IDictionary(Of String, IDashboardComponent)
    Public Property DashboardComponents() As IDictionary(Of String, IDashboardComponent)
        Get
            Return _DashboardComponents
        End Get
        Set(ByVal value As IDictionary(Of String, IDashboardComponent))
            _DashboardComponents = value
            Me.TabStrip1.Tabs.Clear()
            For Each Component As KeyValuePair(Of String, IDashboardComponent) In _DashboardComponents
                Dim Tab As New DevComponents.DotNetBar.TabItem()
                ' The tab name is the dictionary key, so the tab-change handler and
                ' NavigateInDashboard both find a component through it.
                Tab.Name = Component.Key
                Tab.Text = Component.Value.Title
                Me.TabStrip1.Tabs.Add(Tab)
            Next
            ' The first component appears through SelectedTabChanged when this selection raises
            ' that event.
            Me.TabStrip1.SelectedTabIndex = 0
        End Set
    End Property


    Private Sub ShowComponent(ByVal Component As IDashboardComponent)
        Me.Panel2.Controls.Clear()
        ' Every component must also be a Control, or this cast throws InvalidCastException.
        Dim CC = CType(Component, Control)
        CC.Dock = DockStyle.Fill
        CC.BackColor = Me.Panel2.FillColor
        Me.Panel2.Controls.Add(CC)
        Me.LabelTitle.Text = Component.Title
        Me.LabelDescription.Text = Component.Description
        ' Init runs on every display, so a component shown twice is initialised twice with the
        ' current document.
        Component.Init(Me.Document)
        ' Detaching from the outgoing component before replacing it keeps Navigate forwarding to
        ' the shown component only. Assigning the WithEvents field also moves the
        ' NavigateInDashboard handler.
        If (TypeOf Me.CurrentDashboardComponent Is Renvetro.Views.INavigator) Then
            RemoveHandler CType(Me.CurrentDashboardComponent, Renvetro.Views.INavigator).Navigate, AddressOf CurrentDashboardComponent_Navigate
        End If
        Me.CurrentDashboardComponent = Component
        If (TypeOf Me.CurrentDashboardComponent Is Renvetro.Views.INavigator) Then
            AddHandler CType(Me.CurrentDashboardComponent, Renvetro.Views.INavigator).Navigate, AddressOf CurrentDashboardComponent_Navigate
        End If
    End Sub

    Private Sub TabStrip1_SelectedTabChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.TabStripTabChangedEventArgs) Handles TabStrip1.SelectedTabChanged
        If e.NewTab IsNot Nothing AndAlso e.NewTab.Name IsNot Nothing Then
            ' A tab name that is not a key makes the dictionary lookup throw KeyNotFoundException.
            Me.ShowComponent(Me.DashboardComponents(e.NewTab.Name))
        End If
    End Sub

    Private Sub DashboardWindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = System.Drawing.SystemFonts.IconTitleFont
    End Sub

    Private Sub CurrentDashboardComponent_NavigateInDashboard(ByVal sender As Object, ByVal e As NavigateInDashboardEventArgs) Handles CurrentDashboardComponent.NavigateInDashboard
        ' This indexes the tabs by name. Selecting the tab then goes through SelectedTabChanged,
        ' which shows the component.
        Me.TabStrip1.SelectedTab = Me.TabStrip1.Tabs(e.DashboardComponentId)
    End Sub

    Public Event Navigate As Renvetro.Views.NavigateDelegate Implements Renvetro.Views.INavigator.Navigate

    ''' <summary>
    ''' Passes the shown component's Navigate on to the listeners the window has when it is raised.
    ''' </summary>
    Private Sub CurrentDashboardComponent_Navigate(ByVal Sender As Object, ByVal EventArgs As Renvetro.Views.NavigationEventArgs)
        RaiseEvent Navigate(Sender, EventArgs)
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    Private Sub LinkLabelReports_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LinkLabelReports.LinkClicked
        ' Reports must be assigned before the link is clicked, or this call fails on Nothing.
        Reports.Go(Me.Document, Me, "Dashboard")
    End Sub

    ''' <summary>
    ''' The components outlive the window (the feature shows them again in its next window): the
    ''' shown one leaves the window before the window disposes its controls, and its events no
    ''' longer reach this window.
    ''' </summary>
    Private Sub DashboardWindow_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Me.Panel2.Controls.Clear()
        If (TypeOf Me.CurrentDashboardComponent Is Renvetro.Views.INavigator) Then
            RemoveHandler CType(Me.CurrentDashboardComponent, Renvetro.Views.INavigator).Navigate, AddressOf CurrentDashboardComponent_Navigate
        End If
        ' Clearing the WithEvents field also detaches the NavigateInDashboard handler.
        Me.CurrentDashboardComponent = Nothing
    End Sub

    Private Sub Document_OnClose(ByVal sender As Object, ByVal e As System.EventArgs) Handles Document.OnClose
        Me.Close()
    End Sub

End Class
