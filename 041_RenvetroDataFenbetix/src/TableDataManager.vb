' Keeps a workbook in step with a collection of table items and a set of subscribed settings, in
' both directions. Loading writes each table's blocks and each setting's value into workbook
' ranges, and saving rebuilds table blocks from workbook ranges and copies changed numeric cells
' back into settings. Work is driven by FactChanged events from the tables and settings
' collections and by events from the workbook. Per-definition IsDirty flags decide which tables a
' save touches. The field holding the ID of the table being saved lets NotifyFactChanged ignore
' that table's own change events, and a Boolean guard stops re-entry.
Imports Renvetro.Tables
Imports Renvetro.Tables.Definitions
Imports Renvetro.Fact
Imports System.Collections.Generic

Partial Public Class TableDataManager
  Implements IDisposable

#Region "Declarations"
  Private _spreadsheetModel As ISpreadsheetModel
  Private WithEvents _workbook As IWorkbook
  Private _tables As System.Collections.Generic.IList(Of TableItem)
  Private _tableDefinitions As Definitions.TableDefinitions
  ''' <summary>
  ''' Re-entrancy guard for NotifyFactChanged; while True, nested FactChanged events are dropped.
  ''' </summary>
  Private _inNotifyFactChanged As Boolean
  Private _subscribedSettings As DataItemCollection(Of SettingItem)
  ''' <summary>
  ''' When False, WorkbookLoadSetting skips its own OnSettingUpdate so the caller can raise a single
  ''' event once the whole batch is done.
  ''' </summary>
  Private raiseSettingUpdateEvent As Boolean = True
  ''' <summary>
  ''' ID of the table currently being saved, or Nothing outside a save.
  ''' </summary>
  Private _workbookSaveTableDataID As String = Nothing
#End Region

#Region "DBRangesAndSettingsIntersections"
  ''' <summary>
  ''' Represents a Dictionary where the key for each item is a database range ID 
  ''' (Which is the ID of a tableblock of a table) and its value is a list of settings that need to 
  ''' be updated once the rangeItem is changed. 
  ''' </summary>
  ''' <remarks></remarks>
  Private _dbRangesAndSettingsIntersections As Dictionary(Of String, System.Collections.ObjectModel.Collection(Of String))

  Public Property DBRangesAndSettingsIntersections() As Dictionary(Of String, System.Collections.ObjectModel.Collection(Of String))
    Get
      ' Built lazily from numeric settings only, and keyed by whatever DB range GetDBRangeItem
      ' reports for the setting's "ps_" range. For example, if settings A and B resolve to DB
      ' range R1, the map holds R1 → [A, B].
      If Me._dbRangesAndSettingsIntersections Is Nothing AndAlso Me.SubscribedSettings IsNot Nothing Then
        Me._dbRangesAndSettingsIntersections = New Dictionary(Of String, System.Collections.ObjectModel.Collection(Of String))

        Dim setting As SettingItem
        Dim rangeItem As RangeItem
        Dim rangeSettingsColl As System.Collections.ObjectModel.Collection(Of String)
        For Each setting In Me.SubscribedSettings
          If TypeOf setting.Value Is Double Or TypeOf setting.Value Is Integer Then
            rangeItem = Me.SpreadsheetModel.CurrentWorkbook.GetDBRangeItem("ps_" & setting.ID)
            If rangeItem IsNot Nothing Then
              If Me._dbRangesAndSettingsIntersections.ContainsKey(rangeItem.ID) Then
                Me._dbRangesAndSettingsIntersections(rangeItem.ID).Add(setting.ID)
              Else
                rangeSettingsColl = New System.Collections.ObjectModel.Collection(Of String)
                rangeSettingsColl.Add(setting.ID)
                Me._dbRangesAndSettingsIntersections.Add(rangeItem.ID, rangeSettingsColl)
              End If
            End If
          End If
        Next
        ' An empty map is not cached, so the next read tries the build again.
        If Me._dbRangesAndSettingsIntersections.Count = 0 Then
          Me._dbRangesAndSettingsIntersections = Nothing
        End If
      End If
      Return Me._dbRangesAndSettingsIntersections
    End Get
    Set(ByVal value As Dictionary(Of String, System.Collections.ObjectModel.Collection(Of String)))
      ' Setting Nothing here makes the next read rebuild the map from the current subscribed
      ' settings.
      Me._dbRangesAndSettingsIntersections = value
    End Set
  End Property

