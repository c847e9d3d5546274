''' <summary>
''' Gives each added child the container's DockStyle and ChildMargin when it has none, and stacks
''' children in the order they are added.
''' </summary>
Public Class ControlStackerView

    Public DockStyle As Integer = Dock.Top
    Public ChildMargin As Padding

    Sub ControlStackerView_ControlAdded(sender As Object, e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        With e.Control
            ' Docking lays out controls from back to front, so bringing the new child to the front
            ' makes it dock after the earlier ones, below them for Top.
            .BringToFront()
            If .Dock = Windows.Forms.DockStyle.None Then .Dock = DockStyle
            If .Margin = Nothing Then .Margin = ChildMargin
        End With
    End Sub

    Sub New()
        InitializeComponent()
        AutoSize = True
    End Sub

End Class
