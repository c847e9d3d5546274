' Connects a chart editor view to a chart item and a spreadsheet model. The view object is held
' under several chart interfaces. The view's format choices are copied back into the item before
' the item is swapped or saved. The chart is redrawn by item ID whenever the item, the model, the
' workbook settings or the chart options change. ChartDefinitions and ChartSettingsWrapper are
' built lazily and set back to Nothing when their source changes, so the next read rebuilds them.
' A new spreadsheet model goes through SpreadsheetModel, which clears the item, disposes a
' different previous model and rewires the model's events.
Imports Renvetro.Data.Fenbetix

Namespace Renvetro.Core.Editor.Charts
<CLSCompliant(False)> _
Partial Public Class ChartEditorController
    Inherits EditorController

    Private _chartDefinitions As Renvetro.Charts.Definitions.ChartDefinitions
    ''' <summary>
    ''' Same object as EditorView, assigned in the EditorView setter together with _chartView and
    ''' _displayAlternateView, so the view has to implement all of these interfaces.
    ''' </summary>
    Private _displayChart As Renvetro.Charts.IDisplayChart 'Note that pointer is cast from charteditor to displayview.
    Private WithEvents _chartView As Renvetro.Charts.IChartView
    Private _spreadsheetModel As Renvetro.Tables.ISpreadsheetModel 'Note that pointer is cast from chartview.
    ''' <summary>
    ''' WithEvents, so each assignment in the Item setter moves the PropertyChanged handler to the
    ''' new item; it is Nothing when the item is not a ChartItem.
    ''' </summary>
    Private WithEvents _chartItem As Data.Fenbetix.ChartItem
    Private _chartSettingsWrapper As Renvetro.Data.Fenbetix.ChartSettingsWrapper
    Private WithEvents _displayAlternateView As Views.AlternateViews.IDisplayAlternateView
    ''' <summary>
    ''' Reset to Nothing each time a new item is set.
    ''' </summary>
    Private _cachedAlternateViewDefinition As Views.AlternateViews.IAlternateView 'used to check if it is needed to create new one
    ''' <summary>
    ''' When True, chart view property changes are ignored, and chart item changes no longer redraw,
    ''' though the toolbar cases still run.
    ''' </summary>
    Private _ignoreChartViewPropertyChanged As Boolean
    Private disposedValue As Boolean = False

    Sub New()
        MyBase.new()
    End Sub

    Sub New(ByVal view As Renvetro.Editor.IEditorView)
        MyBase.New(view)
    End Sub

    Sub New(ByVal view As Renvetro.Editor.IEditorView, ByVal spreadsheetModel As Renvetro.Tables.ISpreadsheetModel)
        MyBase.New(view)
        Me.SpreadsheetModel = spreadsheetModel
    End Sub

    ''' <summary>
    ''' The data item displayed by the editor's view.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Property Item() As Data.IDataItem
        Get
            Return MyBase.Item
        End Get
        Set(ByVal value As Data.IDataItem)
            ' Order matters: view edits are flushed while MyBase.Item and _chartItem still refer
            ' to the outgoing item; after the swap they would be written into the new one.
            _cachedAlternateViewDefinition = Nothing
            ApplyEditorChangesToChartItemObject()
            MyBase.Item = value
            _chartItem = TryCast(value, Data.Fenbetix.ChartItem)
            DisplayChartView(_chartItem)
            ' Loading a different item is not an edit, so any pending dirty flag is cleared.
            If EditorView IsNot Nothing Then EditorView.IsDirty = False
        End Set
    End Property

    Private Sub ApplyEditorChangesToChartItemObject()
        ' With no item there is nothing to write back; the custom format is copied only while it
        ' is enabled, so switching it off keeps the last stored format.
        If MyBase.Item Is Nothing Then Exit Sub
        _chartItem.UseCustomFormat = _chartView.UseCustomFormat
        If _chartItem.UseCustomFormat Then _chartItem.CustomFormat = _chartView.CustomFormat
    End Sub

    Private Sub DisplayChartView(ByVal chartItem As Renvetro.Data.Fenbetix.ChartItem)
        Try
            ' A Nothing item, including a non-chart item after TryCast, draws nothing; otherwise
            ' the redraw goes by ID with no alternate view.
            If chartItem IsNot Nothing Then
                DisplayChartView(chartItem.ID, Nothing)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public ReadOnly Property ChartDefinitions() As Renvetro.Charts.Definitions.ChartDefinitions
        Get
            ' Built on first read; stays Nothing while no spreadsheet model is set, because
            ' InitializeNewChartDefinitions does nothing then.
            If _chartDefinitions Is Nothing Then
                InitializeNewChartDefinitions()
            End If
            Return _chartDefinitions
        End Get
    End Property

    ''' <summary>
    ''' The table definitions object from which the Editor's item is derived.
    ''' </summary>
    ''' <value>The workbook object of the data definition.</value>
    ''' <remarks></remarks>
    Public Property SpreadsheetModel() As Renvetro.Tables.ISpreadsheetModel
        Get
            Return _spreadsheetModel
        End Get
        Set(ByVal value As Renvetro.Tables.ISpreadsheetModel)
            ' Any exception is swallowed, so a failure part way leaves the earlier steps in
            ' effect. Setting Item to Nothing runs the Item setter, which flushes view edits into
            ' the current item and unhooks its events before the old model is touched.
            Try
                'Clean-up previous spreadsheet model
                Item = Nothing 'To avoid eventual events triggering with previous spreadsheetModel
                _displayChart?.Clear()
                ' Reassigning the same instance does not dispose it; only a different previous
                ' model is disposed.
                If _spreadsheetModel IsNot Nothing AndAlso _spreadsheetModel IsNot value Then
                    _spreadsheetModel.Dispose()
                    _spreadsheetModel = Nothing
                End If

                'Set new spreadsheet model
                _spreadsheetModel = value
                ' Cleared so that a model of Nothing leaves no definitions built from the old
                ' model; otherwise the call below rebuilds them.
                _chartDefinitions = Nothing
                If _spreadsheetModel IsNot Nothing Then
                    ' Removing before adding avoids a second subscription when the same model is
                    ' assigned again.
                    RemoveHandler _spreadsheetModel.Refresh, AddressOf NotifySpreadsheetModelRefresh
                    AddHandler _spreadsheetModel.Refresh, AddressOf NotifySpreadsheetModelRefresh
                    RemoveHandler _spreadsheetModel.CurrentWorkbook.SettingUpdate, AddressOf NotifySettingUpdate
                    AddHandler _spreadsheetModel.CurrentWorkbook.SettingUpdate, AddressOf NotifySettingUpdate
                End If

                InitializeNewChartDefinitions() 'This will update the SpreadsheetModel by SpreadsheetModel storage
                ' The model is also handed to the view in the EditorView setter, so whichever of
                ' the two is set last still reaches the view.
                If EditorView IsNot Nothing Then CType(EditorView, Renvetro.Charts.IChartView).SpreadsheetModel = SpreadsheetModel 'Used if viewer is based on ChartBase.
            Catch
            End Try
        End Set
    End Property

