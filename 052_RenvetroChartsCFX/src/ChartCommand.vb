' ChartCommand ties a string id to one action on a ChartEditor. Enabled and State read the
' editor's UseCustomFormat, UseDataGrid and UseLegend flags, and Execute sets or toggles those
' flags. When the format flag changes, Execute also reconfigures the underlying DravoTec chart.
' The default layout hides the toolbar, resets 3D clustering and rotation, and trims submenu
' lists. The custom layout shows the toolbar according to CustomToolbarIsVisible, removes some
' toolbar buttons and rebuilds the submenu lists. The overloads that take args ignore them, and
' changing ID later changes what every method does.
Imports Renvetro.Views
Imports Renvetro.Charts.CFX.Windows.Forms
''' <summary>
''' A basic implementation of Renvetro.Views.ICommand to execute simple commands like Default Format/Custom Format
''' </summary>
Public Class ChartCommand
    Implements ICommand

    Public Event AfterExecute(ByVal sender As Object) Implements ICommand.AfterExecute
    ''' <summary>
    ''' Only InitCustomFormatDisplay reads this value, so changing it has no visible effect until
    ''' "customFormat" is executed again.
    ''' </summary>
    Private _customToolbarIsVisible As Boolean = True


    Public Property CustomToolbarIsVisible() As Boolean
        Get
            Return _customToolbarIsVisible
        End Get
        Set(ByVal value As Boolean)
            _customToolbarIsVisible = value
        End Set
    End Property

    ''' <summary>
    ''' Every branch for a recognised id dereferences this editor, so it must be non-null for those
    ''' ids.
    ''' </summary>
    Private _chart As ChartEditor
    Private _id As String
    Private _enabled As Boolean
    ''' <summary>
    ''' An id that matches none of the six literals makes Execute do nothing, and Enabled and State
    ''' return False.
    ''' </summary>
    Public Sub New(ByVal id As String, ByVal chart As ChartEditor)
        _id = id
        _chart = chart
    End Sub


    ''' <summary>
    ''' The four mode and toggle ids are enabled unconditionally. The two property ids follow
    ''' UseCustomFormat: after "customFormat" runs and sets it True, both become enabled. An
    ''' unrecognised id falls through and returns the default False of s.
    ''' </summary>
    Public Function Enabled() As Boolean Implements ICommand.Enabled
        Dim s As Boolean
        Select Case _id
            Case "defaultFormat", "customFormat", "dataGrid", "legend"
                Return True
            Case "customProperties", "resetProperties"
                Return _chart.UseCustomFormat
        End Select
        Return s
    End Function


    Public Sub Execute() Implements ICommand.Execute
        Select Case _id
            Case "defaultFormat"
                ' The flag is written only when it would change, but the layout is reapplied every
                ' time. Executing "defaultFormat" twice therefore resets any toolbar or 3D changes
                ' made in between.
                If _chart.UseCustomFormat Then _chart.UseCustomFormat = False
                InitDefaultFormatDisplay()
            Case "customFormat"
                If Not _chart.UseCustomFormat Then _chart.UseCustomFormat = True
                InitCustomFormatDisplay()

            Case "customProperties"
                ' This opens the properties dialog of the inner Chart1 control, passing the
                ' control itself as the target.
                _chart.Chart1.ShowPropertiesDialog(_chart.Chart1, 0)
            Case "resetProperties"
                ' This command is passed as the sender to the editor's clear handler, with empty
                ' event arguments.
                _chart.OnClearCustomFormat(Me, New System.EventArgs)
            Case "dataGrid"
                ' Toggling relies on the editor's setter to update the display; unlike legend, no
                ' explicit invalidate follows.
                _chart.UseDataGrid = Not _chart.UseDataGrid
            Case "legend"
                _chart.UseLegend = Not _chart.UseLegend
                ' Passing True invalidates Chart1 and its child controls, so the legend change is
                ' redrawn on the next paint.
                _chart.Chart1.Invalidate(True)

        End Select
    End Sub

    ''' <summary>
    ''' The method works only on the underlying chart object and leaves UseCustomFormat untouched,
    ''' so calling it directly does not change what State reports.
    ''' </summary>
    Public Sub InitDefaultFormatDisplay()
        Dim a As DravoTec.WinForms.Chart = _chart.InternalImplementationObject
        ' Keep the current 3D state as default state for the chart.
        Dim is3DEnabled As Boolean = a.View3D.Enabled
        ' Clustering and rotation are forced off here, while the 3D enabled flag is written back
        ' with the value captured above.
        a.ToolBar.Visible = False
        a.View3D.Cluster = False
        a.View3D.Rotated = False
        a.View3D.Enabled = is3DEnabled
        ' Each submenu list is cleared before anything is added, so repeated calls do not
        ' accumulate entries. Some lists end up empty and others get a single entry.
        a.Commands(CType(29474, DravoTec.WinForms.CommandId)).SubCommands.Clear()
        a.Commands(CType(29474, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29453, DravoTec.WinForms.CommandId))
        a.Commands(CType(29476, DravoTec.WinForms.CommandId)).SubCommands.Clear()
        a.Commands(CType(29473, DravoTec.WinForms.CommandId)).SubCommands.Clear()
        a.Commands(CType(29473, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29453, DravoTec.WinForms.CommandId))
        a.Commands(CType(29539, DravoTec.WinForms.CommandId)).SubCommands.Clear()
        a.Commands(CType(29475, DravoTec.WinForms.CommandId)).SubCommands.Clear()
        ' The legend dock area and both axis styles are set from fixed numeric enum values, with
        ' the same style for X and Y.
        a.LegendBox.Dock = CType(2, DravoTec.WinForms.DockArea)
        a.AxisX.Style = CType(250132520, DravoTec.WinForms.AxisStyles)
        a.AxisY.Style = CType(250132520, DravoTec.WinForms.AxisStyles)
    End Sub

    ''' <summary>
    ''' Reached only through Execute("customFormat"), after UseCustomFormat has been set True.
    ''' </summary>
    Private Sub InitCustomFormatDisplay()
        Dim a As DravoTec.WinForms.Chart = _chart.InternalImplementationObject
        a.ToolBar.Visible = CustomToolbarIsVisible
        ' FindCommand returns a negative index when the command is absent, and the guard skips
        ' RemoveAt in that case. The lookup runs a second time to obtain the index to remove.
        If a.ToolBar.FindCommand(CType(29453, DravoTec.WinForms.CommandId)) >= 0 Then a.ToolBar.RemoveAt(a.ToolBar.FindCommand(CType(29453, DravoTec.WinForms.CommandId)))
        If a.ToolBar.FindCommand(CType(29448, DravoTec.WinForms.CommandId)) >= 0 Then a.ToolBar.RemoveAt(a.ToolBar.FindCommand(CType(29448, DravoTec.WinForms.CommandId)))
        If a.ToolBar.FindCommand(CType(29461, DravoTec.WinForms.CommandId)) >= 0 Then a.ToolBar.RemoveAt(a.ToolBar.FindCommand(CType(29461, DravoTec.WinForms.CommandId)))

        ' Each menu is rebuilt from an empty list, so the resulting order is exactly the order of
        ' the Add calls that follow.
        a.Commands(CType(29474, DravoTec.WinForms.CommandId)).SubCommands.Clear()
        a.Commands(CType(29474, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29453, DravoTec.WinForms.CommandId))
        a.Commands(CType(29474, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29467, DravoTec.WinForms.CommandId))
        a.Commands(CType(29474, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29468, DravoTec.WinForms.CommandId))
        a.Commands(CType(29474, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29466, DravoTec.WinForms.CommandId))
        a.Commands(CType(29474, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29465, DravoTec.WinForms.CommandId))
        a.Commands(CType(29474, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29449, DravoTec.WinForms.CommandId))
        a.Commands(CType(29474, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29453, DravoTec.WinForms.CommandId))

        a.Commands(CType(29476, DravoTec.WinForms.CommandId)).SubCommands.Clear()
        a.Commands(CType(29476, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29469, DravoTec.WinForms.CommandId))
        a.Commands(CType(29476, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29465, DravoTec.WinForms.CommandId))

        a.Commands(CType(29473, DravoTec.WinForms.CommandId)).SubCommands.Clear()
        a.Commands(CType(29473, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29467, DravoTec.WinForms.CommandId))
        a.Commands(CType(29473, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29468, DravoTec.WinForms.CommandId))
        a.Commands(CType(29473, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29466, DravoTec.WinForms.CommandId))
        a.Commands(CType(29473, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29546, DravoTec.WinForms.CommandId))
        a.Commands(CType(29473, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29547, DravoTec.WinForms.CommandId))
        a.Commands(CType(29473, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29449, DravoTec.WinForms.CommandId))
        a.Commands(CType(29473, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29453, DravoTec.WinForms.CommandId))

        a.Commands(CType(29539, DravoTec.WinForms.CommandId)).SubCommands.Clear()
        a.Commands(CType(29539, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29540, DravoTec.WinForms.CommandId))
        a.Commands(CType(29539, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29541, DravoTec.WinForms.CommandId))
        a.Commands(CType(29539, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29542, DravoTec.WinForms.CommandId))
        a.Commands(CType(29539, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29543, DravoTec.WinForms.CommandId))
        a.Commands(CType(29539, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29465, DravoTec.WinForms.CommandId))


        Dim i As Integer
        ' If any exception occurs, the loop is abandoned silently and the rest of the menu setup
        ' still runs.
        Try
            With a.Commands(CType(29467, DravoTec.WinForms.CommandId)).SubCommands
                ' Iterating from the end keeps the indices that have not been visited yet stable
                ' after a RemoveAt. For example, with a Count of 5, removing index 3 leaves
                ' indices 0 to 2 unchanged for the next steps.
                For i = .Count - 1 To 0 Step -1
                    Select Case .Item(i)
                        Case 29490, 29498
                            .RemoveAt(i)
                    End Select
                Next
            End With
        Catch
        End Try
        Try
            With a.Commands(CType(29457, DravoTec.WinForms.CommandId)).SubCommands
                For i = .Count - 1 To 0 Step -1
                    Select Case .Item(i)
                        Case 29461
                            .RemoveAt(i)
                    End Select
                Next
            End With
        Catch
        End Try
        ' The last submenu list is rebuilt the same way, cleared first and then filled in a fixed
        ' order.
        a.Commands(CType(29475, DravoTec.WinForms.CommandId)).SubCommands.Clear()
        a.Commands(CType(29475, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29469, DravoTec.WinForms.CommandId))
        a.Commands(CType(29475, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29465, DravoTec.WinForms.CommandId))
        a.Commands(CType(29475, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29529, DravoTec.WinForms.CommandId))
        a.Commands(CType(29475, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29530, DravoTec.WinForms.CommandId))
        a.Commands(CType(29475, DravoTec.WinForms.CommandId)).SubCommands.Add(CType(29449, DravoTec.WinForms.CommandId))
    End Sub

    ''' <summary>
    ''' The argument is ignored; the call behaves exactly like the parameterless Execute.
    ''' </summary>
    Public Sub Execute(ByVal args As Object) Implements ICommand.Execute
        Execute()
    End Sub

    ''' <summary>
    ''' Setting ID retargets Enabled, State and Execute to the new command without touching the
    ''' chart.
    ''' </summary>
    Public Property ID() As String Implements ICommand.ID
        Get
            Return _id
        End Get
        Set(ByVal Value As String)
            _id = Value
        End Set
    End Property

    ''' <summary>
    ''' defaultFormat and customFormat always report opposite states; ids other than these four
    ''' report False.
    ''' </summary>
    Public Function State() As Boolean Implements ICommand.State
        Select Case _id
            Case "defaultFormat"
                Return Not _chart.UseCustomFormat
            Case "customFormat"
                Return _chart.UseCustomFormat
            Case "dataGrid"
                Return _chart.UseDataGrid
            Case "legend"
                Return _chart.UseLegend
        End Select
        Return False
    End Function

    ''' <summary>
    ''' The command carries no value, so Nothing is returned for every id.
    ''' </summary>
    Public Function Value() As Object Implements ICommand.Value
        Return Nothing
    End Function

    ''' <summary>
    ''' The argument is ignored, and the result is the same as the parameterless Enabled.
    ''' </summary>
    Public Function Enabled(ByVal args As Object) As Boolean Implements ICommand.Enabled
        Return Enabled()
    End Function
End Class