#End Region

  Public Sub New(ByVal spreadsheetModel As ISpreadsheetModel, _
         ByVal tables As System.Collections.Generic.ICollection(Of TableItem))

    ' Must run first, because the setter captures the workbook and builds the table definitions
    ' that the load below reads.
    Me.SpreadsheetModel = spreadsheetModel
    Me.Tables = tables

    ' Removing the handler before adding it keeps a single subscription even if the handler is
    ' already attached.
    If TypeOf Me._tables Is IFactCollection Then
      With DirectCast(Me._tables, IFactCollection)
        RemoveHandler .FactChanged, AddressOf NotifyFactChanged
        AddHandler .FactChanged, AddressOf NotifyFactChanged
      End With
    End If

    ' Pushes the tables into the workbook straight away, so a new instance starts in step.
    Me.WorkbookLoadTableData()

  End Sub

  Public ReadOnly Property SubscribedSettings() As DataItemCollection(Of SettingItem)
    Get
      ' Created on first access. InitializeSubscribedSettings disposes and clears this field, so
      ' the next access builds a fresh collection with its own handler.
      If _subscribedSettings Is Nothing Then
        _subscribedSettings = New DataItemCollection(Of SettingItem)
        With _subscribedSettings
          RemoveHandler .FactChanged, AddressOf NotifyFactChanged
          AddHandler .FactChanged, AddressOf NotifyFactChanged
        End With
      End If
      Return _subscribedSettings
    End Get
  End Property

  ''' <summary>
  ''' Loads a setting range item in the workbook.
  ''' </summary>
  ''' <param name="setting">setting item to be loaded into the workbook.</param>
  ''' <remarks></remarks>
  Public Sub WorkbookLoadSetting(ByVal setting As SettingItem)
    Dim rngItem As Renvetro.Tables.RangeItem
    Try
      'Make globally readonly ranges temporarily writable
      Me._workbook.OverwriteLockedCells = True
      ' Looks for the "ps_"-prefixed range first and falls back to a range named by the bare
      ' setting ID.
      rngItem = Me._workbook.GetRangeItem("ps_" & setting.ID, False)
      If rngItem Is Nothing Then
        rngItem = Me._workbook.GetRangeItem(setting.ID, False)
      End If
      If rngItem IsNot Nothing Then
        ' Only single-cell ranges take the value; multi-cell ranges are left unchanged.
        If rngItem.Rows.Count = 1 AndAlso rngItem.Rows(0).Cells.Count = 1 Then
          rngItem.Value = setting.Value
          Me._workbook.SaveRangeItem(rngItem)
          If raiseSettingUpdateEvent = True Then
            Me.SpreadsheetModel.CurrentWorkbook.OnSettingUpdate(Me, New FactChangedEventArgs(setting, Nothing, FactChangedAction.DataLoaded))
          End If
        End If
      End If
    Catch ex As Exception
    Finally
      'Make globally readonly ranges non writable again
      Me._workbook.OverwriteLockedCells = False
    End Try

  End Sub


  ''' <summary>
  ''' Loads Setting and Table data into the workbook.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub WorkbookLoadTableData()
    Try
      ' Progress is reported per table as index out of count, so the last table reports 100.
      Dim tableCount As Integer = _tables.Count
      Dim tableIndex As Integer = 0
      Dim tableProg As ComponentModel.ProgressChangedEventArgs
      For Each table As TableItem In _tables
        tableIndex += 1
        tableProg = New ComponentModel.ProgressChangedEventArgs(Me.GetProgress(tableIndex, tableCount), "Loading Table Data...")
        Me.SpreadsheetModel.OnProgressChanged(Me, tableProg)
        ' Each table is loaded inside its own Try, so one failing table does not stop the rest.
        Try
          WorkbookLoadTableData(table)
        Catch Ex As Exception
        End Try
      Next
    Catch ex As Exception
    Finally
      ' Raised from Finally so the refresh runs once even when the loop fails.
      Try
        If Me.SpreadsheetModel IsNot Nothing Then
          Me.SpreadsheetModel.OnRefresh(Me, New System.EventArgs)
        End If
      Catch ex As Exception
      End Try
    End Try
  End Sub

  ''' <summary>
  ''' Loads Table data into the workbook.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub WorkbookLoadTableData(ByVal table As TableItem)

    Me.CheckForUserDefinedTable(table)

    ' Looks up the definition by table ID; without a definition nothing can be written.
    Dim tableDef As TableDefinition = Me._tableDefinitions(table.ID)

    If tableDef Is Nothing Then
      Exit Sub
    End If

    Dim savedID As String = ""
    Dim removeNext As Boolean = False
    Dim next1 As Boolean = False

    Try
      If tableDef IsNot Nothing Then
        ' ID of the last save recorded in the workbook, compared below with the table's own ID.
        savedID = tableDef.ReadLastSavedID(Me._workbook)
      End If

      ' And binds tighter than Or, so the load is skipped when a non-user table has never been
      ' saved, or when the workbook already holds the same saved ID. For example, table "X" with
      ' workbook "X" is skipped, while table "Y" with workbook "X" is reloaded.
      If table.LastSavedID = "" _
        And Not table.IsUserAdded _
        Or table.LastSavedID = savedID Then
        Exit Sub
      End If

      ' Each block is saved on its own, so a failing block does not stop the remaining ones.
      For Each rangeItem As Renvetro.Tables.RangeItem In table.Tableblocks
        If tableDef IsNot Nothing Then
          Try
            Me._workbook.SaveRangeItem(rangeItem, tableDef)
          Catch ex As Exception
          End Try
        Else
          Try
            Me._workbook.SaveRangeItem(rangeItem)
          Catch ex As Exception
          End Try
        End If

      Next

    Catch

    End Try

  End Sub

  ''' <summary>
  '''   For optimization purposes set it to false before making a bulk save of tables
  '''   then set it to true again  
  ''' 
  ''' A good think when saving a NewPlan is to redirect the path of TableData in old 
  ''' workbook and then save tables
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property UpdateLastSavedProperties() As Boolean = True

  Private Property WorkbookSaveTableDataID() As String
    Get
      ' Reads Nothing as "", so the string comparison in NotifyFactChanged works outside a save.
      If Me._workbookSaveTableDataID Is Nothing Then
        Return ""
      End If
      Return Me._workbookSaveTableDataID
    End Get
    Set(ByVal value As String)
      Me._workbookSaveTableDataID = value
    End Set
  End Property

  Public Sub WorkbookSaveTableData()
    'Since the WorkbookSaveTableDataOptimized() uses the new updated 
    'function WorkbookSaveTableData(tableDefinitions As TableDefinitions.TableDefinitions)
    Dim tableDef As TableDefinition

    If Me.TableDefinitions IsNot Nothing Then
      ' Marking every definition dirty forces a full save; WorkbookSaveTableDataOptimized skips
      ' this step and saves only tables already marked dirty.
      For Each tableDef In Me.TableDefinitions
        tableDef.IsDirty = True
      Next
      Me.WorkbookSaveTableData(Me._tableDefinitions)
    End If
  End Sub

  Public Sub WorkbookSaveTableDataOptimized()
    If Me.TableDefinitions IsNot Nothing Then
      Me.WorkbookSaveTableData(Me._tableDefinitions)
    End If
  End Sub

  ''' <summary>
  ''' Saves all loaded table data from the workbook.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub WorkbookSaveTableData(ByVal tableDefinitions As Renvetro.Tables.Definitions.TableDefinitions)
    Try
      Dim tableCount As Integer = tableDefinitions.Count
      Dim tableDefIndex As Integer = 0
      Dim tableProg As ComponentModel.ProgressChangedEventArgs
      ' Tables are saved first, so the settings pass below reads workbook values after the table
      ' data has been stored.
      For Each tableDef As TableDefinition In tableDefinitions
        tableDefIndex += 1
        tableProg = New ComponentModel.ProgressChangedEventArgs(Me.GetProgress(tableDefIndex, tableCount), "Saving Table Data...")
        Me.SpreadsheetModel.OnProgressChanged(Me, tableProg)
        Me.WorkbookSaveTableData(tableDef)
      Next
    Catch ex As Exception

    End Try

    Try 'To set Setting updates not marked dirty
      Dim setting As SettingItem
      For Each setting In Me.SubscribedSettings
        ' Only numeric settings are pulled back from the workbook, matching the settings kept in
        ' the intersections map.
        If TypeOf setting.Value Is Double Or TypeOf setting.Value Is Integer Then
          Dim rangeItem As RangeItem = Me.SpreadsheetModel.CurrentWorkbook.GetRangeItem("ps_" & setting.ID, False)
          If rangeItem IsNot Nothing Then
            Try 'The setting value may be globally set to NULL and therefor unmatchable
              ' The workbook value overwrites the setting only when it differs and the first cell
              ' has no formula.
              If Not rangeItem.Value = setting.Value AndAlso _
                  rangeItem.Rows(0).Cells(0).Formula Is Nothing Then
                setting.Value = rangeItem.Value
                setting.Save()
              End If
            Catch 'silently fail in case of unmatchable
            End Try
          End If
        End If
      Next
    Catch 'silently fail in case there are no settings
    End Try

  End Sub

  Public Sub WorkbookSaveTableData(ByVal tableID As String)
    'Updated to use updated version of 'WorkbookSaveTableData(ByVal tableDef As Renvetro.Tables.TableDefinitions.TableDefinition)'
    Try
      Dim tableDef As TableDefinition = Me._tableDefinitions(tableID)
      ' Forced dirty, because the single-definition overload ignores clean definitions.
      tableDef.IsDirty = True
      Me.WorkbookSaveTableData(tableDef)
    Catch ex As Exception
    End Try

  End Sub

  Public Sub WorkbookSaveTableData(ByVal tableDef As Renvetro.Tables.Definitions.TableDefinition)
    Dim marked As Boolean = False
    Try
      ' Clean definitions are skipped entirely and keep their current flags.
      If tableDef IsNot Nothing AndAlso tableDef.IsDirty Then
        Dim table As TableItem = Me.Tables(tableDef.ID)
        If table IsNot Nothing Then
          ' Blocks are rebuilt from the workbook's current ranges instead of being updated one by
          ' one.
          table.Tableblocks.Clear()

          If TypeOf tableDef Is ClassicTableDefinition Then
            Dim clsTableDef As ClassicTableDefinition = DirectCast(tableDef, ClassicTableDefinition)
            'The classic table
            For Each rngID As String In clsTableDef.DataRanges
              Dim rngItem As Renvetro.Tables.RangeItem = Me._workbook.GetRangeItem(rngID, False)
              table.Tableblocks.Add(rngItem)
            Next
          ElseIf TypeOf tableDef Is ClassicUserDefinedTableDefinition Then
            Dim userTableDef As ClassicUserDefinedTableDefinition = DirectCast(tableDef, ClassicUserDefinedTableDefinition)
            Dim userItem As Renvetro.Tables.RangeItem = Me._workbook.GetRangeItem(tableDef.Title, True)

            'Rename the table if the user has renamed the table in PlanManager
            If userTableDef.Title <> table.Title Then
              userTableDef.Title = table.Title
              userTableDef.SaveTableDefinition(Me.SpreadsheetModel.CurrentWorkbook)
              userItem.ID = table.Title 'faster to write than to read and check for ID equivelence
            End If
            table.Tableblocks.Add(userItem)
          End If

          ' Set before Save so the FactChanged event raised by saving this table is ignored by
          ' NotifyFactChanged instead of reloading the table.
          Me.WorkbookSaveTableDataID = table.ID
          table.Save(Me.UpdateLastSavedProperties)

          'Set the LastSavedID to the new value.
          If TypeOf tableDef Is ITableLastSavedID Then
            With DirectCast(tableDef, ITableLastSavedID)
              ' Copying the new LastSavedID into the workbook makes the next WorkbookLoadTableData
              ' see matching IDs and skip this table.
              .LastSavedID = table.LastSavedID
              .SaveLastSavedID(Me._workbook)
            End With
          End If
        End If

        ' Cleared even when no table matched the definition ID; if an exception is thrown the flag
        ' stays set, so a later save retries.
        tableDef.IsDirty = False
      End If

    Catch ex As Exception
    Finally
      ' Cleared in Finally so a failed save does not leave change events for that table
      ' suppressed.
      Me.WorkbookSaveTableDataID = Nothing
    End Try
  End Sub

  Private Function GetProgress(ByVal currentItemNumber As Integer, ByVal itemCount As Integer) As Integer
    Dim prog As Integer  ' a value between 0 and 100
    ' Rounds the percentage to an integer. For example, 1 of 3 gives 33 and 3 of 4 gives 75; the
    ' check below caps the result at 100.
    prog = CInt((currentItemNumber / itemCount) * 100)
    If prog > 100 Then
      prog = 100
    End If
    Return prog
  End Function

  Private Sub InitializeNewTableDefinitions()
    If Me._tableDefinitions IsNot Nothing Then
      ' The previous definitions are disposed before the factory builds a new set from the current
      ' spreadsheet model.
      Me._tableDefinitions.Dispose()
    End If
    Dim tdFactory As New Renvetro.Tables.Definitions.TableDefinitionsFactory
    Me._tableDefinitions = tdFactory.CreateDefinitions(Me._spreadsheetModel)
    tdFactory = Nothing
  End Sub

  Public Sub InitializeSubscribedSettings(ByVal settings As ISettingItemCollection)
    'When a new model is opened, this stuff will be called but there are
    'currently no settings.

    Me.raiseSettingUpdateEvent = False

    'Make globally readonly ranges temporarily writable
    Me._workbook.OverwriteLockedCells = True

    Dim settingName As String

    ' Drops the old subscription and the intersections map so both are rebuilt for the new
    ' settings.
    If Me._subscribedSettings IsNot Nothing Then
      Me._subscribedSettings.Dispose()
      Me._subscribedSettings = Nothing
    End If
    Me._dbRangesAndSettingsIntersections = Nothing

    Dim setting As SettingItem
    ' Only settings that have a "ps_" range in the workbook are subscribed, and their non-null
    ' values are written into that range when they differ.
    For Each setting In settings

      settingName = "ps_" & setting.ID

      Dim rngItem As Renvetro.Tables.RangeItem = Me._workbook.GetRangeItem(settingName, False)

      If rngItem IsNot Nothing Then
        Me.SubscribedSettings.Add(setting)
        setting.AddHandlerForRefresh()
        Try
          'Have to test this because some systems
          'dont have a value in the worksheet
          If setting.Value IsNot Nothing AndAlso setting.Value <> rngItem.Value Then
            rngItem.Value = setting.Value
            Me._workbook.SaveRangeItem(rngItem)
          End If
        Catch
        End Try
      End If

    Next

    'initialize tabledefo
    Me.InitializeNewTableDefinitions()

    Me.raiseSettingUpdateEvent = True
    ' A single DataLoaded event with no item stands for the whole batch, in place of one event per
    ' setting.
    Me.SpreadsheetModel.CurrentWorkbook.OnSettingUpdate(Me, New FactChangedEventArgs(Nothing, Nothing, FactChangedAction.DataLoaded))

    'Make globally readonly ranges non writable again
    Me._workbook.OverwriteLockedCells = False

  End Sub

  Public Property Tables() As IDataItemCollectionTyped(Of TableItem)
    Get
      Return Me._tables
    End Get
    Set(ByVal value As IDataItemCollectionTyped(Of TableItem))
      Me._tables = value
    End Set
  End Property

  Public Property TableDefinitions() As Renvetro.Tables.Definitions.TableDefinitions
    Get
      If Me._tableDefinitions Is Nothing Then
        InitializeNewTableDefinitions()
      End If
      Return Me._tableDefinitions
    End Get
    Set(ByVal value As Renvetro.Tables.Definitions.TableDefinitions)
      Me._tableDefinitions = value
    End Set
  End Property

  Public Property SpreadsheetModel() As Renvetro.Tables.ISpreadsheetModel
    Get
      Return Me._spreadsheetModel
    End Get
    Set(ByVal value As Renvetro.Tables.ISpreadsheetModel)
      Me._spreadsheetModel = value

      ' Binds the WithEvents field to this model's current workbook, so the workbook event
      ' handlers follow it.
      Me._workbook = Me._spreadsheetModel.CurrentWorkbook

      Me.InitializeNewTableDefinitions()
    End Set
  End Property

  Public Overridable Sub NotifyFactChanged(ByVal sender As Object, ByVal e As Renvetro.Fact.FactChangedEventArgs)
    Try
      If Me._inNotifyFactChanged Then
        Exit Sub
      End If
      Me._inNotifyFactChanged = True

      ' A table change reloads that table into the workbook unless it is the table currently being
      ' saved.
      If TypeOf e.Item Is TableItem Then

        'if the changing table is the workbookSaveTableDataID then ignore this
        'changed event, so no need to load table contents.
        If Me.WorkbookSaveTableDataID <> DirectCast(e.Item, ISimpleFact).ID Then
          Me.WorkbookLoadTableData(DirectCast(e.Item, TableItem))
          Me.SpreadsheetModel.OnRefresh(Me, New EventArgs)
        End If

      ElseIf TypeOf e.Item Is SettingItem Then

        ' Event suppressed here because a single update is raised at the end, after the
        ' definitions have been rebuilt.
        Me.raiseSettingUpdateEvent = False
        Me.WorkbookLoadSetting(DirectCast(e.Item, SettingItem))
        Me.raiseSettingUpdateEvent = True

        ' Dirty IDs are carried across the rebuild so pending saves are kept. For example, if T1
        ' was dirty before, the new T1 definition is marked dirty again.
        Dim dirtyIDs As New List(Of String)
        If Me._tableDefinitions IsNot Nothing Then
          For Each tableDef As TableDefinition In Me._tableDefinitions
            If tableDef.IsDirty Then dirtyIDs.Add(tableDef.ID)
          Next
        End If
        Me.InitializeNewTableDefinitions()
        If Me._tableDefinitions IsNot Nothing AndAlso dirtyIDs.Count > 0 Then
          For Each tableDef As TableDefinition In Me._tableDefinitions
            If dirtyIDs.Contains(tableDef.ID) Then tableDef.IsDirty = True
          Next
        End If

        Dim setting As SettingItem = DirectCast(e.Item, SettingItem)
        Me.SpreadsheetModel.CurrentWorkbook.OnSettingUpdate(Me, New FactChangedEventArgs(setting, Nothing, FactChangedAction.DataLoaded))
      End If

      Me._inNotifyFactChanged = False

    Catch ex As Exception
      ' Resets the guard on failure so later events are still handled.
      Me._inNotifyFactChanged = False
    End Try
  End Sub

#Region "IDisposable Support"
  Private disposedValue As Boolean = False

  ' IDisposable
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposedValue Then
      If disposing Then
        If Me._subscribedSettings IsNot Nothing Then
          Me._subscribedSettings.Dispose()
        End If
        Me._subscribedSettings = Nothing
        ' Unhooks from the tables collection so a disposed manager no longer reacts to its
        ' changes.
        If Me._tables IsNot Nothing AndAlso TypeOf Me._tables Is IFactCollection Then
          With DirectCast(Me._tables, IFactCollection)
            RemoveHandler .FactChanged, AddressOf Me.NotifyFactChanged
          End With
        End If
        If Me._tableDefinitions IsNot Nothing Then
          Me._tableDefinitions.Dispose()
        End If
        Me._tableDefinitions = Nothing

        Me._spreadsheetModel = Nothing
        Me._workbook = Nothing
        Me._tables = Nothing
      End If
    End If
    ' Set whether or not disposing, so the cleanup runs at most once.
    Me.disposedValue = True
  End Sub

  Private Sub _workbook_GetTableDefinition(ByVal sender As Object, ByVal e As Renvetro.Tables.GetDefinitionEventArgs) Handles _workbook.GetTableDef
    Try
      ' Answers the workbook's request for the definition that owns a range; on failure
      ' e.Definition is left as it was.
      e.Definition = Me.TableDefinitions.GetTableDefinition(e.RangeItemID)
    Catch ex As Exception
    End Try
  End Sub

  Private Sub _workbook_MakeDirty(ByVal sender As Object, ByVal rangeID As String) Handles _workbook.MakeDirty
    Try
      Dim tableDef As TableDefinition
      tableDef = Me.TableDefinitions.GetTableDefinition(rangeID)
      If tableDef IsNot Nothing Then
        ' Marks the owning table for the next optimized save.
        tableDef.IsDirty = True
      End If
    Catch ex As Exception
    End Try
  End Sub

  Private Sub _workbook_SaveAllTableData(ByVal sender As Object, ByVal e As Renvetro.Tables.SaveAllTableDataEventArgs) Handles _workbook.SaveAllTableData
    ' The caller's flag is applied only for this full save, then the previous value is restored.
    Dim saveTableProps As Boolean = Me.UpdateLastSavedProperties
    Me.UpdateLastSavedProperties = e.UpdateLastSavedProperties

    Me.WorkbookSaveTableData()

    Me.UpdateLastSavedProperties = saveTableProps
  End Sub

  Private Sub _workbook_SaveTableItem(ByVal sender As Object, ByVal e As Renvetro.Tables.SaveTableItemEventArgs) Handles _workbook.SaveTableItem
    'save the table item without needing to call workbook.save - related to usercontrol
    If Me.TableDefinitions Is Nothing Then
      Exit Sub
    End If

    Dim tableDef As TableDefinition
    tableDef = Me.TableDefinitions.GetTableDefinition(e.RangeItem.ID)
    If tableDef IsNot Nothing Then
      tableDef.IsDirty = True
      ' Saves this one table right away, then refreshes settings whose "ps_" ranges are linked to
      ' the changed DB range through the intersections map.
      Me.WorkbookSaveTableData(tableDef)

      'Update all settings affected by a change in e.rangeitem.
      Try
        If Me.DBRangesAndSettingsIntersections IsNot Nothing AndAlso Me.DBRangesAndSettingsIntersections.ContainsKey(e.RangeItem.ID) Then
          Dim settingsColl As System.Collections.ObjectModel.Collection(Of String) = Me.DBRangesAndSettingsIntersections(e.RangeItem.ID)
          For Each settingName As String In settingsColl
            ' Only IDs still present in the subscribed set are refreshed; stale IDs in the map are
            ' skipped.
            If Me.SubscribedSettings.Contains(settingName) Then
              Dim setting As SettingItem = Me.SubscribedSettings(settingName)
              Dim rangeItem As RangeItem = Me.SpreadsheetModel.CurrentWorkbook.GetRangeItem("ps_" & settingName, False)
              If rangeItem IsNot Nothing Then
                setting.Value = rangeItem.Value
                setting.Save()
              End If
            End If
          Next
        End If
      Catch ex As Exception
      End Try
    End If
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean)
    ' above.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region

End Class
