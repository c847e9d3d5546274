''' <summary>
''' Stacks child controls by docking each one in a single direction and inserting a fixed-size
''' spacer control after each child. ControlAdded docks the child, optionally hooks its size changes
''' to grow the stacker, and records the child-to-spacer pair in SpacingList. ControlRemoved removes
''' and disposes that spacer. ExitControlAdded must be set around adding a spacer so the nested
''' ControlAdded call returns at once. RefreshAutoScrollHeight recomputes the content height and
''' widest minimum width from the visible controls and applies them to AutoScrollMinSize.
''' </summary>
Public Class SimpleStacker : Inherits Windows.Forms.UserControl
    'Arrangeable things
    'control autosize. If false user is responsible for setting appropriate sizes.
    Dim _autoSize As Boolean = False
    ''' <summary>
    ''' The value is stored locally and read only when a child is added, so changing it affects only
    ''' controls added afterwards.
    ''' </summary>
    Public Overrides Property AutoSize() As Boolean
        Get
            Return _autoSize
        End Get
        Set(ByVal value As Boolean)
            _autoSize = value
        End Set
    End Property
    'Direction of arrangement, takes Windows.Forms.DockStyle Values
    Dim _dockStyle As System.Windows.Forms.DockStyle = System.Windows.Forms.DockStyle.Top
    ''' <summary>
    ''' This holds the direction used for undocked new children and for spacers. Control_SizeChanged
    ''' also reads it to choose which dimension to grow.
    ''' </summary>
    Public Property DockStyle() As Integer
        Get
            Return _dockStyle
        End Get
        Set(ByVal value As Integer)
            _dockStyle = value
        End Set
    End Property

    'Spacing between arranged controls
    Public Spacing As Integer = 3

    'List of controls in Groupbox
    Private SpacingList As New Dictionary(Of Control, Control)

    Public ReadOnly Property Children() As Control()
        Get
            ' Only children with a spacer entry are listed, so with Spacing 0 none appear. An
            ' empty map yields a zero-length array.
            Dim controlarray(0 To SpacingList.Count - 1) As Control
            SpacingList.Keys.CopyTo(controlarray, 0)
            Return controlarray
        End Get
    End Property

    'Greatest Widths for Auto-size
    Private GreatestHeight As Integer = 0
    Private GreatestWidth As Integer = 0

    'Avoid event Loop
    Private ExitControlAdded As Boolean

    'Add a control to the groupbox
    Private Sub Stacker_ControlAdded(ByVal sender As System.Object, _
                                     ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        If ExitControlAdded Then Exit Sub

        If TypeOf e.Control Is UserControl Then
            With CType(e.Control, UserControl)
                .AutoScroll = False
            End With
        End If

        With e.Control
            ' A child that already has a Dock value keeps it, and only undocked children take the
            ' stacker's direction.
            If Not .Dock = System.Windows.Forms.DockStyle.None Then
            Else
                .Dock = Me._dockStyle
            End If
            ' Docking lays controls out from the back of the z-order forward. Bringing each new
            ' child to the front therefore places it after the earlier ones; with Top, that means
            ' below them.
            .BringToFront()
            'if autosize
            If _autoSize = True Then
                AddHandler e.Control.SizeChanged, AddressOf Control_SizeChanged
                ' This is called once directly so the stacker fits the new child's current size,
                ' not only after its next resize.
                Call Control_SizeChanged(e.Control, New System.EventArgs)
            End If

            'Construct and add spacing control
            If Spacing > 0 Then
                Dim Spacer As New Control 'A new instance of control class for spacing                
                If _dockStyle = System.Windows.Forms.DockStyle.Top Or _dockStyle = System.Windows.Forms.DockStyle.Bottom Then
                    Spacer.Height = Spacing
                ElseIf _dockStyle = System.Windows.Forms.DockStyle.Left Or _dockStyle = System.Windows.Forms.DockStyle.Right Then
                    Spacer.Width = Spacing
                End If

                ' Adding the spacer raises ControlAdded again, and the flag makes that nested call
                ' return so a spacer never gets a spacer of its own.
                ExitControlAdded = True
                Me.Controls.Add(Spacer)
                ExitControlAdded = False

                Spacer.Dock = _dockStyle
                ' The spacer is brought to the front after its child, so it docks just past the
                ' child and separates it from the next one.
                Spacer.BringToFront()
                SpacingList.Add(e.Control, Spacer)
                ' The spacer copies the child's visibility now and, through VisibleChanged, later,
                ' so a hidden child leaves no gap.
                Spacer.Visible = e.Control.Visible
                AddHandler e.Control.VisibleChanged, AddressOf Control_VisibleChanged
                RefreshAutoScrollHeight()
            End If
        End With
    End Sub

    'Remove a control from the groupbox
    Private Sub Stacker_ControlRemoved(ByVal sender As System.Object, _
                                       ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlRemoved
        RemoveHandler e.Control.SizeChanged, AddressOf Control_SizeChanged
        If SpacingList.ContainsKey(e.Control) Then
            ' Removing the spacer raises ControlRemoved for it. The spacer is not a key in
            ' SpacingList, so that nested call only detaches handlers.
            Me.Controls.Remove(SpacingList.Item(e.Control))
            SpacingList.Item(e.Control).Dispose()
            RemoveHandler e.Control.VisibleChanged, AddressOf Control_VisibleChanged
            SpacingList.Remove(e.Control)
        End If
    End Sub

    Private Sub Control_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim c As Control = SpacingList.Item(CType(sender, Control))
        With c
            .Visible = CType(sender, Control).Visible
        End With
    End Sub

    ''' <summary>
    ''' Grows the stacker across the stacking direction and never shrinks it. Example: with Top
    ''' stacking and GreatestWidth 100, a child at Left 0 widening to 120 sets Width to 120.
    ''' </summary>
    Private Sub Control_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _dockStyle = System.Windows.Forms.DockStyle.Left OrElse _dockStyle = System.Windows.Forms.DockStyle.Right Then
            If GreatestHeight < CType(sender, Control).Height Then
                GreatestHeight = CType(sender, Control).Bottom
                Me.Height = GreatestHeight
            End If
        End If

        If _dockStyle = System.Windows.Forms.DockStyle.Top OrElse _dockStyle = System.Windows.Forms.DockStyle.Bottom Then
            If GreatestWidth < CType(sender, Control).Width Then
                GreatestWidth = CType(sender, Control).Right
                Me.Width = GreatestWidth
            End If
        End If
    End Sub

    ' For AutoScroll support
    Private WithEvents _WidestVisibleControl As Control
    Private _AutoHeight As Integer = 0

    ''' <summary>
    ''' Visible Top and Bottom docked controls, spacers included, add their heights. Undocked
    ''' controls raise the total to their Bottom, and other docks add their minimum height. Two
    ''' visible 30-pixel Top children with 3-pixel spacers give 66.
    ''' </summary>
    Private Sub RefreshAutoSizeControls()
        Dim tallestControl As Control
        Dim tallestHeight As Integer = 0
        Dim widestControl As Control = Nothing
        Dim widestWidth As Integer = 0
        For Each c As Control In Me.Controls
            If c.Visible Then
                If c.Bottom > tallestHeight Then
                    tallestControl = c
                End If
                Select Case c.Dock
                    Case System.Windows.Forms.DockStyle.Top
                        tallestHeight += c.Height
                    Case System.Windows.Forms.DockStyle.Bottom
                        tallestHeight += c.Height
                    Case System.Windows.Forms.DockStyle.None
                        tallestHeight = Math.Max(tallestHeight, c.Bottom)
                    Case Else
                        tallestHeight += c.MinimumSize.Height
                End Select
                If c.MinimumSize.Width > widestWidth Then
                    widestControl = c
                    widestWidth = c.MinimumSize.Width
                End If
            End If
        Next
        _AutoHeight = tallestHeight

        ' If no visible control has a positive minimum width, a new Control is assigned, so
        ' MinimumSize.Width reads 0. Assigning the WithEvents field also moves the VisibleChanged
        ' hook to the newly assigned control.
        If widestControl IsNot Nothing Then
            _WidestVisibleControl = widestControl
        Else
            _WidestVisibleControl = New Control
        End If
    End Sub

    'sets the widest control's VisibleChanged handler
    Private Sub _WidestVisibleControl_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _WidestVisibleControl.VisibleChanged
        RefreshAutoScrollHeight()
    End Sub

    Private Sub Panel_ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ClientSizeChanged
        RefreshAutoScrollHeight()
    End Sub

    Private Sub RefreshAutoScrollHeight()
        RefreshAutoSizeControls()
        Me.AutoScrollMinSize = New System.Drawing.Size(_WidestVisibleControl.MinimumSize.Width, _AutoHeight)
    End Sub
End Class
