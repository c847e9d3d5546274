''' <summary>
''' Wraps a numeric spinner with two labels: Text reads and writes Label2, while Value and Increment
''' pass straight through to NumericUpDown1. On every spinner change, Label1 shows the value as a
''' percentage and PropertyChanged is raised for "Value", so bound code sees each edit.
''' </summary>
Public Class NumBox
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Property Text() As String
        Get
            Text = Me.Label2.Text
        End Get
        Set(ByVal value As String)
            Me.Label2.Text = value
        End Set
    End Property


    Public Property Value As Decimal
        Get
            Value = NumericUpDown1.Value
        End Get
        Set(value As decimal)
            NumericUpDown1.Value = value
        End Set
    End Property

    Public Property Increment As Decimal
        Get
            Increment = NumericUpDown1.Increment
        End Get
        Set(value As decimal)
            NumericUpDown1.Increment = value
        End Set
    End Property

 

    Private Sub NumericUpDown1_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        ' Multiplies by 100 and rounds with Convert.ToInt32, which rounds halves to even: 0.25
        ' shows "(25%)", and 0.125 gives 12.5, shown as "(12%)".
        Me.Label1.Text = "(" & Convert.ToInt32(NumericUpDown1.Value * 100).ToString & "%)"
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Value"))
    End Sub


End Class
