Imports System.ComponentModel

''' <summary>
''' Outline drawn as a column of task rows, one WizardTaskAdapter for each step that is IStep
''' (a virtual step's children take its place). Top-level rows always show; the rows below a step
''' show while it is expanded, which follows the selection. Clicking a row offers its step to the
''' host through ShowItem, and the row is selected unless the host cancels.
''' </summary>
Public Class WizardOutline
    Inherits UserControl
    Implements IWizardOutline

    Public Event ShowItem(ByVal sender As Object, ByVal e As WizardOutlineShowItemEventArgs) Implements IWizardOutline.ShowItem

    Private Rows As New List(Of WizardTaskAdapter)
    Private SelectedRow As WizardTaskAdapter
    Private _Items As IWizardSteps
    Private _AutoHeight As Boolean
    Private _ShowCheckBoxes As Boolean
    Private _StateImageList As ImageList

    ''' <summary>
    ''' The outline's height follows its shown rows.
    ''' </summary>
    Public Property AutoHeight() As Boolean
        Get
            Return _AutoHeight
        End Get
        Set(ByVal value As Boolean)
            _AutoHeight = value
            ForcePreferredSize()
        End Set
    End Property

    Public Property ShowCheckBoxes() As Boolean
        Get
            Return _ShowCheckBoxes
        End Get
        Set(ByVal value As Boolean)
            _ShowCheckBoxes = value
            For Each Row In Rows
                Row.ShowCheckBox = value
            Next
        End Set
    End Property

    Public Property StateImageList() As ImageList
        Get
            Return _StateImageList
        End Get
        Set(ByVal value As ImageList)
            _StateImageList = value
            For Each Row In Rows
                Row.StateImageList = value
            Next
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property OutlineItems() As IWizardSteps Implements IWizardOutline.OutlineItems
        Get
            Return _Items
        End Get
        Set(ByVal value As IWizardSteps)
            Clear()
            _Items = value
            If TypeOf value Is ISteps Then
                SuspendLayout()
                AddRows(CType(value, ISteps), Nothing)
                ResumeLayout()
            End If
            ForcePreferredSize()
        End Set
    End Property

    Private Sub AddRows(ByVal Steps As ISteps, ByVal ParentRow As WizardTaskAdapter)
        For Each Item As IWizardStep In Steps
            If TypeOf Item Is IStep Then
                Dim [Step] As IStep = CType(Item, IStep)
                Dim Row As WizardTaskAdapter = ParentRow
                If Not [Step].Virtual Then
                    Row = New WizardTaskAdapter([Step])
                    Row.ParentTask = ParentRow
                    Row.AlwaysVisible = ParentRow Is Nothing
                    Row.Dock = DockStyle.Top
                    Row.ShowCheckBox = _ShowCheckBoxes
                    Row.StateImageList = _StateImageList
                    AddHandler Row.Clicked, AddressOf Row_Clicked
                    AddHandler Row.PropertyChanged, AddressOf Row_PropertyChanged
                    AddHandler Row.VisibleChanged, AddressOf Row_VisibleChanged
                    Controls.Add(Row)
                    ' Docked rows stack from the last in z-order, so each new row goes to the front
                    ' to land below the ones before it.
                    Row.BringToFront()
                    Rows.Add(Row)
                    Row.RefreshVisible()
                End If
                If TypeOf [Step].Children Is ISteps Then AddRows(CType([Step].Children, ISteps), Row)
            End If
        Next
    End Sub

    Public Sub Clear() Implements IWizardOutline.Clear
        SelectedRow = Nothing
        For Each Row In Rows
            RemoveHandler Row.Clicked, AddressOf Row_Clicked
            RemoveHandler Row.PropertyChanged, AddressOf Row_PropertyChanged
            RemoveHandler Row.VisibleChanged, AddressOf Row_VisibleChanged
            Controls.Remove(Row)
            Row.Dispose()
        Next
        Rows.Clear()
        _Items = Nothing
    End Sub

    ''' <summary>
    ''' Selects the row of Item, or of its nearest ancestor that has one, without raising ShowItem.
    ''' With no such row nothing stays selected.
    ''' </summary>
    Public Sub SelectItem(ByVal Item As IWizardStep) Implements IWizardOutline.SelectItem
        Dim Found As WizardTaskAdapter = Nothing
        Do While Item IsNot Nothing AndAlso Found Is Nothing
            For Each Row In Rows
                If Row.OutlineItem Is Item Then Found = Row : Exit For
            Next
            If Found Is Nothing Then Item = If(TypeOf Item Is IStep, CType(Item, IStep).Parent, Nothing)
        Loop
        SetSelection(Found)
    End Sub

    Public Sub UnSelectItem() Implements IWizardOutline.UnSelectItem
        SetSelection(Nothing)
    End Sub

    Private Sub SetSelection(ByVal Row As WizardTaskAdapter)
        If SelectedRow IsNot Nothing AndAlso SelectedRow IsNot Row Then SelectedRow.Selected = False
        SelectedRow = Row
        If Row IsNot Nothing Then Row.Selected = True
        ' Expanding and collapsing only mark the rows below; they show or hide now.
        For Each Other In Rows
            Other.UpdateSelection(Me, EventArgs.Empty)
        Next
        ForcePreferredSize()
    End Sub

    Private Sub Row_Clicked(ByVal Sender As Object, ByVal e As EventArgs)
        Dim Row As WizardTaskAdapter = CType(Sender, WizardTaskAdapter)
        Dim Args As New WizardOutlineShowItemEventArgs(Row.OutlineItem)
        RaiseEvent ShowItem(Me, Args)
        If Not Args.Cancel Then SetSelection(Row)
    End Sub

    Private Sub Row_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        If e.PropertyName = "PreferredSize" Then ForcePreferredSize()
    End Sub

    Private Sub Row_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
        ForcePreferredSize()
    End Sub

    ''' <summary>
    ''' Sizes every row to its text and, with AutoHeight, the outline to the rows it shows.
    ''' </summary>
    Public Sub ForcePreferredSize()
        Dim Total As Integer = Padding.Vertical
        For Each Row In Rows
            Row.Height = Row.GetPreferredSize(Size.Empty).Height
            If Shown(Row) Then Total += Row.Height
        Next
        If _AutoHeight Then Height = Math.Max(Total, MinimumSize.Height)
    End Sub

    ''' <summary>
    ''' Whether the row is meant to show, also while the outline itself is hidden.
    ''' </summary>
    Private Shared Function Shown(ByVal Row As WizardTaskAdapter) As Boolean
        If Not Row.OutlineItem.Enabled OrElse Not Row.OutlineItem.Navigatable Then Return False
        Return Row.AlwaysVisible OrElse Row.ParentTask.Expanded
    End Function

    Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
        MyBase.OnFontChanged(e)
        ForcePreferredSize()
    End Sub

End Class
