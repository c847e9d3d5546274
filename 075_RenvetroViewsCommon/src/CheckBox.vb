Imports System.ComponentModel

''' <summary>
''' Displays HTML and a checkbox to the left of it.
''' </summary>
''' <remarks>Pay careful attention to the "Checked" event.  It would be very easy to fall into an infinite loop with it.
''' Consider a "CheckedChanged" event which changes "Checked" by settings "Checked" = any value and then having that value
''' fire the "CheckedChanged" event would cause an infinite loop.</remarks>
<DefaultProperty("Html")> Public Class CheckBox
    Implements INotifyPropertyChanged

    Public Property Html() As String
        Get
            Return Html1.Html
        End Get
        Set(ByVal value As String)
            Html1.Html = Value
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Return CheckBox1.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBox1.Checked = Value
        End Set
    End Property

    ''' <summary>
    ''' Sizes the control to whichever child is taller so neither is clipped. For example, wrapped
    ''' HTML 40 high beside a checkbox 17 high gives a height of 40.
    ''' </summary>
    Private Sub Html1_HeightChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Html1.HeightChanged
        If Html1.Height > CheckBox1.Height Then
            Height = Html1.Height
        Else
            Height = CheckBox1.Height
        End If
    End Sub

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' This fires for user clicks and for the Checked setter alike, so setting Checked in code also
    ''' raises PropertyChanged.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Checked"))
    End Sub

    ''' <summary>
    ''' Pins the HTML to the top and stretches it to the right edge. A width of 239 with Left 21
    ''' leaves 218.
    ''' </summary>
    Private Sub CheckBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Html1.Top = 0
        Html1.Height = Height
        Html1.Width = Width - Html1.Left
    End Sub

    ''' <summary>
    ''' The font is pushed to both children so the checkbox and text scale together.
    ''' </summary>
    Public Overrides Property Font() As System.Drawing.Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            MyBase.Font = value
            CheckBox1.Font = value
            Html1.Font = value
        End Set
    End Property
End Class
