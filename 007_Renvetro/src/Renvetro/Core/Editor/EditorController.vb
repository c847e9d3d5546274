' Connects an editor view, its command collection and the data item being edited. Assigning Item
' first saves pending edits to the previous item, then moves the refresh subscription to the new
' item, shows it in a placeholder view, tells the tool strip its ID and passes it to the notes and
' properties commands. The controller re-raises save and refresh notifications from the view, and
' navigation, start-node and progress events from visitor commands, as its own events. EditorView
' must be set before Commands is first read, because the command list is taken from the view on
' first access. Dispose detaches the handlers that these steps attached.
Imports System.ComponentModel
Imports Renvetro.Editor.WindowsUtilities

Imports Renvetro.Fact
Imports ValnoLix.HTMLSource

Imports Renvetro.Forecaster.CFX
Imports Renvetro.Data
Imports Renvetro.Data.Command
Imports Renvetro.Data.Utilities
Imports Renvetro.Data.Windows.Forms

Imports Renvetro.Data.Fenbetix
Imports Renvetro.Data.Fenbetix.Windows.Forms
Imports Renvetro.Data.Model
Imports Renvetro.Data.Database
Imports Renvetro.Data.Sections
Imports Renvetro.Editor
Imports Renvetro.Editor.Windows
Imports Renvetro.Tables.CommonSS

