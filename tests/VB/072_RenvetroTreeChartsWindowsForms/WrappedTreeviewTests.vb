Imports Renvetro.TreeCharts
Imports Renvetro.TreeCharts.Windows.Forms
Imports Xunit

Public Class WrappedTreeviewTests

    ' Before any collection is given, the tree view offers its default editing commands.
    <Fact>
    Public Sub CommandsAreTheDefaultsUntilSet()
        Using view As New WrappedTreeview
            view.Model = New TreeChartModel
            Assert.True(view.Commands.Contains("rename"))
            Assert.Same(view.Commands, view.Commands)
        End Using
    End Sub

End Class
