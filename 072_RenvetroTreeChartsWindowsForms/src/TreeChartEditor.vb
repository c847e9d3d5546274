' Keeps one tree chart model in step across a tree view, a chart display and a text editor, and
' passes save, dirty, selection and navigation events to its host. Setting Model pushes the model
' into the tree view, the chart and any tree view commands, selects the first node and clears the
' local dirty flag. Tree view selections reach the text editor through NotifySelectionChange, and
' the tab strip decides whether the chart or the text editor is shown. Commands are built on first
' use, and the context menu enables its items by looking up commands through each item's Tag.
Imports Renvetro.Views
Imports Renvetro.TreeCharts

Public Partial Class TreeChartEditor
    Implements Renvetro.Editor.IEditorView, ITreeChartView
    Public Event NotifySave(ByVal sender As Object, ByVal e As System.EventArgs) Implements Renvetro.Editor.IEditorView.NotifySave
    Public Event SelectionChange(ByVal sender As Object) Implements Renvetro.Editor.IEditorView.SelectionChange
    Public Event IsDirtyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements Renvetro.Editor.IEditorView.IsDirtyChanged
    Public Event NotifyRefresh(ByVal sender As Object, ByVal e As System.EventArgs) Implements Renvetro.Editor.IEditorView.NotifyRefresh
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements Renvetro.Editor.IEditorView.PropertyChanged
    Public Event AfterEditorInitialized(ByVal sender As Object) Implements Renvetro.Editor.IEditorView.AfterEditorInitialized

    ''' <summary>
    ''' Declared WithEvents so that _model_Update runs when the model raises Update.
    ''' </summary>
    Private WithEvents _model As TreeChartModel
    Private _commands As Renvetro.Views.CommandCollection
    Private _selecteditem As TreeChartNode
    ''' <summary>
    ''' Local part of the dirty state, combined with the model and text editor flags in IsDirty; set
    ''' by model updates and cleared by the Model setter.
    ''' </summary>
    Private _isDirty As Boolean
    ''' <summary>
    ''' Declared WithEvents so that the Opening handler is attached; the ContextMenuStrip override
    ''' keeps it equal to the base menu.
    ''' </summary>
    Private WithEvents _contextMenuStrip As ContextMenuStrip
    Public Event Navigate As Renvetro.Views.NavigateDelegate Implements Renvetro.Editor.IEditorView.Navigate

    Public Property Model() As TreeChartModel Implements ITreeChartView.Model
        Get
            Return _model
        End Get
        Set(ByVal value As TreeChartModel)
            _model = value
            treeview.Model = _model
            DisplayTreeChart.Model = _model
            Dim command As Renvetro.Views.ICommand
            ' If Commands has never been read, there is nothing to update here; the factory later
            ' builds the commands from whatever _model holds at that time.
            If _commands IsNot Nothing Then
                For Each command In _commands
                    If TypeOf (command) Is TreeviewCommand Then
                        CType(command, TreeviewCommand).Model = Model
                    End If
                Next command
            End If
            ' Any exception here, such as a Nothing model, clears the selection so the previous
            ' selection is not kept.
            Try
                ' Takes the first node as the initial selection, and the setter shows it in both
                ' the text editor and the tree view.
                SelectedItem = _model.Nodes(0)
            Catch ex As Exception
                SelectedItem = Nothing
            End Try
            ' Written to the field directly, so no IsDirtyChanged event is raised when a new model
            ' is loaded.
            _isDirty = False
        End Set
    End Property

    Public Property SelectedItem() As TreeChartNode
        Get
            Return _selecteditem
        End Get
        Set(ByVal value As TreeChartNode)
            ' Pushes the node to both child views; NotifySelectionChange writes only the field and
            ' the text editor, because the tree view already shows that node.
            _selecteditem = value
            TextEditor.SelectedItem = _selecteditem
            Treeview.SelectedItem = _selecteditem

        End Set
    End Property

    Private Sub TreeChartEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reading Commands here creates the default collection if none was set, using the model
        ' present at load time.
        Treeview.Commands = Commands
        AddHandler Treeview.SelectionChange, AddressOf NotifySelectionChange
    End Sub

    Public ReadOnly Property Treeview() As WrappedTreeview
        Get
            Return Me.WrappedTreeview1
        End Get
    End Property

    Public Property IsDirty() As Boolean Implements Renvetro.Editor.IEditorView.IsDirty, ITreeChartView.IsDirty
        Get
            ' Reading this requires Model to be set; the result is True if any of the three
            ' sources is dirty.
            Return Model.IsDirty Or TextEditor.IsDirty Or _isDirty
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean
            ' The comparison uses the combined value before any write; for example, if only the
            ' text editor is dirty and value is False, changed is True and the event fires.
            changed = (value <> IsDirty)
            TextEditor.IsDirty = value
            Model.IsDirty = value
            _isDirty = value
            If changed Then
                RaiseEvent IsDirtyChanged(Me, New EventArgs)
            End If
        End Set
    End Property

    Public Sub Update() Implements Renvetro.Editor.IEditorView.Update


    End Sub

    Public Sub Save() Implements Renvetro.Editor.IEditorView.Save
        If TextEditor.IsDirty Then
            TextEditor.Save()
            ' The text editor was dirty, so IsDirty was already True and no IsDirtyChanged event
            ' fires; this call also marks the model and the local flag dirty.
            IsDirty = True
        End If
        ' Raised on every call, whether or not the text editor had anything to save.
        RaiseEvent NotifySave(Me, New EventArgs)
    End Sub

    Public Sub NavigationHandler(ByVal Sender As Object, ByVal EventArgs As Renvetro.Views.NavigationEventArgs) Implements Renvetro.Editor.IEditorView.NavigationHandler

    End Sub

    Public Property Commands() As Renvetro.Views.CommandCollection Implements Renvetro.Editor.IEditorView.Commands
        Get
            ' The factory captures the current _model and tree view, and the Model setter later
            ' updates each TreeviewCommand.
            If _commands Is Nothing Then
                Dim factory As New TreeviewCommandFactory(_model, Treeview)
                _commands = factory.CreateDefaultCollection()
            End If
            Return _commands
        End Get
        Set(ByVal value As Renvetro.Views.CommandCollection)
            _commands = value
        End Set
    End Property

    Public Sub NotifySelectionChange(ByVal sender As Object)
        If sender Is treeview Then
            ' The selected tree node's Tag is used as the key for SelectSingleNode, so that node
            ' must exist and must carry a Tag.
            _selecteditem = _model.Nodes.SelectSingleNode(CStr(treeview.TreeView1.SelectedNode.Tag))
            TextEditor.SelectedItem = _selecteditem
        End If
    End Sub

    Private Sub WrappedTextEditor1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _selecteditem IsNot Nothing Then
            WrappedTextEditor1.SelectedItem = _selecteditem
        End If
    End Sub

    Public ReadOnly Property DisplayTreeChart() As IDisplayTreechart Implements ITreeChartView.DisplayTreeChart
        Get
            Return DisplayTreeChart1
        End Get
    End Property

    Public ReadOnly Property TextEditor() As ITreeChartTextEditor Implements ITreeChartView.TextEditor
        Get
            Return WrappedTextEditor1
        End Get
    End Property

    Private Sub WrappedTextEditor1_SaveSelectedItem(ByVal sender As Object)
        ' Marks the editor dirty without raising IsDirtyChanged.
        _isDirty = True
    End Sub

    Private Sub _model_Update(ByVal sender As System.Object) Handles _model.Update
        _isDirty = True
    End Sub

    Public Sub OnNavigate(ByVal sender As Object, ByVal e As Renvetro.Views.NavigationEventArgs) Implements Renvetro.Editor.IEditorView.OnNavigate
        RaiseEvent Navigate(sender, e)
    End Sub

    Public Sub OnPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements Renvetro.Editor.IEditorView.OnPropertyChanged
        RaiseEvent PropertyChanged(sender, e)
    End Sub

    Public Property ChartVisible() As Boolean Implements ITreeChartView.ChartVisible
        Get
            ' Tab index 0 is the chart tab, and any other index counts as the text view.
            Return TabStrip1.SelectedTabIndex = 0
        End Get
        Set(ByVal value As Boolean)
            If value Then
                TabStrip1.SelectedTabIndex = 0
            Else
                TabStrip1.SelectedTabIndex = 1
            End If
        End Set
    End Property

    Private Sub TabStrip1_SelectedTabChanged(ByVal sender As System.Object, ByVal e As DevComponents.DotNetBar.TabStripTabChangedEventArgs) Handles TabStrip1.SelectedTabChanged
        ' Only one of the two views is visible at a time; switching to text also reloads the
        ' current selection into the editor.
        If e.NewTab Is ChartTabItem Then
            DisplayTreeChart1.Visible = True
            WrappedTextEditor1.Visible = False
        Else
            WrappedTextEditor1.Visible = True
            DisplayTreeChart1.Visible = False
            If _selecteditem IsNot Nothing Then
                TextEditor.SelectedItem = _selecteditem
            End If
        End If
    End Sub

    Public Overrides Property ContextMenuStrip() As System.Windows.Forms.ContextMenuStrip
        Get
            Return MyBase.ContextMenuStrip
        End Get
        Set(ByVal value As System.Windows.Forms.ContextMenuStrip)
            MyBase.ContextMenuStrip = value
            ' Keeping a copy in the WithEvents field is what hooks the Opening handler onto the
            ' new menu.
            _contextMenuStrip = value
        End Set
    End Property

    Private Sub _contextMenuStrip_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _contextMenuStrip.Opening
        Dim item As ToolStripItem
        ' Any failure, such as a Tag with no matching command, stops the loop quietly, and items
        ' already visited keep their new Enabled state.
        Try
            For Each item In _contextMenuStrip.Items
                If item.Tag IsNot Nothing Then
                    Dim command As ICommand
                    ' The item's Tag text is used as the command's key in the collection.
                    command = Me.Commands(item.Tag.ToString)
                    item.Enabled = command.Enabled()
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

End Class