Namespace Renvetro.Core.Editor
    <CLSCompliant(False)> Public Class EditorController
        Implements IEditorController
        Implements IDisposable

        ''' <summary>
        ''' These events relay what the view and the visitor commands report, so listeners subscribe
        ''' to the controller instead of to each command.
        ''' </summary>
        Public Event Navigate As Renvetro.Views.NavigateDelegate Implements IEditorController.Navigate

        Public Event SelectionChange(ByVal sender As Object) Implements IEditorController.SelectionChange
        Public Event GetStartNode(ByVal sender As Object, ByVal e As Renvetro.Data.GetStartNodeEventArgs) Implements IEditorController.GetStartNode
        Public Event ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Implements IEditorController.ProgressChanged
        Public Event VisitorNavigate(ByVal sender As Object, ByVal e As Renvetro.Data.VisitorNavigateEventArgs) Implements IEditorController.VisitorNavigate

        Private _dataItem As IDataItem

        ''' <summary>
        ''' Declared WithEvents so the Handles clauses for AfterEditorInitialized and
        ''' PropertyChanged follow whichever view is assigned; NotifySave and NotifyRefresh are
        ''' wired by hand in the EditorView setter.
        ''' </summary>
        Private WithEvents _editorView As Renvetro.Editor.IEditorView

        Private _commands As Renvetro.Views.CommandCollection

        Private _toolStripController As Renvetro.Editor.Windows.IToolStripController

        ''' <summary>
        ''' WithEvents lets ContentModel_Update follow the model that is currently assigned, without
        ''' any explicit AddHandler.
        ''' </summary>
        Private WithEvents _contentModel As Renvetro.Data.ContentModel

        Public Sub New()

        End Sub

        Public Sub New(ByVal view As Renvetro.Editor.IEditorView)
            Me.EditorView = view
        End Sub

        Public Overridable Property Item() As Renvetro.Data.IDataItem Implements IEditorController.Item
            Get
                Return _dataItem
            End Get

            Set(ByVal Value As Renvetro.Data.IDataItem)
                If Not Value Is Nothing Then
                    DirectCast(Value, Renvetro.Fact.IFact).AddHandlerForRefresh()
                End If
                ' Save runs while _dataItem still holds the previous item, so edits the view marks
                ' as dirty are written to that item and not to the incoming one.
                Me.Save()
                If Not _dataItem Is Nothing Then
                    If Value Is Nothing Then
                        DirectCast(_dataItem, Renvetro.Fact.IFact).RemoveHandlerForRefresh()
                    Else
                        ' Reassigning the same item keeps its refresh handler; only a different
                        ' item or Nothing detaches the old one.
                        If Value Is _dataItem Then
                            'nothing
                        Else
                            DirectCast(_dataItem, Renvetro.Fact.IFact).RemoveHandlerForRefresh()
                        End If
                    End If
                End If

                _dataItem = Value

                If Not _dataItem Is Nothing Then
                    DirectCast(_dataItem, Renvetro.Fact.IFact).AddHandlerForRefresh()
                End If

                ' A placeholder view has no real editor, so it is given the item's serialized form
                ' to display.
                If TypeOf _editorView Is Renvetro.Editor.ViewPlaceHolder AndAlso Not _dataItem Is Nothing Then
                    CType(_editorView, Renvetro.Editor.ViewPlaceHolder).Display(Me.Item.Serialize)
                End If

                If Not Me.ToolStripController Is Nothing Then
                    If Not _dataItem Is Nothing Then
                        ' The tool strip is only notified when an item is present, and it receives
                        ' the item's ID through a cast to ISimpleFact, which every non-null item
                        ' must support.
                        Me.ToolStripController.NavigationHandler(Me, New Renvetro.Views.NavigationEventArgs(DirectCast(_dataItem, Renvetro.Fact.ISimpleFact).ID))
                    End If
                End If

                ' An item that is not a PlanItem clears the item of the notes and properties
                ' commands. A missing command is skipped.
                Try

                    ' TryCast gives Nothing for any item that is not a PlanItem, so the two
                    ' commands below are cleared rather than left pointing at the previous plan.
                    Dim plan As Renvetro.Data.PlanItem = TryCast(Value, Renvetro.Data.PlanItem)
                    If Me.Commands.Contains("notes") Then
                        Dim notes As NotesCommand = TryCast(Me.Commands.Item("notes"), NotesCommand)
                        If Not notes Is Nothing Then notes.Item = plan
                    End If

                    If Me.Commands.Contains("properties") Then
                        Dim properties As PropertiesCommand = TryCast(Me.Commands.Item("properties"), PropertiesCommand)
                        If Not properties Is Nothing Then properties.Item = plan
                    End If
                Catch ex As Exception

                End Try

            End Set
        End Property
        ''' <summary>
        ''' Writes back only when an item and a view are present and the view reports dirty. A
        ''' user-added PlanItem uses SaveIfPresent and any other PlanItem uses Save. Every other
        ''' item must implement IEditableFact or the cast fails.
        ''' </summary>
        Public Overridable Sub Save() Implements IEditorController.Save
            If Not _dataItem Is Nothing AndAlso Not EditorView Is Nothing Then
                If EditorView.IsDirty Then
                    If TypeOf _dataItem Is PlanItem Then
                        With DirectCast(_dataItem, PlanItem)
                            If .IsUserAdded Then
                                .SaveIfPresent()
                            Else
                                .Save()
                            End If

                        End With
                    Else
                        DirectCast(_dataItem, Renvetro.Fact.IEditableFact).Save()
                    End If
                End If

            End If
            ' The dirty flag is cleared even when nothing was written, for example when no item is
            ' assigned. If a save throws, this line is not reached and the flag stays set.
            If Not EditorView Is Nothing Then EditorView.IsDirty = False
        End Sub
        Public Overridable Property EditorView() As Renvetro.Editor.IEditorView Implements IEditorController.EditorView
            Get

                Return _editorView
            End Get

            Set(ByVal Value As Renvetro.Editor.IEditorView)
                If Not _editorView Is Nothing Then
                    RemoveHandler _editorView.NotifySave, AddressOf Me.NotifySave
                    RemoveHandler _editorView.NotifyRefresh, AddressOf Me.NotifyRefresh
                End If

                ' The old view's handlers are removed before the swap and the new view's are added
                ' after it, so one controller never listens to two views.
                _editorView = Value

                ' Removing before adding keeps exactly one subscription if the same view is
                ' assigned twice, so a save notification does not trigger Save more than once.
                RemoveHandler _editorView.NotifySave, AddressOf Me.NotifySave
                AddHandler _editorView.NotifySave, AddressOf Me.NotifySave

                RemoveHandler _editorView.NotifyRefresh, AddressOf Me.NotifyRefresh
                AddHandler _editorView.NotifyRefresh, AddressOf Me.NotifyRefresh
            End Set

        End Property

        Public Overridable Property Commands() As Renvetro.Views.CommandCollection Implements IEditorController.Commands
            Get
                ' The collection is built once, on first read, from the view's own commands, so
                ' this getter needs EditorView to be set. Later calls return the cached list even
                ' if the view changes.
                If _commands Is Nothing Then
                    _commands = _editorView.Commands
                    For Each command As Renvetro.Views.ICommand In _commands
                        If TypeOf command Is Renvetro.Data.Command.CommandVisitorBase Then
                            Dim visitor As CommandVisitorBase = DirectCast(command, CommandVisitorBase)
                            ' Each visitor command's three events are re-subscribed with
                            ' remove-then-add, so reading the list again never leads to doubled
                            ' relays.
                            RemoveHandler visitor.VisitorNavigate, AddressOf NotifyVisitorNavigate
                            AddHandler visitor.VisitorNavigate, AddressOf NotifyVisitorNavigate
                            RemoveHandler visitor.GetStartNode, AddressOf NotifyGetStartNode
                            AddHandler visitor.GetStartNode, AddressOf NotifyGetStartNode
                            RemoveHandler visitor.ProgressChanged, AddressOf NotifyProgressChanged
                            AddHandler visitor.ProgressChanged, AddressOf NotifyProgressChanged
                        End If
                    Next

                    ' Notes and properties commands are created only when the view does not
                    ' already supply them. Their Save events route to the NotifySave overload
                    ' whose signature matches the event.
                    If Not _commands.Contains("notes") Then
                        Dim notes As New NotesCommand("notes")
                        AddHandler notes.Save, AddressOf NotifySave
                        _commands.Add(notes)
                    End If
                    If Not _commands.Contains("properties") Then
                        Dim properties As New PropertiesCommand("properties")
                        AddHandler properties.Save, AddressOf NotifySave
                        _commands.Add(properties)
                    End If

                End If

                Return _commands

            End Get
            Set(ByVal Value As Renvetro.Views.CommandCollection)
                ' An assigned collection is stored as is: none of the visitor, notes or properties
                ' wiring from the getter is applied to it.
                _commands = Value

            End Set
        End Property
        Private Sub NotifyVisitorNavigate(ByVal sender As Object, ByVal e As Renvetro.Data.VisitorNavigateEventArgs)
            RaiseEvent VisitorNavigate(sender, e)
        End Sub
        Private Sub NotifyGetStartNode(ByVal sender As Object, ByVal e As Renvetro.Data.GetStartNodeEventArgs)
            RaiseEvent GetStartNode(sender, e)
        End Sub
        Public Property ToolStripController() As Renvetro.Editor.Windows.IToolStripController
            Get
                Return _toolStripController
            End Get
            Set(ByVal Value As Renvetro.Editor.Windows.IToolStripController)
                _toolStripController = Value
            End Set
        End Property

        ''' <summary>
        ''' Called from outside to broadcast a selection change; the controller does nothing else
        ''' with it.
        ''' </summary>
        Public Sub NotifySelectionChange(ByVal sender As Object)
            RaiseEvent SelectionChange(sender)
        End Sub

        Public Sub Update() Implements IEditorController.Update

        End Sub
        ''' <summary>
        ''' The observer calls are passed on: a navigation to this controller's listeners, a
        ''' property change to NotifyPropertyChanged.
        ''' </summary>
        Public Sub OnNavigate(ByVal sender As Object, ByVal e As Renvetro.Views.NavigationEventArgs) Implements IEditorController.OnNavigate
            RaiseEvent Navigate(sender, e)
        End Sub
        Public Sub OnPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements IEditorController.OnPropertyChanged
            NotifyPropertyChanged(sender, e)
        End Sub
        ''' <summary>
        ''' Unlike OnProgressChanged, any exception from a progress listener propagates to the
        ''' visitor command that reported the progress.
        ''' </summary>
        Public Overridable Sub NotifyProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
            RaiseEvent ProgressChanged(sender, e)
        End Sub
        Public Overridable Sub NotifySave(ByVal sender As Object, ByVal e As EventArgs) Implements IEditorController.NotifySave
            Me.Save()

        End Sub
        ''' <summary>
        ''' Only marks the view dirty. The next Save call, for example from a new Item assignment,
        ''' writes the changes.
        ''' </summary>
        Public Overridable Sub NotifyMakeDirty(ByVal sender As Object)
            Me.EditorView.IsDirty = True

        End Sub
        ''' <summary>
        ''' This overload cancels the requested operation and marks the view dirty instead of
        ''' saving, so the change is written on a later Save.
        ''' </summary>
        Public Overridable Sub NotifySave(ByVal sender As Object, ByVal e As CancelEventArgs)
            e.Cancel = True
            Me.EditorView.IsDirty = True
        End Sub
        Public Overridable Property ContentModel() As Renvetro.Data.ContentModel
            Get
                Return Me._contentModel
            End Get
            Set(ByVal value As Renvetro.Data.ContentModel)
                Me._contentModel = value

                ' Only a collection that has already been built is touched, so changing the model
                ' never forces the lazy load in Commands. Clearing the internal commands drops
                ' those tied to the previous model.
                If Not _commands Is Nothing Then
                    If _commands.Contains("properties") Then
                        Dim properties As PropertiesCommand = TryCast(_commands.Item("properties"), PropertiesCommand)
                        If Not properties Is Nothing Then properties.InternalCommands.Clear()
                    End If
                End If
            End Set
        End Property
        Public Overridable Sub NotifyRefresh(ByVal sender As Object, ByVal e As EventArgs) Implements IEditorController.NotifyRefresh

        End Sub

        Public Sub OnProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
            ' Exceptions raised by progress listeners are swallowed here, so a failing listener
            ' cannot stop the operation that reports progress.
            Try
                RaiseEvent ProgressChanged(sender, e)
            Catch
            End Try
        End Sub

        Friend Overridable Sub ContentModel_Update(ByVal sender As Object, ByVal e As Renvetro.Data.NotifyObserverEventArgs) Handles _contentModel.Update

        End Sub
        ''' <summary>
        ''' Percent complete, using floating division and then CInt, which rounds to even: 3 of 4
        ''' gives 75, 1 of 3 gives 33, 2 of 3 gives 67 and 1 of 8 gives 12. Results above 100 are
        ''' capped, so 5 of 4 gives 100; negative results are not raised to 0.
        ''' </summary>
        Public Shared Function GetProgress(ByVal currentItemNumber As Integer, ByVal itemCount As Integer) As Integer
            Dim value As Integer = CInt(((currentItemNumber) / itemCount) * 100)
            If value > 100 Then
                value = 100
            End If
            Return value
        End Function

        ''' <summary>
        ''' Empty hook that a subclass can override to act once the view finishes initializing.
        ''' </summary>
        Friend Overridable Sub NotifyAfterEditorInitialized(ByVal sender As Object) Handles _editorView.AfterEditorInitialized

        End Sub

        ''' <summary>
        ''' Also reached through OnPropertyChanged, so a subclass that overrides it handles both the
        ''' view's own changes and forwarded ones.
        ''' </summary>
        Friend Overridable Sub NotifyPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Handles _editorView.PropertyChanged

        End Sub

