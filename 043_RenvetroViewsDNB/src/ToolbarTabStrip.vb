''' <summary>
''' Presents alternate views as checkable toolbar buttons instead of tabs, implementing
''' ITabbedNavigator on a ToolStrip. Each CreateTab adds a button named by the view's ID, followed
''' by a separator, and a button's CheckedChanged is raised again as SelectedTabChanged with that
''' name. SelectTab checks the matching button and unchecks the rest with handlers detached, so
''' programmatic selection raises nothing and at most the matching button stays checked.
''' </summary>
Public Class ToolbarTabStrip
    Inherits System.Windows.Forms.ToolStrip
    Implements ITabbedNavigator

    Private _IsVisible As Boolean

    Public Sub New()
        MyBase.New()
        _IsVisible = False
    End Sub

#Region "ITabbedNavigator"

    Private Property Visible() As Boolean Implements ITabbedNavigator.Visible
        Get
            Return _IsVisible
        End Get
        Set(ByVal Value As Boolean)
            _IsVisible = Value

            MyBase.Visible = Value
        End Set
    End Property

    Private Sub ToolStripItem_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent SelectedTabChanged(Me, New TabChangedEventArgs(DirectCast(sender, ToolStripItem).Name))
    End Sub

    Public Sub ClearTabs() Implements ITabbedNavigator.ClearTabs
        Dim ToolStripItem As ToolStripItem

        ' Handlers are detached before the items are cleared, so removed buttons no longer call
        ' back into this strip.
        For Each ToolStripItem In MyBase.Items
            If TypeOf ToolStripItem Is ToolStripButton Then
                RemoveHandler DirectCast(ToolStripItem, ToolStripButton).CheckedChanged, AddressOf ToolStripItem_CheckedChanged
            End If
        Next

        MyBase.Items.Clear()
        MyBase.Visible = False
    End Sub

    Public Sub CreateTab(ByVal View As AlternateViews.IAlternateView) Implements ITabbedNavigator.CreateTab
        Dim NewTab As New ToolStripButton
        NewTab.Name = View.ID
        NewTab.Text = View.Text
        NewTab.CheckOnClick = True
        AddHandler NewTab.CheckedChanged, AddressOf ToolStripItem_CheckedChanged
        MyBase.Items.Add(NewTab)
        MyBase.Items.Add(New ToolStripSeparator)

        MyBase.Visible = True
    End Sub

    Public Event SelectedTabChanged(ByVal sender As Object, ByVal e As TabChangedEventArgs) Implements ITabbedNavigator.SelectedTabChanged

    Public Sub SelectTab(ByVal Key As String) Implements ITabbedNavigator.SelectTab
        Dim ToolStripItem As ToolStripItem
        Dim ToolStripButton As ToolStripButton

        For Each ToolStripItem In MyBase.Items
            ' Items alternates button and separator, and only buttons carry a view's ID, so
            ' separators are skipped.
            If TypeOf ToolStripItem Is ToolStripButton Then
                ToolStripButton = DirectCast(ToolStripItem, ToolStripButton)
                RemoveHandler ToolStripButton.CheckedChanged, AddressOf ToolStripItem_CheckedChanged
                ' Example: with buttons named A and B, SelectTab("B") leaves A unchecked and B
                ' checked.
                ToolStripButton.Checked = ToolStripItem.Name = Key
                AddHandler ToolStripButton.CheckedChanged, AddressOf ToolStripItem_CheckedChanged
            End If
        Next
    End Sub

#End Region

End Class