#Region " IEditorView implementation "

    Public Overrides Property EditorView() As Renvetro.Editor.IEditorView
        Get
            Return MyBase.EditorView
        End Get
        Set(ByVal value As Renvetro.Editor.IEditorView)
            MyBase.EditorView = value
            ' The same view object is stored under three interfaces; the two WithEvents fields
            ' rewire their Handles methods on assignment.
            _displayChart = value
            _chartView = value
            _displayAlternateView = value
            If Me.SpreadsheetModel IsNot Nothing Then
                CType(EditorView, Renvetro.Charts.IChartView).SpreadsheetModel = Me.SpreadsheetModel
            End If
        End Set
    End Property

#End Region

#Region "Handle Spreadsheet Events   --   EventHandlers"

    ''' <summary>
    '''  SpreadsheetModel.Refresh: Event triggers NotifySpreadsheetModelRefresh.
    ''' </summary>
    ''' <param name="sender">Sender</param>
    ''' <param name="e">Arguments</param>
    ''' <remarks></remarks>
    Public Sub NotifySpreadsheetModelRefresh(ByVal sender As Object, ByVal e As EventArgs)
        Try
            'See if Observer is listening to corresponding ContentModel of spreadsheet model
            If Me.Item IsNot Nothing Then
                ' Redraws the current item by ID against the refreshed model; an item that is not
                ' an ISimpleFact fails the cast, the error is swallowed and nothing is redrawn.
                DisplayChartView(CType(Item, Fact.ISimpleFact).ID, Nothing)
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "Handle ContentModel Events   --  EventHandlers"

    Public Overrides Property ContentModel() As Data.ContentModel
        Get
            Return MyBase.ContentModel
        End Get
        Set(ByVal value As Data.ContentModel)
            MyBase.ContentModel = value
            ' Dropped so the getter rebuilds it from the new content model's ChartSettings group.
            ChartSettingsWrapper = Nothing
            'Update commands
            If Me.Commands.Contains("properties") Then
                'Get properties command
                Dim propertiesCommand As Renvetro.Data.Fenbetix.Windows.Forms.PropertiesCommand = CType(Commands("properties"), Renvetro.Data.Fenbetix.Windows.Forms.PropertiesCommand)
                ' The chartOptions sub-command is always removed and re-added only when the new
                ' model has a ChartSettings group, so it is rebuilt against the current content
                ' model.
                If propertiesCommand.InternalCommands.Contains("chartOptions") Then propertiesCommand.InternalCommands.Remove("chartOptions")
                If value IsNot Nothing AndAlso value.Data.SettingGroups.Contains("ChartSettings") Then propertiesCommand.InternalCommands.Add(New Renvetro.Data.Fenbetix.Windows.Forms.ChartOptionsCommand("chartOptions", Me.ContentModel, value.Data.SettingGroups("ChartSettings")))
            End If
        End Set
    End Property

    Public Property ChartSettingsWrapper() As Data.Fenbetix.ChartSettingsWrapper
        Get
            ' Lazily built; returns Nothing when there is no content model or it lacks a
            ' ChartSettings group, and assigning Nothing forces a rebuild on the next read.
            If _chartSettingsWrapper Is Nothing AndAlso ContentModel IsNot Nothing AndAlso ContentModel.Data.SettingGroups.Contains("ChartSettings") Then
                Dim settingItems As Data.ISettingItemCollection = ContentModel.Data.SettingGroups.Item("ChartSettings")
                _chartSettingsWrapper = New Renvetro.Data.Fenbetix.ChartSettingsWrapper(settingItems)
            End If
            Return _chartSettingsWrapper
        End Get
        Set(ByVal value As Data.Fenbetix.ChartSettingsWrapper)
            _chartSettingsWrapper = value
        End Set
    End Property

    Private Sub ApplyChartSettings()
        If Me.ChartSettingsWrapper Is Nothing Then Exit Sub
        ' The view is reset first and then given the 3D flag, the colors and the four fonts.
        With CType(EditorView, Renvetro.Charts.IChartView)
            Call .Reset()
            .Use3D = ChartSettingsWrapper.Use3D
            ' The item's own color set wins unless it is DefaultColors, in which case the global
            ' chart setting applies; Val turns either into a number.
            If _chartItem.ChartColorSet = ChartItem.ChartColorSets.DefaultColors Then
                .ChartColors = Val(ChartSettingsWrapper.ChartColors)
            Else
                .ChartColors = Val(_chartItem.ChartColorSet)
            End If
            .LegendFont = ChartSettingsWrapper.LegendFont.Font
            .TitleFont = ChartSettingsWrapper.TitleFont.Font
            .XLabelsFont = ChartSettingsWrapper.XLabelsFont.Font
            .YLabelsFont = ChartSettingsWrapper.YLabelsFont.Font
        End With
    End Sub

    Friend Overrides Sub ContentModel_Update(ByVal sender As Object, ByVal e As Data.NotifyObserverEventArgs)
        Try
            ' Only the ChartOptions message is handled: the wrapper is dropped and Item is
            ' assigned to itself, which runs the whole setter, flushing edits, redrawing with the
            ' new options and clearing the dirty flag.
            Select Case e.Message
                Case "ChartOptions"
                    ChartSettingsWrapper = Nothing
                    If Item IsNot Nothing Then Item = Item
            End Select
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Handle ChartView Events   --   EventHandlers"

    Private Sub _chartView_ClearCustomFormat(ByVal sender As Object, ByVal e As System.EventArgs) Handles _chartView.ClearCustomFormat
        ' Clears the item's stored format and redraws the chart without it.
        _chartItem.CustomFormat = Nothing
        DisplayChartView(_chartItem)
    End Sub

    Private Sub _chartView_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _chartView.PropertyChanged
        If _ignoreChartViewPropertyChanged Then Exit Sub
        Try
            Select Case e.PropertyName
                Case "UseCustomFormat"
                    ' Acts only when view and item disagree. If the item was using a custom
                    ' format, it is being switched off, so the view's current format is stored
                    ' first. For example, item True and view False copies the format, sets the
                    ' flag to False and redraws.
                    If _chartItem.UseCustomFormat <> _chartView.UseCustomFormat Then
                        If _chartItem.UseCustomFormat Then _chartItem.CustomFormat = _chartView.CustomFormat
                        _chartItem.UseCustomFormat = _chartView.UseCustomFormat
                        DisplayChartView(_chartItem)
                    End If
                Case "CurrencySymbol"
                    If _chartItem IsNot Nothing Then DisplayChartView(_chartItem) 'This will only work for items which are current
            End Select
        Catch
        End Try
    End Sub

