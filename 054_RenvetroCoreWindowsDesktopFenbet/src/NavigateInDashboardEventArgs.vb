' Event data holding one dashboard component id string, set through the constructor.
Imports Renvetro.Core.Windows.Navigation
Public Class NavigateInDashboardEventArgs
    Inherits EventArgs


    Public DashboardComponentId As String


    Public Sub New(ByVal DashboardComponentId As String)
        MyBase.New()
        Me.DashboardComponentId = DashboardComponentId
    End Sub


End Class
