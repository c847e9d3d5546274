' Connects a spreadsheet-style editor view to a table data manager and a spreadsheet model, so
' that choosing a table item shows its table definition and sets up the table commands for it.
' Data flows from the Item setter through DisplayTableView, which fetches a definition from the
' manager's TableDefinitions and hands it to the view's Display. The last alternate-view
' definition shown is kept in a shared cache. Refreshes reuse it, and setting updates clear it.
' The TableDataManager setter loads workbook data at once and relies on a SpreadsheetModel, and
' the Item setter needs TableDefinitions to be reachable through that manager. Save writes through
' the manager and then clears the view's dirty flag.
Imports Renvetro.Editor
Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Tables.Definitions
Imports Renvetro.Views
Imports Renvetro.Data.Fenbetix.Windows.Forms
Imports Renvetro.Data.Sections.Windows.Forms
Imports Renvetro.Tables.Windows.Forms
Imports Renvetro.Fact
Imports Renvetro.Tables
Namespace Renvetro.Core.Editor.Tables

<System.CLSCompliant(False)> _
Partial Public Class TableEditorController
    Inherits EditorController

    ''' <summary>
    ''' The editor view itself, cast to IDisplayTable in the EditorView setter; every table drawn by
    ''' DisplayTableView goes through it.
    ''' </summary>
    Private _displayTable As IDisplayTable


    ''' <summary>
    ''' Declared WithEvents so the ProgressChanged handler follows whichever model is assigned;
    ''' Refresh is wired by hand in the SpreadsheetModel setter.
    ''' </summary>
    Private WithEvents _spreadsheetModel As ISpreadsheetModel
    ''' <summary>
    ''' The current item cast to TableItem; its IsUserAdded and PrintArea drive how the row, column
    ''' and print-area commands are set up.
    ''' </summary>
    Private WithEvents _tableItem As TableItem
    Private _tableDataManager As TableDataManager
    Private _tableSettingsWrapper As TableSettingsWrapper

    ''' <summary>
    ''' The editor view cast to IDisplayAlternateView; its DisplayAlternateView event is handled
    ''' near the end of the class.
    ''' </summary>
    Private WithEvents _displayAlternateView As AlternateViews.IDisplayAlternateView

    ''' <summary>
    ''' Last definition shown that implements IAlternateView; reused while its AlernateViewGroupID
    ''' equals the current item ID, replaced or cleared on every display, and cleared by
    ''' NotifySettingUpdate.
    ''' </summary>
    Private _cachedAlternateViewDefinition As AlternateViews.IAlternateView

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal view As IEditorView)
        MyBase.New(view)
    End Sub

    Public Sub New(ByVal view As IEditorView, ByVal spreadsheetModel As ISpreadsheetModel)
        MyBase.New(view)
        ' Assigning through the property rather than the field runs its save, dispose, Refresh
        ' wiring and settings load.
        Me.SpreadsheetModel = spreadsheetModel
    End Sub


    'next statement gets fired when the EditorView is set
    Public Overrides Property EditorView() As IEditorView
        Get
            Return MyBase.EditorView
        End Get

        Set(ByVal value As IEditorView)
            ' The old view is unhooked before it is replaced, so it can no longer push selection
            ' changes into this controller.
            If Not MyBase.EditorView Is Nothing Then
                RemoveHandler MyBase.EditorView.SelectionChange, AddressOf NotifySelectionChange
            End If
            MyBase.EditorView = value

            ' Removing before adding keeps exactly one subscription even when the same view is
            ' assigned twice.
            RemoveHandler value.SelectionChange, AddressOf NotifySelectionChange
            AddHandler value.SelectionChange, AddressOf NotifySelectionChange
            'By declaring the Subclass of the data as types that implement a Interface
            'rather than Cast required by localize it makes a more decooupled system
            Me._displayTable = CType(value, IDisplayTable)
            ' Both casts require the view to implement IDisplayTable and IDisplayAlternateView, or
            ' CType throws; assigning the WithEvents field also moves the DisplayAlternateView
            ' handler to the new view.
            Me._displayAlternateView = CType(value, AlternateViews.IDisplayAlternateView)

            ' A model set before the view is pushed to it here, and the SpreadsheetModel setter
            ' does the reverse, so the two match whatever order they are assigned in.
            If Not Me.SpreadsheetModel Is Nothing Then
                CType(Me.EditorView, ISpreadsheetView).SpreadsheetModel = Me.SpreadsheetModel
            End If

        End Set
    End Property
    ''' <summary>
    '''  '******IMPORTANT
    '''     set the related table data manager first 
    '''      Also the contentModel Must be set Before calling load data
    ''' </summary>
    Public Property TableDataManager() As TableDataManager  'Might not need if the SelectedTables can determine it self
        Get

            Return _tableDataManager

        End Get
        Set(ByVal value As TableDataManager)
            ' The old manager is disposed only when a different instance arrives; reassigning the
            ' same instance keeps it and just reloads its data.
            If Not _tableDataManager Is Nothing AndAlso Not _tableDataManager Is value Then
                _tableDataManager.Dispose()
                _tableDataManager = Nothing
            End If
            _tableDataManager = value

            ' A manager without its own model borrows the controller's, which is why
            ' SpreadsheetModel must be set first.
            If Me._tableDataManager.SpreadsheetModel Is Nothing Then
                Me._tableDataManager.SpreadsheetModel = Me.SpreadsheetModel
            End If
            ' Remove then Add leaves a single NotifySettingUpdate handler on the workbook, however
            ' often the manager is assigned.
            RemoveHandler Me._tableDataManager.SpreadsheetModel.CurrentWorkbook.SettingUpdate, AddressOf NotifySettingUpdate

            AddHandler Me._tableDataManager.SpreadsheetModel.CurrentWorkbook.SettingUpdate, AddressOf NotifySettingUpdate

            ' Workbook data is reloaded on every assignment, including a reassignment of the same
            ' manager.
            Me._tableDataManager.WorkbookLoadTableData()

        End Set
    End Property


    Private Sub ApplyEditorChangesToTableItemObject()
    End Sub


    ''' <summary>
    ''' Changes flagged SpreadSheetView.IsCurrentTableDirtyTrue and set currentTableYearId
    '''  its possible to make a change to the table and change the currency type before switching year
    ''' the control changes its selected year on preVable change. 
    ''' so when new table is selected it sets the IsDrity equal to the current value of UsedChanged 
    ''' in property WorkingTableController.AddTableDefinitions(string key) that flag is reset.
    ''' so the change is lost. solution only change false to true;
    ''' </summary>
    Private Sub UpdateTableIsDirtyFlags()
        ' Without an item there is no definition ID to mark.
        If Me.Item Is Nothing Then
            Return
        End If

        ' The view flag is consumed here: once copied to the definition it is reset, so the next
        ' table starts with a clean view flag while the definition stays marked.
        If CType(Me.EditorView, ISpreadsheetView).IsCurrentTableDirty = True Then
            ' Lookup by the item's ID; the definition must be present in TableDefinitions for this
            ' to succeed.
            Dim tableDef As TableDefinition = TableDefinitions(Me.Item.ID)
            'need to decide if we want this flag
            tableDef.IsDirty = True
            CType(Me.EditorView, ISpreadsheetView).IsCurrentTableDirty = False
        End If

    End Sub

    ''' <summary>
    ''' set data required by view
    ''' </summary>
    Public Overrides Property Item() As IDataItem
        Get
            Return MyBase.Item
        End Get
        Set(ByVal value As IDataItem)

            ' Settings are loaded before the item changes; this only needs ContentModel and
            ' SpreadsheetModel, and does nothing if a wrapper already exists.
            LoadTableSettingsWrapper()

            MyBase.Item = value

            ' CType throws if the item is not a TableItem; Nothing passes the cast and
            ' DisplayTableView then returns early.
            Me._tableItem = CType(value, TableItem)
            DisplayTableView(Me._tableItem)

            ' An exception anywhere in this block is passed on to the caller.
            Try
                ' Each command is set up only when the collection holds it; reading Commands also
                ' adds the forecaster command and re-wires event handlers.
                If Me.Commands.Contains("properties") Then
                    Dim propertiesCommand As PropertiesCommand = CType(Me.Commands("properties"), PropertiesCommand)
                    If Not propertiesCommand.InternalCommands.Contains("sections") Then
                        ' The sections command is added once to the properties command and built
                        ' from the current ContentModel.
                        propertiesCommand.InternalCommands.Add(New Renvetro.Data.Sections.Windows.Forms.SectionsCommand(Me.ContentModel))
                    End If
                End If

                If Me.Commands.Contains("formulaBackstep") Then
                    Dim backstepCommand As FormulaBackstepCommand = CType(Me.Commands("formulaBackstep"), FormulaBackstepCommand)
                    ' The backstep command is told which table it works on.
                    backstepCommand.TableID = value.ID
                End If


                If Me.Commands.Contains("insertRows") Then
                    Dim insertCommand As Renvetro.Tables.Windows.Forms.InsertCommand = CType(Me.Commands("insertRows"), Renvetro.Tables.Windows.Forms.InsertCommand)

                    ' Classic definitions supply the insert-rule and duplicate-insert columns; any
                    ' other definition type sets InsertRuleColumn to 0.
                    If TypeOf TableDefinitions(value.ID) Is Renvetro.Tables.Definitions.ClassicTableDefinition Then
                        Dim tableDef As Renvetro.Tables.Definitions.ClassicTableDefinition = CType(TableDefinitions(value.ID), Renvetro.Tables.Definitions.ClassicTableDefinition)
                        insertCommand.InsertRuleColumn = tableDef.InsertRulesCol
                        insertCommand.DuplicateInsertColumn = tableDef.DuplicateInsertCol
                        tableDef = Nothing
                    Else
                        insertCommand.InsertRuleColumn = 0
                    End If

                    ' The item's IsUserAdded flag is passed to the insert command.
                    insertCommand.IsUserAdded = Me._tableItem.IsUserAdded

                End If
                If Me.Commands.Contains("deleteRows") Then


                    Dim deleteCommand As Renvetro.Tables.Windows.Forms.DeleteCommand = CType(Me.Commands("deleteRows"), Renvetro.Tables.Windows.Forms.DeleteCommand)

                    ' Row deletion reads the same columns from a classic definition as row
                    ' insertion does.
                    If TypeOf TableDefinitions(value.ID) Is Renvetro.Tables.Definitions.ClassicTableDefinition Then
                        Dim tableDef As Renvetro.Tables.Definitions.ClassicTableDefinition = CType(TableDefinitions(value.ID), Renvetro.Tables.Definitions.ClassicTableDefinition)
                        deleteCommand.InsertRuleColumn = tableDef.InsertRulesCol
                        deleteCommand.DuplicateInsertColumn = tableDef.DuplicateInsertCol
                        tableDef = Nothing
                    Else
                        deleteCommand.InsertRuleColumn = 0
                    End If

                    deleteCommand.IsUserAdded = Me._tableItem.IsUserAdded

                End If

                ' Column deletion receives only the user-added flag, not the insert-rule columns.
                If Me.Commands.Contains("deleteColumns") Then
                    Dim deleteColumnsCommand As Renvetro.Tables.Windows.Forms.DeleteCommand = CType(Me.Commands("deleteColumns"), Renvetro.Tables.Windows.Forms.DeleteCommand)

                    deleteColumnsCommand.IsUserAdded = Me._tableItem.IsUserAdded

                End If

                If Me.Commands.Contains("formulaResetTable") Then
                    Dim resetCommand As Renvetro.Tables.Windows.Forms.FormulaResetCommand = CType(Me.Commands("formulaResetTable"), Renvetro.Tables.Windows.Forms.FormulaResetCommand)
                    ' Table, row and cell reset commands all get the classic definition's
                    ' FormulaResets, or Nothing for other definition types.
                    If TypeOf TableDefinitions(value.ID) Is Renvetro.Tables.Definitions.ClassicTableDefinition Then
                        Dim tableDef As Renvetro.Tables.Definitions.ClassicTableDefinition = CType(TableDefinitions(value.ID), Renvetro.Tables.Definitions.ClassicTableDefinition)
                        resetCommand.FormulaResets = tableDef.FormulaResets
                        tableDef = Nothing
                    Else
                        resetCommand.FormulaResets = Nothing
                    End If
                End If
                If Me.Commands.Contains("formulaResetRow") Then
                    Dim resetCommand As Renvetro.Tables.Windows.Forms.FormulaResetCommand = CType(Me.Commands("formulaResetRow"), Renvetro.Tables.Windows.Forms.FormulaResetCommand)
                    If TypeOf TableDefinitions(value.ID) Is Renvetro.Tables.Definitions.ClassicTableDefinition Then
                        Dim tableDef As Renvetro.Tables.Definitions.ClassicTableDefinition = CType(TableDefinitions(value.ID), Renvetro.Tables.Definitions.ClassicTableDefinition)
                        resetCommand.FormulaResets = tableDef.FormulaResets
                        tableDef = Nothing
                    Else
                        resetCommand.FormulaResets = Nothing
                    End If
                End If
                If Me.Commands.Contains("formulaResetCell") Then
                    Dim resetCommand As Renvetro.Tables.Windows.Forms.FormulaResetCommand = CType(Me.Commands("formulaResetCell"), Renvetro.Tables.Windows.Forms.FormulaResetCommand)
                    If TypeOf TableDefinitions(value.ID) Is Renvetro.Tables.Definitions.ClassicTableDefinition Then
                        Dim tableDef As Renvetro.Tables.Definitions.ClassicTableDefinition = CType(TableDefinitions(value.ID), Renvetro.Tables.Definitions.ClassicTableDefinition)
                        resetCommand.FormulaResets = tableDef.FormulaResets
                        tableDef = Nothing
                    Else
                        resetCommand.FormulaResets = Nothing
                    End If
                End If
                ' Print-area commands are enabled only for user-added tables. For example,
                ' IsUserAdded True enables the command and copies the item's PrintArea, while
                ' False disables it and sets PrintArea to Nothing.
                If Me.Commands.Contains("showPrintArea") Then
                    Dim resetCommand As Renvetro.Tables.Windows.Forms.PrintAreaCommand = CType(Me.Commands("showPrintArea"), Renvetro.Tables.Windows.Forms.PrintAreaCommand)
                    resetCommand.PrintAreaCommandEnabled = Me._tableItem.IsUserAdded
                    If Me._tableItem.IsUserAdded Then
                        resetCommand.PrintArea = Me._tableItem.PrintArea
                    Else
                        'PrintAreaCommand.PrintArea should equal null when its disabled
                        resetCommand.PrintArea = Nothing
                    End If
                End If
                ' Same enable-and-copy rule as for showPrintArea.
                If Me.Commands.Contains("setPrintArea") Then
                    Dim resetCommand As Renvetro.Tables.Windows.Forms.PrintAreaCommand = CType(Me.Commands("setPrintArea"), Renvetro.Tables.Windows.Forms.PrintAreaCommand)
                    resetCommand.PrintAreaCommandEnabled = Me._tableItem.IsUserAdded
                    If Me._tableItem.IsUserAdded Then
                        resetCommand.PrintArea = Me._tableItem.PrintArea
                    Else
                        'PrintAreaCommand.PrintArea should equal null when its disabled
                        resetCommand.PrintArea = Nothing
                    End If
                End If
                ' Same rule again, so all three print-area commands always agree on enabled state.
                If Me.Commands.Contains("clearPrintArea") Then
                    Dim resetCommand As Renvetro.Tables.Windows.Forms.PrintAreaCommand = CType(Me.Commands("clearPrintArea"), Renvetro.Tables.Windows.Forms.PrintAreaCommand)
                    resetCommand.PrintAreaCommandEnabled = Me._tableItem.IsUserAdded
                    If Me._tableItem.IsUserAdded Then
                        resetCommand.PrintArea = Me._tableItem.PrintArea
                    Else

                        'PrintAreaCommand.PrintArea should equal null when its disabled
                        resetCommand.PrintArea = Nothing
                    End If
                End If

            Catch ex As Exception
                ' A bare Throw rethrows with the original stack trace.
                Throw
            End Try


        End Set
    End Property


    ''' <summary>
    ''' Item overload: lets the manager check for a user-defined table first, then displays by the
    ''' item's ID.
    ''' </summary>
    Private Sub DisplayTableView(ByVal tableItem As TableItem)

        If tableItem Is Nothing Then
            Return
        End If

        ' Without a manager the check is skipped and display still goes ahead.
        If Not Me.TableDataManager Is Nothing Then
            Me.TableDataManager.CheckForUserDefinedTable(tableItem)
        End If

        Me.DisplayTableView(tableItem.ID, Nothing)

    End Sub


    ''' <summary>
    ''' An explicit definition wins. Otherwise the cached alternate view is used if its group ID
    ''' matches the current item, else the definition is looked up by key. For example, with item
    ''' "T1" and a cached view whose group ID is "T1", the alternate view is redisplayed instead of
    ''' T1's own definition.
    ''' </summary>
    Private Sub DisplayTableView(ByVal key As String, Optional ByVal tableDef As TableDefinition = Nothing)

        Try
            If tableDef Is Nothing Then
                If Not _tableItem Is Nothing AndAlso Not Me._cachedAlternateViewDefinition Is Nothing AndAlso _tableItem.ID = _cachedAlternateViewDefinition.AlernateViewGroupID Then
                    tableDef = CType(Me._cachedAlternateViewDefinition, TableDefinition)
                Else
                    tableDef = Me.TableDefinitions(key)
                End If

            End If
            ' The cache follows every display: an alternate view is stored, and any other
            ' definition clears it, which ends alternate-view reuse for later refreshes.
            If TypeOf tableDef Is AlternateViews.IAlternateView Then
                Me._cachedAlternateViewDefinition = CType(tableDef, AlternateViews.IAlternateView)
            Else
                Me._cachedAlternateViewDefinition = Nothing
            End If
            _displayTable.Display(tableDef)

        Catch ex As Exception
            ' Any failure, including one raised by Display, surfaces as this message with the
            ' original as the inner exception.
            Throw New Exception("TableDefinition not defined for table " & key, ex)
        End Try


    End Sub

    ''' <summary>
    ''' Nothing when no TableDataManager is set; otherwise the manager's own collection.
    ''' </summary>
    Public ReadOnly Property TableDefinitions() As TableDefinitions
        Get

            If Not Me.TableDataManager Is Nothing Then
                Return Me.TableDataManager.TableDefinitions


            End If

            Return Nothing
        End Get

    End Property


    Public Property SpreadsheetModel() As ISpreadsheetModel
        Get
            Return Me._spreadsheetModel
        End Get
        Set(ByVal value As ISpreadsheetModel)
            Try
                ' Pending changes are saved against the old model before it is disposed. If this
                ' throws, the Catch below skips the rest of the switch.
                Me.Save()  'im not sure if i want to save on the switching of a SpreadsheetModel
                'its null when called the first time
                Me.TableSettingsWrapper = Nothing
                ' The old model is disposed only when a different one replaces it. A manager still
                ' bound to some other model is disposed with it, unless it already uses the
                ' incoming model.
                If Not Me._spreadsheetModel Is Nothing AndAlso Not Me._spreadsheetModel Is value Then

                    CType(Me._spreadsheetModel, IDisposable).Dispose()
                    Me._spreadsheetModel = Nothing
                    'quark control in SpreasheetModel disposing so reSpreadseetData is not called after disposed
                    'IF tableDataManager is Connected to a different model you must .Dispose threat it like its invalid
                    If Not _tableDataManager Is Nothing AndAlso Not _tableDataManager.SpreadsheetModel Is value Then
                        _tableDataManager.Dispose()
                        _tableDataManager = Nothing
                    End If
                End If
                ' Remove before Add keeps one NotifyRefresh handler on the model.
                Me._spreadsheetModel = value
                'if assign then setupViews assign event
                RemoveHandler Me._spreadsheetModel.Refresh, AddressOf Me.NotifyRefresh
                AddHandler Me._spreadsheetModel.Refresh, AddressOf Me.NotifyRefresh

                ' An existing view is given the new model; the EditorView setter covers the case
                ' where the view arrives later.
                If Not EditorView Is Nothing Then
                    CType(EditorView, ISpreadsheetView).SpreadsheetModel = Me._spreadsheetModel
                End If

                ' The wrapper was cleared above, so this rebuilds it and reapplies headings,
                ' gridlines, freeze panes and currency symbol to the new workbook.
                LoadTableSettingsWrapper()
            Catch ex As Exception

            End Try

        End Set
    End Property

    'noted applybusiness rules enabled through the TableDefinitionExtensions
    Public Overrides Sub Save()
        'save always Save does not check for dirty notes

        ApplyEditorChangesToTableItemObject()

        ' The dirty mark moves from the view to the definition before saving, so it is included in
        ' the full save below.
        Me.UpdateTableIsDirtyFlags()

        If Not Me.TableDataManager Is Nothing Then  ' a WorkignTable is not CurrentNOde there is No Current Node

            ' Saves the whole TableDefinitions collection, whereas SaveCurrentTableItem saves only
            ' the current table by ID.
            Me.TableDataManager.WorkbookSaveTableData(Me.TableDataManager.TableDefinitions)

        End If
        ' The view flag is cleared only when a view exists.
        If Not Me.EditorView Is Nothing Then
            Me.EditorView.IsDirty = False
        End If
    End Sub

    ''' <summary>
    ''' Saves only the current table, and only when the view reports unsaved edits; nothing happens
    ''' otherwise.
    ''' </summary>
    Private Sub SaveCurrentTableItem()
        If Me.EditorView.IsDirty Then

            'first time thru Editordirty is false after loadData

            Me.UpdateTableIsDirtyFlags()

            If Not Me.TableDataManager Is Nothing Then  ' a WorkignTable is not CurrentNOde there is No Current Node

                ' Saves by the current item's ID alone.
                Me.TableDataManager.WorkbookSaveTableData(Me.Item.ID)

            End If
            ' The view flag is cleared even when no manager was present to save.
            Me.EditorView.IsDirty = False
        End If


    End Sub

    ''' <summary>
    ''' redisplay table
    ''' </summary>
    Public Overrides Sub NotifyRefresh(ByVal sender As Object, ByVal e As EventArgs)
        ' Errors from redisplaying are swallowed, so a failed refresh leaves the previous display
        ' in place.
        Try
            If Not Me.Item Is Nothing Then
                ' A cached alternate view whose group matches the item is redisplayed; otherwise
                ' the item's definition is shown by ID.
                If Not Me._cachedAlternateViewDefinition Is Nothing AndAlso Me._cachedAlternateViewDefinition.AlernateViewGroupID = Me.Item.ID Then
                    Me.DisplayTableView(Me.Item.ID, CType(Me._cachedAlternateViewDefinition, TableDefinition))

                Else
                    Me.DisplayTableView(Me.Item.ID)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Responds to workbook setting updates by dropping the cached alternate view, so the item's
    ''' base definition is looked up and drawn again.
    ''' </summary>
    Public Sub NotifySettingUpdate(ByVal sender As Object, ByVal e As FactChangedEventArgs)
        Try
            'quark source
            Me._cachedAlternateViewDefinition = Nothing

            ' Nothing is redrawn when no item is selected.
            If Not Me.Item Is Nothing Then
                Me.DisplayTableView(Me.Item.ID)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Overrides Property Commands() As Views.CommandCollection
        Get
            ' Each read changes the base collection: it adds the forecaster once and re-wires
            ' handlers with Remove then Add, so repeated reads keep one subscription each.
            Dim commandCol As CommandCollection = MyBase.Commands

            ' The forecaster needs the view as an ISpreadsheetView, so it is added only once a
            ' view exists.
            If Not commandCol.Contains("forecaster") AndAlso Not Me.EditorView Is Nothing Then
                Dim cmd As Global.Windows.Forms.ForecasterCommand = New Global.Windows.Forms.ForecasterCommand("forecaster", CType(Me.EditorView, ISpreadsheetView))
                commandCol.Add(cmd)
            End If
            ' Go-to requests from the command reach NotifyGoToCommandEvent.
            If commandCol.Contains("goto") Then
                Dim goToCommand As Renvetro.Tables.Windows.Forms.GoToCommand = CType(commandCol("goto"), Renvetro.Tables.Windows.Forms.GoToCommand)
                RemoveHandler goToCommand.GoToCommandEvent, AddressOf NotifyGoToCommandEvent
                AddHandler goToCommand.GoToCommandEvent, AddressOf NotifyGoToCommandEvent

            End If
            ' Backstep raises two events: navigating to a named range and returning to the
            ' original table.
            If commandCol.Contains("formulaBackstep") Then
                Dim backstepCommand As FormulaBackstepCommand = CType(commandCol("formulaBackstep"), FormulaBackstepCommand)
                RemoveHandler backstepCommand.NavigateToNamedRange, AddressOf NotifyFormulaBackstepCommand
                AddHandler backstepCommand.NavigateToNamedRange, AddressOf NotifyFormulaBackstepCommand
                RemoveHandler backstepCommand.DisplayOriginalTable, AddressOf NotifyDisplayOriginalTable
                AddHandler backstepCommand.DisplayOriginalTable, AddressOf NotifyDisplayOriginalTable
            End If

            ' Insert and delete commands share NotifyGetInsertRule to learn the view's current row
            ' insert rule.
            If commandCol.Contains("insertRows") Then
                Dim addCommand As Renvetro.Tables.Windows.Forms.InsertCommand = CType(commandCol("insertRows"), Renvetro.Tables.Windows.Forms.InsertCommand)
                RemoveHandler addCommand.GetInsertRule, AddressOf NotifyGetInsertRule
                AddHandler addCommand.GetInsertRule, AddressOf NotifyGetInsertRule
            End If
            If commandCol.Contains("deleteRows") Then
                Dim deleteCommand As Renvetro.Tables.Windows.Forms.DeleteCommand = CType(commandCol("deleteRows"), Renvetro.Tables.Windows.Forms.DeleteCommand)
                RemoveHandler deleteCommand.GetInsertRule, AddressOf NotifyGetInsertRule
                AddHandler deleteCommand.GetInsertRule, AddressOf NotifyGetInsertRule
            End If

            Return commandCol
        End Get
        Set(ByVal value As Views.CommandCollection)
            MyBase.Commands = value
        End Set
    End Property

    ''' <summary>
    ''' The handler answers through its ByRef argument, writing the view's RowInsertRule into the
    ''' caller's variable.
    ''' </summary>
    Private Sub NotifyGetInsertRule(ByVal senders As Object, ByRef insertRule As String)
        'if more then inserts deletes are cell as flags need to loop thrus
        insertRule = CType(Me.EditorView, ISpreadsheetView).RowInsertRule

    End Sub


    'this should be service in the download/Desktop version
    Private Function FilterNamedRanges(ByVal namedRanges As Dictionary(Of String, String)) As Dictionary(Of String, String)
        ' Or evaluates both sides; if either the handler or the manager is missing, the input is
        ' returned unfiltered.
        If Me.ActionServiceHandler Is Nothing Or Me.TableDataManager Is Nothing Then
            Return namedRanges

        End If
        Dim handler As Renvetro.Expert.ActionServiceHandler = Me.ActionServiceHandler

        ' Maps each table ID to whether it is usable, meaning both Qualifiers and IsReady evaluate
        ' True; Add throws if two tables share an ID.
        Dim workingTableTable As New Dictionary(Of String, Boolean)
        For Each tableItem As TableItem In Me.TableDataManager.Tables
            If tableItem.Qualifiers.Evaluate(Me.ActionServiceHandler) AndAlso tableItem.IsReady.Evaluate(Me.ActionServiceHandler) Then
                workingTableTable.Add(tableItem.ID, True)
            Else
                workingTableTable.Add(tableItem.ID, False)
            End If
        Next

        ' The result is keyed and valued by the range name itself and the input keys are dropped.
        ' For example, {"a" -> "Rev"} becomes {"Rev" -> "Rev"} when the workbook has "Rev" and a
        ' usable table's definition contains it.
        Dim temp As New Dictionary(Of String, String)
        For Each namedRange As String In namedRanges.Values
            If Me.SpreadsheetModel.CurrentWorkbook.ContainsNamedRange(namedRange) Then
                For Each tableDef As TableDefinition In Me.TableDefinitions
                    If tableDef.ContainsNamedRange(Me._displayTable, namedRange) AndAlso workingTableTable.ContainsKey(tableDef.ID) AndAlso (workingTableTable(tableDef.ID) = True) Then
                        ' A range found in several tables, or listed under several keys, is added
                        ' only once.
                        If Not temp.ContainsKey(namedRange) Then
                            temp.Add(namedRange, namedRange)
                        End If
                    End If
                Next
            End If
        Next

        Return temp

    End Function

    ''' <summary>
    ''' Cleared by the SpreadsheetModel and ContentModel setters and rebuilt by
    ''' LoadTableSettingsWrapper.
    ''' </summary>
    Public Property TableSettingsWrapper() As TableSettingsWrapper
        Get
            Return _tableSettingsWrapper
        End Get
        Set(ByVal value As TableSettingsWrapper)
            _tableSettingsWrapper = value
        End Set
    End Property


    ''' <value>ContentModel (fenbetix)</value>
    ''' <remarks>model may change
    ''' </remarks>
    Public Overrides Property ContentModel() As ContentModel
        Get
            Return MyBase.ContentModel
        End Get
        Set(ByVal value As ContentModel)

            ' A new content model may carry different settings, so the wrapper is dropped and
            ' rebuilt from it.
            MyBase.ContentModel = value
            Me.TableSettingsWrapper = Nothing
            Me.LoadTableSettingsWrapper()

        End Set
    End Property

    ''' <summary>
    ''' Builds the wrapper only when none exists, both models are present and a "TableSettings"
    ''' group exists; otherwise it leaves things as they are.
    ''' </summary>
    Private Sub LoadTableSettingsWrapper()

        If Me._tableSettingsWrapper Is Nothing AndAlso Not Me.ContentModel Is Nothing AndAlso Not Me.SpreadsheetModel Is Nothing AndAlso Me.ContentModel.Data.SettingGroups.Contains("TableSettings") Then
            Dim tableSettings As ISettingItemCollection = Me.ContentModel.Data.SettingGroups("TableSettings")
            Me.TableSettingsWrapper = New TableSettingsWrapper(tableSettings)

            ' Settings are copied onto the workbook current at load time; a later model change
            ' reloads them through the setter.
            With Me.SpreadsheetModel.CurrentWorkbook
                .ShowHeadings = Me.TableSettingsWrapper.ShowHeadings
                .ShowGridlines = Me.TableSettingsWrapper.ShowGridLines
                .UseFreezePanes = Me.TableSettingsWrapper.UseFreezePanes
            End With
            Me.SpreadsheetModel.CurrentWorkbook.CurrencySymbol = Me.TableSettingsWrapper.CurrencySymbol
        End If
    End Sub
    ''' <summary>
    ''' not dissapearing
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub _spreadsheetModel_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _spreadsheetModel.ProgressChanged
        ' Forwards the spreadsheet model's progress through the controller's own progress
        ' notification.
        OnProgressChanged(sender, e)
    End Sub

    Friend Overrides Sub ContentModel_Update(ByVal sender As Object, ByVal e As NotifyObserverEventArgs)
        MyBase.ContentModel_Update(sender, e)
        Select Case e.Message
            Case "TableOptions"
            Case Else
        End Select


    End Sub

    ''' <summary>
    ''' Guards Dispose so the handlers are removed only once.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Removes the handlers this controller attached to the view, the workbook and the model
        ' before the base class disposes.
        If Not Me.disposedValue Then
            If Not EditorView Is Nothing Then
                RemoveHandler EditorView.SelectionChange, AddressOf NotifySelectionChange
            End If

            If Not Me.TableDataManager Is Nothing AndAlso Not Me.TableDataManager.SpreadsheetModel Is Nothing AndAlso Not Me.TableDataManager.SpreadsheetModel.CurrentWorkbook Is Nothing Then

                RemoveHandler Me.TableDataManager.SpreadsheetModel.CurrentWorkbook.SettingUpdate, AddressOf NotifySettingUpdate
            End If
            If Not Me._spreadsheetModel Is Nothing Then RemoveHandler Me._spreadsheetModel.Refresh, AddressOf Me.NotifyRefresh

            MyBase.Dispose(disposing)
        End If
        ' Set outside the If, so later calls do nothing.
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' On an alternate-view request the event is marked handled, pending edits are saved, and the
    ''' alternate definition is displayed, which also caches it; the alternate view must also be a
    ''' TableDefinition for the cast to work.
    ''' </summary>
    Private Sub _displayAlternateView_DisplayAlternateView(ByVal alternateView As AlternateViews.IAlternateView, ByVal e As System.ComponentModel.HandledEventArgs) Handles _displayAlternateView.DisplayAlternateView
        e.Handled = True
        Me.Save()
        DisplayTableView(alternateView.ID, CType(alternateView, TableDefinition))
    End Sub

    ''' <summary>
    ''' Handles print-area changes raised by the command collection; property changes from any other
    ''' sender go to the base class.
    ''' </summary>
    Friend Overrides Sub NotifyPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)

        Try
            If TypeOf sender Is CommandCollection Then
                ' The name is lowercased for matching, while the command lookup below uses the
                ' original PropertyName.
                Select Case e.PropertyName.ToLower

                    ' Copies the command's PrintArea onto the item, persists it, and mirrors it
                    ' into showPrintArea so displaying the area reflects the change.
                    Case "setprintarea"
                        If Not Me._tableItem Is Nothing Then
                            Me._tableItem.PrintArea = CType(CType(sender, CommandCollection).Item(e.PropertyName), Renvetro.Tables.Windows.Forms.PrintAreaCommand).PrintArea
                            Me._tableItem.Save()
                            If Me.Commands.Contains("showPrintArea") Then
                                'need to update view for change
                                Dim resetCommand As Renvetro.Tables.Windows.Forms.PrintAreaCommand = CType(Me.Commands("showPrintArea"), Renvetro.Tables.Windows.Forms.PrintAreaCommand)

                                resetCommand.PrintArea = Me._tableItem.PrintArea

                            End If
                        End If
                    ' Clearing the print area saves Nothing on the item and resets the show and
                    ' set commands to match.
                    Case "clearprintarea"
                        If Not Me._tableItem Is Nothing Then
                            ' Clearing persists Nothing and clears the show and set commands.
                            Me._tableItem.PrintArea = Nothing
                            Me._tableItem.Save()
                            If Me.Commands.Contains("showPrintArea") Then
                                CType(Me.Commands("showPrintArea"), Renvetro.Tables.Windows.Forms.PrintAreaCommand).PrintArea = Nothing
                            End If
                            If Me.Commands.Contains("setPrintArea") Then
                                CType(Me.Commands("setPrintArea"), Renvetro.Tables.Windows.Forms.PrintAreaCommand).PrintArea = Nothing
                            End If
                        End If
                End Select

            Else
                MyBase.NotifyPropertyChanged(sender, e)
            End If
        Catch
            ' Rethrows unchanged.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Nothing when there is no content model or expert model; FilterNamedRanges then returns its
    ''' input unfiltered.
    ''' </summary>
    Public ReadOnly Property ActionServiceHandler() As Expert.ActionServiceHandler
        Get
            If Not Me.ContentModel Is Nothing AndAlso Not Me.ContentModel.ExpertModel Is Nothing Then
                Return Me.ContentModel.ExpertModel.ActionServicehandler
            End If
            Return Nothing
        End Get
    End Property

End Class
End Namespace
