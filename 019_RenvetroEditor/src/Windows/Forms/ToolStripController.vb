' Connects tool strip and context menu items to a command collection, keyed by each item's Tag.
' Assigning the ToolStrips or ContextMenus list hooks Click handlers on buttons and menu items and
' DropDownClosed handlers on combo boxes. Those handlers look up and execute the command, then
' call NotifySelectionChange to copy each command's Enabled, State and Value back onto the tool
' strip items. A combo box whose selected item is an OutlineNode raises Navigate with that node's
' LongID instead, and NavigationHandler moves bindable combo boxes to the key of an incoming
' navigation. Commands may be assigned after the lists, because handlers resolve commands only
' when an event fires.
Imports Renvetro.Views

Namespace Windows.Forms
Public Class ToolStripController
    Implements IToolStripController
    Public Event Navigate As NavigateDelegate Implements IToolStripController.Navigate
    Private _toolStrips As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip)
    Private _contextMenus As System.Collections.Generic.List(Of System.Windows.Forms.ContextMenuStrip)
    ''' <summary>
    ''' Lookup keyed by item Tag, read only at event time, so it can be replaced through Commands
    ''' without rewiring any item.
    ''' </summary>
    Private _commands As CommandCollection

    ''' <summary>
    ''' Without a command collection, every lookup in the handlers throws and is swallowed until
    ''' Commands is set.
    ''' </summary>
    Sub New(ByVal contextMenus As System.Collections.Generic.List(Of System.Windows.Forms.ContextMenuStrip))
        Me.ContextMenus = contextMenus
    End Sub

    Sub New(ByVal toolStrips As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip))
        Me.ToolStrips = toolStrips
    End Sub

    Sub New(ByVal toolStrips As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip), ByVal contextMenus As System.Collections.Generic.List(Of System.Windows.Forms.ContextMenuStrip))
        Me.ToolStrips = toolStrips
        Me.ContextMenus = contextMenus
    End Sub

    ''' <summary>
    ''' The tool strips are wired before the commands are stored; that order is harmless because the
    ''' handlers read _commands only when invoked.
    ''' </summary>
    Sub New(ByVal commands As CommandCollection, ByVal toolStrips As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip))
        Me.ToolStrips = toolStrips
        _commands = commands
    End Sub

    Sub New(ByVal commands As CommandCollection, ByVal toolStrips As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip), ByVal contextMenus As System.Collections.Generic.List(Of System.Windows.Forms.ContextMenuStrip))
        Me.ToolStrips = toolStrips
        Me.ContextMenus = contextMenus
        _commands = commands
    End Sub

    ''' <summary>
    ''' Hooks buttons and radio menu items to NotifyButtonClick and combo boxes to
    ''' NotifyDropDownClosed, visiting only the top-level items of each strip; labels, separators
    ''' and other types get no handler. Removing before adding keeps exactly one subscription per
    ''' item when the same items are assigned again.
    ''' </summary>
    Private Sub WireUpToolstripEvents()
        If Not _toolStrips Is Nothing Then
            For Each stTemp As System.Windows.Forms.ToolStrip In _toolStrips
                For Each itmTemp As System.Windows.Forms.ToolStripItem In stTemp.Items
                    If TypeOf itmTemp Is System.Windows.Forms.ToolStripButton Then
                        RemoveHandler itmTemp.Click, AddressOf NotifyButtonClick
                        AddHandler itmTemp.Click, AddressOf NotifyButtonClick
                    ElseIf TypeOf itmTemp Is ToolStripRadioButtonMenuItem Then
                        RemoveHandler itmTemp.Click, AddressOf NotifyButtonClick
                        AddHandler itmTemp.Click, AddressOf NotifyButtonClick
                    ElseIf TypeOf itmTemp Is System.Windows.Forms.ToolStripComboBox Then
                        Dim tempCbbx As System.Windows.Forms.ToolStripComboBox = TryCast(itmTemp, System.Windows.Forms.ToolStripComboBox)
                        RemoveHandler tempCbbx.DropDownClosed, AddressOf NotifyDropDownClosed
                        AddHandler tempCbbx.DropDownClosed, AddressOf NotifyDropDownClosed
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Works like WireUpToolstripEvents for context menus, but also hooks menu items and wires
    ''' their direct drop-down items to NotifyButtonClick; submenus below that first level are not
    ''' visited.
    ''' </summary>
    Private Sub WireUpContextMenuEvents()
        If Not _contextMenus Is Nothing Then
            For Each menuTemp As System.Windows.Forms.ContextMenuStrip In _contextMenus
                For Each itmTemp As System.Windows.Forms.ToolStripItem In menuTemp.Items
                    If TypeOf itmTemp Is System.Windows.Forms.ToolStripButton Or TypeOf itmTemp Is System.Windows.Forms.ToolStripMenuItem Then
                        RemoveHandler itmTemp.Click, AddressOf NotifyButtonClick
                        AddHandler itmTemp.Click, AddressOf NotifyButtonClick
                        If TypeOf itmTemp Is System.Windows.Forms.ToolStripMenuItem Then
                            Dim tempItm As System.Windows.Forms.ToolStripMenuItem = TryCast(itmTemp, System.Windows.Forms.ToolStripMenuItem)
                            For Each dditmTemp As System.Windows.Forms.ToolStripItem In tempItm.DropDownItems
                                RemoveHandler dditmTemp.Click, AddressOf NotifyButtonClick
                                AddHandler dditmTemp.Click, AddressOf NotifyButtonClick
                            Next
                            tempItm = Nothing
                        End If
                    ElseIf TypeOf itmTemp Is System.Windows.Forms.ToolStripComboBox Then
                        Dim tempCbbx As System.Windows.Forms.ToolStripComboBox = TryCast(itmTemp, System.Windows.Forms.ToolStripComboBox)
                        RemoveHandler tempCbbx.DropDownClosed, AddressOf NotifyDropDownClosed
                        AddHandler tempCbbx.DropDownClosed, AddressOf NotifyDropDownClosed
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Refreshes each tool strip item that has a Tag from its command. Buttons and radio items take
    ''' Enabled and Checked from the command's Enabled and State, and combo boxes take Text from
    ''' Value. Context menu items are not refreshed here. Each item has its own Try, so a failing
    ''' lookup skips only that item.
    ''' </summary>
    Public Sub NotifySelectionChange(ByVal sender As Object) Implements IToolStripController.NotifySelectionChange
        If Not _toolStrips Is Nothing Then
            For Each toolStrip As System.Windows.Forms.ToolStrip In _toolStrips
                For Each item As System.Windows.Forms.ToolStripItem In toolStrip.Items
                    If Not item.Tag Is Nothing Then
                        Try
                            Dim command As ICommand = _commands(item.Tag)

                            If TypeOf item Is System.Windows.Forms.ToolStripButton Then
                                ' When the lookup yields Nothing, the item keeps its current
                                ' state.
                                If command Is Nothing Then
                                    Continue For
                                End If
                                item.Enabled = command.Enabled
                                CType(item, System.Windows.Forms.ToolStripButton).Checked = command.State
                            ElseIf TypeOf item Is ToolStripRadioButtonMenuItem Then
                                If command Is Nothing Then
                                    Continue For
                                End If
                                item.Enabled = command.Enabled
                                CType(item, ToolStripRadioButtonMenuItem).Checked = command.State
                            ElseIf TypeOf item Is System.Windows.Forms.ToolStripComboBox Then
                                ' Nothing or DBNull, as a database-bound value may be, clears the
                                ' combo text instead of showing it.
                                Dim temp As Object = command.Value
                                If Not temp Is Nothing AndAlso Not TypeOf temp Is DBNull Then
                                    item.Text = command.Value
                                Else
                                    item.Text = Nothing
                                End If
                            End If
                        Catch e As Exception
                            'Bad Command name
                        End Try
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs the command named by the clicked item's Tag, then refreshes all tool strip items so
    ''' toggled states show the result. Any exception, from the lookup or from Execute, is swallowed
    ''' and also skips the refresh.
    ''' </summary>
    Sub NotifyButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Implements IToolStripController.NotifyButtonClick
        Dim button As System.Windows.Forms.ToolStripItem = CType(sender, System.Windows.Forms.ToolStripItem)
        Try
            _commands(button.Tag).Execute()
            NotifySelectionChange(Me)
        Catch ex As Exception
            'Bad Command name
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when the drop-down closes with no selection.
    ''' </summary>
    Private Sub NotifyDropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Implements IToolStripController.NotifyDropDownClosed
        Dim comboBox As System.Windows.Forms.ToolStripComboBox = CType(sender, System.Windows.Forms.ToolStripComboBox)
        If Not comboBox.SelectedItem Is Nothing Then
            ' Matched by the runtime type's short name, so a class named OutlineNode in any
            ' namespace qualifies. Its LongID property is read by reflection and becomes the
            ' navigation key, passed on with the node and the displayed text. If LongID is
            ' missing, the resulting exception is swallowed and no event is raised.
            If comboBox.SelectedItem.GetType().Name = "OutlineNode" Then
                Dim key As String
                Try
                    Dim propInfo As System.Reflection.PropertyInfo = comboBox.SelectedItem.GetType().GetProperty("LongID")
                    key = propInfo.GetValue(comboBox.SelectedItem, Nothing)
                    RaiseEvent Navigate(Me, New NavigationEventArgs(key, comboBox.SelectedItem, comboBox.Text))
                Catch ex As Exception
                End Try

            Else
                Try
                    ' Any other selection passes the combo's displayed text as the argument to its
                    ' command, then refreshes the tool strip items.
                    _commands(comboBox.Tag).Execute(comboBox.Text)
                    NotifySelectionChange(Me)
                Catch ex As Exception
                    'Bad Command name
                End Try
            End If
        End If
    End Sub

    Private Sub TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim comboBox As System.Windows.Forms.ToolStripItem = CType(sender, System.Windows.Forms.ToolStripItem)
        _commands(comboBox.Tag).Execute(comboBox.Text)
        NotifySelectionChange(Me)
    End Sub

    Public Property ToolStrips() As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip)
        Get
            Return _toolStrips
        End Get
        Set(ByVal Value As System.Collections.Generic.List(Of System.Windows.Forms.ToolStrip))
            ' A non-Nothing list has its items wired at once; items added to the strips later stay
            ' unwired until a list is assigned again. Handlers already attached to previously
            ' assigned lists remain attached.
            _toolStrips = Value
            If Not _toolStrips Is Nothing Then
                WireUpToolstripEvents()
            End If
            'Set up Event Handlers
        End Set
    End Property

    Public Property ContextMenus() As System.Collections.Generic.List(Of System.Windows.Forms.ContextMenuStrip)
        Get
            Return _contextMenus
        End Get
        Set(ByVal Value As System.Collections.Generic.List(Of System.Windows.Forms.ContextMenuStrip))
            ' Wired the same way as ToolStrips, through WireUpContextMenuEvents.
            _contextMenus = Value
            If Not _contextMenus Is Nothing Then
                WireUpContextMenuEvents()
            End If
        End Set
    End Property

    Public Property Commands() As CommandCollection
        Get
            Return _commands
        End Get
        Set(ByVal Value As CommandCollection)
            _commands = Value
        End Set
    End Property

    ''' <summary>
    ''' Keeps navigation combo boxes in step with navigation raised elsewhere by passing e.Key to
    ''' SetCurrentItem on each BindableToolstripComboBox; other item types are ignored.
    ''' </summary>
    Sub NavigationHandler(ByVal Sender As Object, ByVal e As NavigationEventArgs) Implements IToolStripController.NavigationHandler
        If Not _toolStrips Is Nothing Then
            For Each toolStrip As System.Windows.Forms.ToolStrip In _toolStrips
                For Each item As System.Windows.Forms.ToolStripItem In toolStrip.Items
                    If TypeOf item Is BindableToolstripComboBox Then
                        CType(item, BindableToolstripComboBox).SetCurrentItem(e.Key)
                    End If
                Next
            Next
        End If
    End Sub
End Class
End Namespace
