''' <summary>
''' Arranges child controls in a single horizontal row, sharing the spare width evenly as gaps and
''' aligning each control vertically. On every Layout event, Reposition asks getSpacing for the gap
''' size, then walks the controls in collection order and places each one a gap after the previous
''' one. PadEnds and SplitDifferenceAtEnds set how many gaps the spare width is split into and where
''' the first control starts.
''' </summary>
Public Class StretchFlowPanel
    Inherits Panel

#Region "Fields"

    Private _padEnds As Boolean = True
    Private _splitDifferenceAtEnds As Boolean = True
    Private _verticalAlignment As VisualStyles.VerticalAlignment = VisualStyles.VerticalAlignment.Center

#End Region

#Region "Properties"
    ''' <summary>
    ''' The setters of all three properties only store the value and do not lay the panel out again,
    ''' so a change shows on the next Layout event.
    ''' </summary>
    Public Property VerticalAlignment() As VisualStyles.VerticalAlignment
        Get
            Return _verticalAlignment
        End Get

        Set(ByVal value As VisualStyles.VerticalAlignment)
            _verticalAlignment = value
        End Set
    End Property

    Public Property PadEnds() As Boolean
        Get
            Return _padEnds
        End Get
        Set(ByVal value As Boolean)
            _padEnds = value
        End Set
    End Property

    Public Property SplitDifferenceAtEnds() As Boolean
        Get
            Return _splitDifferenceAtEnds
        End Get
        Set(ByVal value As Boolean)
            _splitDifferenceAtEnds = value
        End Set
    End Property

#End Region

#Region "Class methods"
    ''' <summary>
    ''' Subtracts the summed control sizes from AvailableSize and divides the remainder by the gap
    ''' count. For example, width 300 with three 60-wide controls leaves 120, which becomes 3 gaps
    ''' of 40 when both flags are set. Convert.ToInt32 rounds halves to the even number.
    ''' </summary>
    Private Overloads Function getSpacing(ByVal Controls As Control.ControlCollection, ByVal AvailableSize As Size) As Size
        Dim initialSpace As New Size()

        ' subtract the width of all the controls from the available 
        ' width to get the initial width of spaces
        For Each c As Control In Controls
            initialSpace = Size.Add(initialSpace, c.Size)
        Next

        initialSpace = Size.Subtract(AvailableSize, initialSpace)

        Dim numSpaces As Integer
        'set the number of spaces we are using to space the controls
        If Not PadEnds AndAlso Controls.Count > 1 Then
            numSpaces = Controls.Count - 1
        ElseIf SplitDifferenceAtEnds Then
            numSpaces = Controls.Count
        Else
            numSpaces = Controls.Count + 1
        End If

        'return the adjusted spaces
        Return New Size(Convert.ToInt32(initialSpace.Width / numSpaces), Convert.ToInt32(initialSpace.Height / numSpaces))
    End Function

    Private Sub Reposition()
        If Controls.Count > 0 Then
            Dim space As Size = getSpacing(Controls, ClientRectangle.Size)

            Dim left As Integer = 0
            Dim isFirstPass As Boolean = True

            'position the controls
            For Each c As Control In Controls
                ' The first control stays at 0 only when PadEnds is off and there are several
                ' controls. When splitting, it starts at half a gap, giving lefts of 20, 120 and
                ' 220 in the example above.
                If Not isFirstPass OrElse PadEnds OrElse Controls.Count = 1 Then
                    If isFirstPass AndAlso SplitDifferenceAtEnds Then
                        left = Convert.ToInt32(space.Width / 2)
                    Else
                        left += space.Width
                    End If
                End If
                c.Left = left
                left += c.Width

                isFirstPass = False
                Select Case VerticalAlignment
                    Case VisualStyles.VerticalAlignment.Center
                        c.Top = Convert.ToInt32((ClientRectangle.Size.Height - c.Height) / 2)
                    Case VisualStyles.VerticalAlignment.Top
                        c.Top = 0
                    Case VisualStyles.VerticalAlignment.Bottom
                        c.Top = ClientRectangle.Size.Height - c.Height
                End Select
            Next
        End If
    End Sub

#End Region

#Region "Form events"
    Private Sub StretchFlowPanel_Layout(ByVal sender As Object, ByVal e As LayoutEventArgs) Handles Me.Layout
        Reposition()
    End Sub
#End Region
End Class
