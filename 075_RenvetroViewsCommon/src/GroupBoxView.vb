''' <summary>
''' A GroupBox that docks every added child to fill it, which suits a single content control; Text
''' passes straight through to the base caption.
''' </summary>
Public Class GroupBoxView
    Inherits System.Windows.Forms.GroupBox
    Public Overloads Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            MyBase.Text = value
        End Set
    End Property


    Private Sub GroupBoxView_ControlAdded(sender As Object, e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        e.Control.Dock = DockStyle.Fill
    End Sub

End Class
