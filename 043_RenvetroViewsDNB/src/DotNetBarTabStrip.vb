' Adapts a DotNetBar TabStrip to ITabbedNavigator. CreateTab adds a tab whose name is the view's
' ID and whose text is the view's Text, and a user's tab change is raised again as
' SelectedTabChanged carrying that name. SelectTab selects by name with the internal handler
' detached, so only user changes reach the controller.
Imports DevComponents.DotNetBar

Public Class DotNetBarTabStrip
    Inherits DevComponents.DotNetBar.TabStrip
    Implements ITabbedNavigator

    ''' <summary>
    ''' Records the visibility last requested through the interface. ClearTabs and CreateTab change
    ''' the control's own Visible without touching it, so the getter returns the request, not the
    ''' current state.
    ''' </summary>
    Private _IsVisible As Boolean

    Public Sub New()
        _IsVisible = False
    End Sub

#Region "ITabbedNavigator"

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Private Property Visible() As Boolean Implements ITabbedNavigator.Visible
        Get
            Return _IsVisible
        End Get
        Set(ByVal Value As Boolean)
            _IsVisible = Value

            MyBase.Visible = Value
        End Set
    End Property

    Public Sub ClearTabs() Implements ITabbedNavigator.ClearTabs
        MyBase.Tabs.Clear()

        MyBase.Visible = False
    End Sub

    Public Sub CreateTab(ByVal View As AlternateViews.IAlternateView) Implements ITabbedNavigator.CreateTab
        Dim aTabItem As New TabItem
        aTabItem.Text = View.Text
        aTabItem.Name = View.ID
        MyBase.Tabs.Add(aTabItem)

        MyBase.Visible = True
    End Sub

    Private Sub Me_SelectedTabChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.TabStripTabChangedEventArgs) Handles MyBase.SelectedTabChanged
        ' Skips changes that leave no tab selected or the strip empty.
        If MyBase.Tabs.Count > 0 AndAlso e.NewTab IsNot Nothing Then
            RaiseEvent NavigatorSelectedTabChanged(Me, New TabChangedEventArgs(e.NewTab.Name))
        End If
    End Sub

    ''' <summary>
    ''' Private, so listeners reach it only through ITabbedNavigator.
    ''' </summary>
    Private Event NavigatorSelectedTabChanged(ByVal sender As Object, ByVal e As TabChangedEventArgs) Implements ITabbedNavigator.SelectedTabChanged

    Public Sub SelectTab(ByVal Key As String) Implements ITabbedNavigator.SelectTab
        RemoveHandler MyBase.SelectedTabChanged, AddressOf Me_SelectedTabChanged
        MyBase.SelectedTab = MyBase.Tabs.Item(Key)
        AddHandler MyBase.SelectedTabChanged, AddressOf Me_SelectedTabChanged
    End Sub

#End Region

End Class
