Imports Renvetro.Wizard

''' <summary>
''' Online activation runs when the user advances past this step.
''' </summary>
Public Class Internet
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Title = "Internet Activation"
    End Sub

End Class
