''' <summary>
''' Dictionary of dashboard components, keyed by string.
''' </summary>
Public Class DashboardComponents
    Inherits Dictionary(Of String, Renvetro.Core.Windows.Desktop.Fenbetix.IDashboardComponent)

End Class
