''' <summary>
''' The dialog that asks for a new entry's name and title: the rename dialog under its own caption.
''' </summary>
Public Class InsertName
    Inherits Rename

    Public Sub New()
        MyBase.New()
        Me.Name = "InsertName"
        Me.Text = "Insert Name"
    End Sub

End Class
