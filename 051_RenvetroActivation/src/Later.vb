''' <summary>
''' Tells the user how many runs are left before activation is required. Advancing past it uses
''' one run.
''' </summary>
Public Class Later

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Title = "Activate Later"
    End Sub

End Class