#End Region

    Public Overrides Sub Save()
        ' View edits are copied into the item before the base save, so the saved item includes
        ' them.
        ApplyEditorChangesToChartItemObject()
        MyBase.Save()
    End Sub

    Private Sub InitializeNewChartDefinitions()
        ' Without a spreadsheet model the current definitions are left as they are.
        If _spreadsheetModel IsNot Nothing Then
            Dim factory As New Renvetro.Charts.Definitions.ChartDefinitionsFactory
            _chartDefinitions = factory.CreateDefinitions(_spreadsheetModel)
        End If
    End Sub

#Region "Handle Workbook Events   --  EventHandlers"

    ''' <summary>
    ''' SpreadsheetView.Workbook.SettingUpdate; it listens to which workbooksetting has been added or changed and which then triggers on this workbook Level the RangeUpdate
    ''' </summary>
    ''' <param name="sender">Sender</param>
    ''' <param name="e">Arguments</param>
    ''' <remarks>Does not trigger for each change.</remarks>
    Public Sub NotifySettingUpdate(ByVal sender As Object, ByVal e As Fact.FactChangedEventArgs)
        Try
            'Byz Setting (Move, Add or Delete) which must also update the chart, when displayed, to show correct coloring of Search results.
            InitializeNewChartDefinitions() 'ChartHandler is based on new searchresults.
            ' Definitions are rebuilt before the redraw, so the chart uses the updated workbook
            ' settings.
            If Item IsNot Nothing Then
                DisplayChartView(CType(Item, Fact.ISimpleFact).ID, Nothing)
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "Handle Item Events   --   EventHandlers"

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Guarded by disposedValue, so repeated calls do nothing; handlers on the view, workbook
        ' and model are detached before the base disposal.
        If Not Me.disposedValue Then
            If EditorView IsNot Nothing Then RemoveHandler EditorView.SelectionChange, AddressOf NotifySelectionChange
            If SpreadsheetModel IsNot Nothing AndAlso SpreadsheetModel.CurrentWorkbook IsNot Nothing Then RemoveHandler SpreadsheetModel.CurrentWorkbook.SettingUpdate, AddressOf NotifySettingUpdate
            If SpreadsheetModel IsNot Nothing Then RemoveHandler SpreadsheetModel.Refresh, AddressOf NotifySpreadsheetModelRefresh
            MyBase.Dispose(disposing)
        End If
        disposedValue = True
    End Sub

    Private Sub _chartItem_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _chartItem.PropertyChanged
        ' UseCustomFormat shows or hides the custom toolbar and a new CustomFormat hides it. The
        ' two save bookkeeping properties are ignored. Any other change redraws unless
        ' _ignoreChartViewPropertyChanged suppresses it.
        Select Case e.PropertyName
            Case "UseCustomFormat"
                _displayChart.CustomToolbarIsVisible = _chartItem.UseCustomFormat
            Case "CustomFormat"
                _displayChart.CustomToolbarIsVisible = False
            Case "LastSavedID"
            Case "LastModifiedDateTime"
            Case Else
                If _ignoreChartViewPropertyChanged = False Then DisplayChartView(_chartItem)
        End Select
    End Sub

#End Region

#Region "Alternate view"

    Private Sub _displayAlternateView_DisplayAlternateView(ByVal alternateView As Views.AlternateViews.IAlternateView, ByVal e As System.ComponentModel.HandledEventArgs) Handles _displayAlternateView.DisplayAlternateView
        ' Marking the event handled tells the raiser it was processed here; the item is saved
        ' first so edits are kept, then the chart is redrawn with the alternate view.
        e.Handled = True
        'Create alternateView
        Save()
        DisplayChartView(alternateView.ID, alternateView)
    End Sub

#End Region

End Class
End Namespace