#Region " IDisposable Support "
        ''' <summary>
        ''' Guards against running the cleanup twice when Dispose is called more than once.
        ''' </summary>
        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Undoes the subscriptions made by the Item, EditorView and Commands members,
                    ' so that the item, the view and the commands no longer hold references to
                    ' this controller.
                    If Not _dataItem Is Nothing Then
                        DirectCast(_dataItem, Renvetro.Fact.IFact).RemoveHandlerForRefresh()
                    End If
                    If Not _editorView Is Nothing Then
                        RemoveHandler _editorView.NotifySave, AddressOf Me.NotifySave
                        RemoveHandler _editorView.NotifyRefresh, AddressOf Me.NotifyRefresh
                    End If
                    If Not _commands Is Nothing Then
                        For Each command As Renvetro.Views.ICommand In _commands
                            If TypeOf command Is CommandVisitorBase Then
                                Dim visitor As CommandVisitorBase = DirectCast(command, CommandVisitorBase)
                                RemoveHandler visitor.VisitorNavigate, AddressOf NotifyVisitorNavigate
                                RemoveHandler visitor.GetStartNode, AddressOf NotifyGetStartNode
                                RemoveHandler visitor.ProgressChanged, AddressOf NotifyProgressChanged
                            End If
                            If TypeOf command Is NotesCommand Then
                                RemoveHandler DirectCast(command, NotesCommand).Save, AddressOf NotifySave
                            End If
                            If TypeOf command Is PropertiesCommand Then
                                RemoveHandler DirectCast(command, PropertiesCommand).Save, AddressOf NotifySave
                            End If
                        Next
                    End If
                    ' Clearing the WithEvents fields also detaches the Handles-based handlers for
                    ' the model and the view.
                    _contentModel = Nothing
                    _editorView = Nothing
                End If
            End If
            ' Set on every call, including with disposing False, so a later Dispose(True) skips
            ' the managed cleanup.
            Me.disposedValue = True
        End Sub

        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean).
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            ' No finalizer is needed once the managed cleanup has run, so finalization is
            ' suppressed for this instance.
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
