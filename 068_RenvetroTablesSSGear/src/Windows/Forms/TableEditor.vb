' Adapts a SpreadsheetGear WorkbookView (WorkbookView1) to the editor's spreadsheet-view
' interfaces so that table definitions can be shown, edited and queried in one control. Setting
' SpreadsheetModel binds the model's workbook set to the view and creates a per-table cache of
' view states, so it has to happen before Display. Display saves the outgoing table's scroll and
' selection state, lets the incoming table draw itself into this control, restores that table's
' cached state or a default data range, and then announces the result. Grid events mark the view
' dirty, block edits on locked cells of protected tables and forward finished edits to the model.
' Row queries work from the selection captured on each selection change, and each workbook access
' is wrapped in GetLock/ReleaseLock.
Imports Renvetro.Data
Imports Renvetro.Tables.Definitions
Imports Renvetro.Tables.SSGear.Utilities
Imports Renvetro.Views
Imports Renvetro.Views.AlternateViews
Imports Renvetro.Editor

Namespace Windows.Forms
Public Class TableEditor
    Implements ISpreadsheetView, IDisplayAlternateView, Editor.ISpreadsheetControl

    Public Shadows Event Navigate As NavigateDelegate Implements Editor.IEditorView.Navigate
    Public Event SelectionChange As Editor.IEditorView.SelectionChangeEventHandler Implements Editor.IEditorView.SelectionChange
    Public Event NotifySave As Editor.IEditorView.NotifySaveEventHandler Implements Editor.IEditorView.NotifySave
    Public Event IsDirtyChanged As Editor.IEditorView.IsDirtyChangedEventHandler Implements Editor.IEditorView.IsDirtyChanged
    Public Event NotifyRefresh As Editor.IEditorView.NotifyRefreshEventHandler Implements Editor.IEditorView.NotifyRefresh
    Public Event PropertyChanged As Editor.IEditorView.PropertyChangedEventHandler Implements Editor.IEditorView.PropertyChanged
    Public Event EditorInitialized As Editor.IEditorView.AfterEditorInitializedEventHandler Implements Editor.IEditorView.AfterEditorInitialized
    Public Event DisplayAlternateView As IDisplayAlternateView.DisplayAlternateViewEventHandler Implements IDisplayAlternateView.DisplayAlternateView
    Public Event AfterViewDisplayed As IDisplayAlternateView.AfterViewDisplayedEventHandler Implements IDisplayAlternateView.AfterViewDisplayed
    ''' <summary>
    ''' Declared WithEvents so that AfterExecute of whichever collection is assigned reaches
    ''' _commands_AfterExecute.
    ''' </summary>
    Private WithEvents _commands As CommandCollection = Nothing
    Private _isDirty As Boolean = False
    ''' <summary>
    ''' Set when a cell edit begins; nothing in this class clears it, so resetting it is left to
    ''' callers through IsCurrentTableDirty.
    ''' </summary>
    Private _isCurrentTableDirty As Boolean = False
    Private WithEvents _spreadsheetModel As SpreadsheetModel = Nothing
    Private _displaySpreadsheetTable As DisplaySpreadsheetTable = Nothing
    ''' <summary>
    ''' Last selection reported by RangeSelectionChanged; the row properties and
    ''' GetActiveDBRangeItem read this rather than the live selection, and it is Nothing until the
    ''' first change.
    ''' </summary>
    Private _currRangeSelection As SpreadsheetGear.IRange
    Private _rowHelpIdDefault As String
    Private _rowLevelSupportStrategy As RowLevelSupportStrategy
    'because of multiple display of table: persist state of spreadsheet for certain table
    Private _lastTableDefinition As Definitions.TableDefinition
    ''' <summary>
    ''' View states keyed by TableDefinition.ID; rebuilt empty each time SpreadsheetModel is
    ''' assigned, so states never carry over between models.
    ''' </summary>
    Private _cachedViewStates As Dictionary(Of String, TableDefinitionViewState)
    ''' <summary>
    ''' WithEvents so the Opening handler can sync item enabled states with Commands.
    ''' </summary>
    Private WithEvents _contextMenuStrip As ContextMenuStrip = Nothing

    ''' <summary>
    ''' Built lazily from a CommandFactory bound to WorkbookView1 on first read; assigning a new
    ''' collection also moves the AfterExecute subscription to it.
    ''' </summary>
    Public Property Commands() As CommandCollection Implements Editor.IEditorView.Commands
        Get
            If _commands Is Nothing Then
                Dim factory As New CommandFactory(WorkbookView1)
                _commands = factory.CreateDefaultCollection
            End If
            Return _commands
        End Get
        Set(ByVal value As CommandCollection)
            _commands = value
        End Set
    End Property

    ''' <summary>
    ''' The getter also consumes a "dirty" marker left in WorkbookView1.Tag: it clears the tag and
    ''' latches _isDirty to True, so the flag stays True until it is set False.
    ''' </summary>
    Public Property IsDirty() As Boolean Implements Editor.IEditorView.IsDirty
        Get
            If WorkbookView1.Tag = "dirty" Then
                WorkbookView1.Tag = Nothing
                _isDirty = True
            End If
            Return _isDirty
        End Get
        Set(ByVal value As Boolean)
            ' Compares against the getter, which may latch the tag first; e.g. with _isDirty False
            ' and Tag "dirty", setting False gives changed True, leaves _isDirty False and still
            ' raises IsDirtyChanged.
            Dim changed As Boolean = (value <> Me.IsDirty)
            _isDirty = value
            If changed Then
                RaiseEvent IsDirtyChanged(Me, New EventArgs)
            End If
        End Set
    End Property

    Private Sub Update() Implements Editor.IObserver.Update
    End Sub

    ''' <summary>
    ''' The order matters: the outgoing table's state is captured before the new table redraws the
    ''' grid, and the restore runs afterwards so it overrides what Display left. An exception in any
    ''' step skips the rest silently, so AfterViewDisplayed is raised only when all three steps
    ''' succeed.
    ''' </summary>
    Public Sub Display(ByVal tableDefinition As Definitions.TableDefinition) Implements ISpreadsheetView.Display
        Try
            PersistLastViewState(tableDefinition)
            tableDefinition.Display(Me)
            RestoreViewState(tableDefinition)
            ' Listeners receive the table as an IAlternateView when it implements that interface,
            ' and Nothing otherwise.
            If TypeOf tableDefinition Is IAlternateView Then
                RaiseEvent AfterViewDisplayed(Me, New DisplayEventArgs(CType(tableDefinition, IAlternateView)))
            Else
                RaiseEvent AfterViewDisplayed(Me, New DisplayEventArgs(Nothing))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Snapshots the current grid under the previous table's ID, records the incoming table as the
    ''' last one, and moves the selection to the first cell of the active sheet's used range so the
    ''' new table does not start with the old selection.
    ''' </summary>
    Private Sub PersistLastViewState(ByVal tableDefinition As Definitions.TableDefinition)
        If Not _lastTableDefinition Is Nothing Then
            ' Dictionary.Add throws on a duplicate key, so any older snapshot for the same ID is
            ' removed first.
            If _cachedViewStates.ContainsKey(_lastTableDefinition.ID) Then _cachedViewStates.Remove(_lastTableDefinition.ID)
            _cachedViewStates.Add(_lastTableDefinition.ID, New TableDefinitionViewState(WorkbookView1))
        End If
        _lastTableDefinition = tableDefinition
        If Not (WorkbookView1.RangeSelection Is Nothing) Then
            Try
                WorkbookView1.GetLock()
                WorkbookView1.RangeSelection = WorkbookView1.ActiveWorksheet.UsedRange.Cells(0, 0)
            Catch
            Finally
                WorkbookView1.ReleaseLock()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A cached state always wins. Without one, a classic table tries its data ranges in list order
    ''' and activates the first that SetActiveRange accepts, falling back to
    ''' SetActiveRange(Nothing). Other table types, and classic tables with no data ranges, keep
    ''' whatever their Display left.
    ''' </summary>
    Private Sub RestoreViewState(ByVal tableDefinition As Definitions.TableDefinition)
        If _cachedViewStates.ContainsKey(tableDefinition.ID) Then
            _cachedViewStates(tableDefinition.ID).Display(WorkbookView1)
        Else
            If TypeOf tableDefinition Is Definitions.ClassicTableDefinition Then
                With CType(tableDefinition, Definitions.ClassicTableDefinition)
                    If Not .DataRanges Is Nothing AndAlso .DataRanges.Count > 0 Then
                        Dim success As Boolean = False
                        Dim dataRange As String
                        For Each dataRange In .DataRanges
                            success = Me.DisplaySpreadsheetTable.SetActiveRange(dataRange, 0, 0)
                            If success Then
                                Exit For
                            End If
                        Next
                        If Not success Then
                            Me.DisplaySpreadsheetTable.SetActiveRange(Nothing)
                        End If
                    End If
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Assigning a model drops the display helper, the view-state cache and the last table, then
    ''' binds the model's internal workbook set to the view under the lock. Because the field is
    ''' WithEvents, the AfterWorkbookLoad and PropertyChanged handlers move to the new model.
    ''' </summary>
    Private Property SpreadsheetModel() As ISpreadsheetModel Implements ISpreadsheetView.SpreadsheetModel, Editor.ISpreadsheetControl.SpreadsheetModel
        Get
            Return _spreadsheetModel
        End Get
        Set(ByVal value As ISpreadsheetModel)
            _displaySpreadsheetTable = Nothing
            _spreadsheetModel = value
            _cachedViewStates = New Dictionary(Of String, TableDefinitionViewState)
            _lastTableDefinition = Nothing
            If Not _spreadsheetModel Is Nothing Then
                Try
                    WorkbookView1.GetLock()
                    WorkbookView1.ActiveWorkbookSet = _spreadsheetModel.InternalImplementationObject
                Catch ex As Exception
                Finally
                    WorkbookView1.ReleaseLock()
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Created on demand from the current model and WorkbookView1, and Nothing while no model is
    ''' set; the model setter clears it so it is rebuilt against the new model.
    ''' </summary>
    Private Property DisplaySpreadsheetTable() As IDisplaySpreadsheetTable Implements ISpreadsheetView.DisplaySpreadsheetTable
        Get
            If _displaySpreadsheetTable Is Nothing And Not SpreadsheetModel Is Nothing Then
                _displaySpreadsheetTable = New DisplaySpreadsheetTable(SpreadsheetModel, Me.WorkbookView1)
            End If
            Return _displaySpreadsheetTable
        End Get
        Set(ByVal value As IDisplaySpreadsheetTable)
            _displaySpreadsheetTable = value
        End Set
    End Property

    ''' <summary>
    ''' Both dirty flags are set before the lock check, so an edit cancelled because of locked cells
    ''' still marks the view dirty.
    ''' </summary>
    Private Sub WorkbookView1_CellBeginEdit(ByVal sender As System.Object, ByVal e As SpreadsheetGear.Windows.Forms.CellBeginEditEventArgs) Handles WorkbookView1.CellBeginEdit
        Try
            IsDirty = True
            IsCurrentTableDirty = True
            If LockedCellsInCurrentSelection() Then
                e.Cancel = True
            End If
        Catch
        End Try
    End Sub

    Public Property IsCurrentTableDirty() As Boolean Implements ISpreadsheetView.IsCurrentTableDirty
        Get
            Return _isCurrentTableDirty
        End Get
        Set(ByVal value As Boolean)
            _isCurrentTableDirty = value
        End Set
    End Property

    Public Sub test()
        WorkbookView1.Cut()
    End Sub

    ''' <summary>
    ''' Tells observers of the model's current workbook that a cell edit finished, tagged
    ''' "CellEndEdit".
    ''' </summary>
    Private Sub WorkbookView1_CellEndEdit(ByVal sender As System.Object, ByVal e As SpreadsheetGear.Windows.Forms.CellEndEditEventArgs) Handles WorkbookView1.CellEndEdit
        _spreadsheetModel.CurrentWorkbook.OnUpdate(Me, New NotifyObserverEventArgs("CellEndEdit", Nothing))
    End Sub

    ''' <summary>
    ''' F6 is swallowed and F3 runs displayFormulaMessageBox. Delete, Ctrl+X and Ctrl+V are
    ''' suppressed when the selection holds locked cells of a protected table, and Ctrl+D and Ctrl+R
    ''' run fillDown and fillRight. A missing command ID throws inside the Try and the key is then
    ''' left as handled so far.
    ''' </summary>
    Private Sub WorkbookView1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles WorkbookView1.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.F6
                    e.Handled = True
                Case Keys.F3
                    e.Handled = True
                    Commands("displayFormulaMessageBox").Execute()
                Case Keys.Delete
                    If LockedCellsInCurrentSelection() Then
                        e.SuppressKeyPress = True
                    End If
                Case Keys.X, Keys.V
                    If e.Control Then
                        If LockedCellsInCurrentSelection() Then
                            e.SuppressKeyPress = True
                        End If
                    End If
                Case Keys.D
                    If e.Control Then
                        e.Handled = True
                        Commands("fillDown").Execute()
                    End If
                Case Keys.R
                    If e.Control Then
                        e.Handled = True
                        Commands("fillRight").Execute()
                    End If
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Caches the new selection before raising SelectionChange, so handlers that read RowIndex,
    ''' RowLabel or RowHelpID already see it.
    ''' </summary>
    Private Sub WorkbookView1_RangeSelectionChanged(ByVal sender As System.Object, ByVal e As SpreadsheetGear.Windows.Forms.RangeSelectionChangedEventArgs) Handles WorkbookView1.RangeSelectionChanged
        Try
            _currRangeSelection = e.RangeSelection
            RaiseEvent SelectionChange(Me)
        Catch
        End Try
    End Sub

    Public Sub NavigationHandler(ByVal Sender As Object, ByVal EventArgs As Views.NavigationEventArgs) Implements INavigationObserver.NavigationHandler
    End Sub

    ''' <summary>
    ''' Only announces the request; the actual saving is done by NotifySave handlers.
    ''' </summary>
    Public Sub Save() Implements Editor.IEditorView.Save
        RaiseEvent NotifySave(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' The setter copies the menu onto the inner WorkbookView so right-clicks in the grid show it
    ''' too, and keeps it in the WithEvents field for the Opening handler.
    ''' </summary>
    Public Overrides Property ContextMenuStrip() As System.Windows.Forms.ContextMenuStrip
        Get
            Return MyBase.ContextMenuStrip
        End Get
        Set(ByVal value As System.Windows.Forms.ContextMenuStrip)
            MyBase.ContextMenuStrip = value
            Me.WorkbookView1.ContextMenuStrip = value
            _contextMenuStrip = value
        End Set
    End Property

    ''' <summary>
    ''' Only TableDefinition views are shown and other alternate views are ignored.
    ''' DisplayAlternateView handlers can take over by setting Handled; otherwise the table goes
    ''' through the normal Display path.
    ''' </summary>
    Public Sub Display(ByVal alternateView As Views.AlternateViews.IAlternateView) Implements Views.AlternateViews.IDisplayAlternateView.Display
        If TypeOf alternateView Is TableDefinition Then
            Dim handledEA As System.ComponentModel.HandledEventArgs = New System.ComponentModel.HandledEventArgs
            RaiseEvent DisplayAlternateView(alternateView, handledEA)
            If Not handledEA.Handled Then
                Display(CType(alternateView, Definitions.TableDefinition))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks the row strategy for a help ID for the cached selection and falls back to
    ''' RowHelpIdDefault when no strategy is set or it returns Nothing.
    ''' </summary>
    Public ReadOnly Property RowHelpID() As String Implements ISpreadsheetView.RowHelpID
        Get
            If _rowLevelSupportStrategy Is Nothing Then
                Return _rowHelpIdDefault
            End If
            Dim helpId As String = _rowLevelSupportStrategy.GetRowHelpID(_currRangeSelection)
            If Not helpId Is Nothing Then Return helpId
            Return _rowHelpIdDefault
        End Get
    End Property

    ''' <summary>
    ''' Reads the text of the selected row at the display range's first column. For example, a
    ''' selection on row index 11 with the display range starting at column C (index 2) reads row
    ''' 11, column C. If the display helper is missing or is not a DisplaySpreadsheetTable, column 0
    ''' is used. An error in the lookup returns Nothing.
    ''' </summary>
    Public ReadOnly Property RowLabel() As String Implements ISpreadsheetView.RowLabel
        Get
            If _currRangeSelection Is Nothing Then Return Nothing
            Dim columnLabel As String
            Dim result As String = Nothing
            Try
                WorkbookView1.GetLock()
                Dim col As Integer = 0
                Try
                    col = CType(Me.DisplaySpreadsheetTable, DisplaySpreadsheetTable).DisplayRange.Column
                Catch
                End Try
                columnLabel = _currRangeSelection(0, 0).EntireRow(0, col).Text
            Catch ex As Exception
                Return result
            Finally
                WorkbookView1.ReleaseLock()
            End Try
            Return columnLabel
        End Get
    End Property

    ''' <summary>
    ''' Zero-based row of the cached selection's top-left cell, or -1 before any selection has been
    ''' seen.
    ''' </summary>
    Public ReadOnly Property RowIndex() As Integer Implements ISpreadsheetView.RowIndex
        Get
            If _currRangeSelection Is Nothing Then Return -1
            Return _currRangeSelection.Row
        End Get
    End Property

    Public Property RowHelpIdDefault() As String Implements ISpreadsheetView.RowHelpIdDefault
        Get
            Return _rowHelpIdDefault
        End Get
        Set(ByVal value As String)
            _rowHelpIdDefault = value
        End Set
    End Property

    ''' <summary>
    ''' Typed Object at the interface; the value is meant to come from
    ''' CreateRowLevelSupportStrategy.
    ''' </summary>
    Public Property RowLevelSupportStrategy() As Object Implements ISpreadsheetView.RowLevelSupportStrategy
        Get
            Return _rowLevelSupportStrategy
        End Get
        Set(ByVal value As Object)
            _rowLevelSupportStrategy = value
        End Set
    End Property

    Public Property LastTableDefinition() As Definitions.TableDefinition Implements ISpreadsheetView.LastTableDefinition
        Get
            Return _lastTableDefinition
        End Get
        Set(ByVal value As Definitions.TableDefinition)
            _lastTableDefinition = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing when no strategy is set or the strategy gives no rule for the cached selection.
    ''' </summary>
    Public ReadOnly Property RowInsertRule() As System.String Implements ISpreadsheetView.RowInsertRule
        Get
            If _rowLevelSupportStrategy Is Nothing Then Return Nothing
            Dim insertRule As String = _rowLevelSupportStrategy.GetInsertRule(_currRangeSelection)
            If Not insertRule Is Nothing Then Return insertRule
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The two arguments are the column indexes that the strategy reads help IDs and insert rules
    ''' from.
    ''' </summary>
    Public Function CreateRowLevelSupportStrategy(ByVal helpColumn As Integer, ByVal insertRuleColumn As Integer) As Object Implements ISpreadsheetView.CreateRowLevelSupportStrategy
        Return New RowLevelSupportStrategy(helpColumn, insertRuleColumn)
    End Function

    ''' <summary>
    ''' Scans the workbook's defined names in collection order and takes the first whose name starts
    ''' with "db_" and whose range intersects the cached selection. It then fetches that name's
    ''' RangeItem from the model's current workbook. Returns Nothing when there is no selection, no
    ''' match or any error.
    ''' </summary>
    Public Function GetActiveDBRangeItem() As RangeItem Implements ISpreadsheetView.GetActiveDBRangeItem
        Dim rangeItem As RangeItem = Nothing
        If Not _currRangeSelection Is Nothing Then
            Try
                WorkbookView1.GetLock()
                Dim sgName As SpreadsheetGear.IName
                Dim nameRange As SpreadsheetGear.IRange
                Dim currentRange As SpreadsheetGear.IRange = WorkbookView1.RangeSelection
                For Each sgName In WorkbookView1.ActiveWorkbook.Names
                    If sgName.Name.StartsWith("db_") Then
                        nameRange = sgName.RefersToRange
                        If Not nameRange Is Nothing AndAlso Not (nameRange.Intersect(_currRangeSelection) Is Nothing) Then
                            rangeItem = _spreadsheetModel.CurrentWorkbook.GetRangeItem(sgName.Name, False)
                            Exit For
                        End If
                    End If
                Next sgName
                currentRange = Nothing
            Catch
            Finally
                WorkbookView1.ReleaseLock()
            End Try
        End If
        Return rangeItem
    End Function

    ''' <summary>
    ''' Runs just before the menu shows: each top-level item, and one level of dropdown items, whose
    ''' Tag matches a command ID takes that command's Enabled state. Untagged items, unknown tags
    ''' and deeper submenus are left as they are.
    ''' </summary>
    Private Sub _contextMenuStrip_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _contextMenuStrip.Opening
        Dim item As ToolStripItem
        Dim subItem As ToolStripItem
        For Each item In _contextMenuStrip.Items
            If Not item.Tag Is Nothing Then
                If Commands.Contains(item.Tag) Then
                    item.Enabled = Commands(item.Tag.ToString()).Enabled
                End If
            End If
            If TypeOf item Is ToolStripMenuItem Then
                With CType(item, ToolStripMenuItem)
                    For Each subItem In .DropDownItems
                        If Not subItem.Tag Is Nothing AndAlso Commands.Contains(subItem.Tag) Then
                            subItem.Enabled = Commands(subItem.Tag.ToString).Enabled
                        End If
                    Next
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a SpreadsheetGear-specific state from the interface values and applies it at once;
    ''' the per-table cache is not updated.
    ''' </summary>
    Public Sub SetTableDefinitionViewState(ByVal tableDefViewState As Definitions.ITableDefinitionViewState) Implements ISpreadsheetView.SetTableDefinitionViewState
        Dim SSGViewState As New TableDefinitionViewState(tableDefViewState.ActivePaneIndex, tableDefViewState.ScrollColumn, tableDefViewState.ScrollRow, tableDefViewState.Address)
        SSGViewState.Display(WorkbookView1)
    End Sub

    ''' <summary>
    ''' Snapshot of the grid as it is now, in the same form PersistLastViewState caches.
    ''' </summary>
    Function GetTableDefinitionViewState() As Definitions.ITableDefinitionViewState Implements ISpreadsheetView.GetTableDefinitionViewState
        Return New TableDefinitionViewState(WorkbookView1)
    End Function

    ''' <summary>
    ''' Relays navigation from the editor to this view's Navigate listeners, passing the original
    ''' sender.
    ''' </summary>
    Public Sub OnNavigate(ByVal Sender As System.Object, ByVal e As Renvetro.Views.NavigationEventArgs) Implements Editor.IEditorView.OnNavigate
        RaiseEvent Navigate(Sender, e)
    End Sub

    ''' <summary>
    ''' Checks only when the last displayed table has Protection on, scanning the live selection
    ''' cell by cell and stopping at the first locked one. It shows the explanatory message box
    ''' itself, so callers only need to cancel. An error during the scan returns whatever had been
    ''' found so far.
    ''' </summary>
    Private Function LockedCellsInCurrentSelection() As Boolean
        Dim isLocked As Boolean = False
        If Not LastTableDefinition Is Nothing Then
            If (LastTableDefinition.Protection) Then
                Try
                    WorkbookView1.GetLock()
                    Dim sgRange As SpreadsheetGear.IRange
                    For Each sgRange In WorkbookView1.RangeSelection.Cells
                        If sgRange.Locked Then
                            isLocked = True
                            Exit For
                        End If
                    Next sgRange
                Catch
                Finally
                    WorkbookView1.ReleaseLock()
                End Try
            End If
        End If
        If isLocked Then
            MsgBox("There are locked cells in your current selection that prevents this table command from taking place.", MsgBoxStyle.Information, "Table command not allowed")
        End If
        Return isLocked
    End Function

    ''' <summary>
    ''' Listeners are notified only after the base repaint has been requested.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RaiseEvent NotifyRefresh(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' The getter reads without taking the lock; only the setter locks the view.
    ''' </summary>
    Property ShowGridlines() As Boolean Implements ISpreadsheetView.ShowGridlines
        Get
            ShowGridlines = WorkbookView1.ActiveWorksheetWindowInfo.DisplayGridlines
        End Get
        Set(ByVal value As Boolean)
            Try
                WorkbookView1.GetLock()
                WorkbookView1.ActiveWorksheetWindowInfo.DisplayGridlines = value
            Catch
            Finally
                WorkbookView1.ReleaseLock()
            End Try
        End Set
    End Property

    Property ShowHeadings() As Boolean Implements ISpreadsheetView.ShowHeadings
        Get
            ShowHeadings = WorkbookView1.ActiveWorksheetWindowInfo.DisplayHeadings
        End Get
        Set(ByVal value As Boolean)
            ' Skips the change when the view has no active worksheet window.
            Try
                WorkbookView1.GetLock()
                If Not WorkbookView1.ActiveWorksheetWindowInfo Is Nothing Then
                    WorkbookView1.ActiveWorksheetWindowInfo.DisplayHeadings = value
                End If
            Catch
            Finally
                WorkbookView1.ReleaseLock()
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Detaches the view from the old workbook under the lock first, then re-runs the
    ''' SpreadsheetModel setter with the sender, which resets the caches and binds the new workbook
    ''' set. NotifyRefresh then asks listeners to redisplay; the sender must therefore be an
    ''' ISpreadsheetModel.
    ''' </summary>
    Private Sub _spredsheetModel_AfterWorkbookLoad(ByVal sender As Object, ByVal e As EventArgs) Handles _spreadsheetModel.AfterWorkbookLoad
        Try
            With WorkbookView1
                .GetLock()
                .DisplayReference = ""
                .ActiveWorkbookSet = Nothing
                .ActiveWorkbook = Nothing
            End With
        Catch
        Finally
            WorkbookView1.ReleaseLock()
        End Try
        SpreadsheetModel = sender
        RaiseEvent NotifyRefresh(sender, e)
    End Sub


    ''' <summary>
    ''' Mirrors workbook display settings onto the grid; the sender is cast to IWorkbook.
    ''' UseFreezePanes acts only while a reference is displayed: turning it on asks listeners for a
    ''' full refresh, while turning it off clears freeze panes directly.
    ''' </summary>
    Private Sub _spreadsheetModel_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _spreadsheetModel.PropertyChanged
        Select Case e.PropertyName
            Case "ShowHeadings"
                Me.ShowHeadings = CType(sender, IWorkbook).ShowHeadings
            Case "ShowGridlines"
                Me.ShowGridlines = CType(sender, IWorkbook).ShowGridlines
            Case "UseFreezePanes"
                If WorkbookView1.DisplayReference <> "" Then
                    If CType(sender, IWorkbook).UseFreezePanes Then
                        RaiseEvent NotifyRefresh(sender, e)
                    Else
                        Me.DisplaySpreadsheetTable.FreezePanes = False
                    End If
                End If
        End Select
    End Sub


    Public ReadOnly Property WorkbookView() As SpreadsheetGear.Windows.Forms.WorkbookView Implements Editor.ISpreadsheetControl.WorkbookView
        Get
            Return Me.WorkbookView1
        End Get
    End Property

    ''' <summary>
    ''' Relays property changes, including the command notifications from _commands_AfterExecute, to
    ''' this view's PropertyChanged listeners.
    ''' </summary>
    Public Sub OnPropertyChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements Editor.IEditorView.OnPropertyChanged
        RaiseEvent PropertyChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Rewrites SpreadsheetGear's error prompts: a message containing "invalid formula" (compared
    ''' in lower case) gets the formula prompt, and every other error is shown as the locked-cells
    ''' prompt.
    ''' </summary>
    Private Sub WorkbookView1_ShowError(ByVal sender As System.Object, ByVal e As SpreadsheetGear.Windows.Forms.ShowErrorEventArgs) Handles WorkbookView1.ShowError
        If e.Message.ToLower.Contains("invalid formula") Then
            e.Caption = "Invalid Formula"
            e.Message = "Please correct your formula or press the ESC key."
        Else
            e.Caption = "Table command not allowed"
            e.Message = "There are locked cells in your current selection that prevents this table command from taking place."
        End If
    End Sub

    ''' <summary>
    ''' After any command runs, raises PropertyChanged with the command's ID as the property name so
    ''' listeners can refresh state tied to that command.
    ''' </summary>
    Private Sub _commands_AfterExecute(ByVal sender As Object, ByVal e As Views.CommandEventArgs) Handles _commands.AfterExecute
        OnPropertyChanged(sender, New System.ComponentModel.PropertyChangedEventArgs(e.Command.ID))
    End Sub
End Class
End Namespace
