' Creates TreeviewCommand instances that all share the model and the wrapped tree view given to
' the constructor.
Imports Renvetro.Views

Public Class TreeviewCommandFactory
    Implements ICommandFactory

    Private _model As TreeChartModel
    Private _treeview As Renvetro.TreeCharts.Windows.Forms.WrappedTreeview

    Public Sub New(ByVal model As TreeChartModel, ByVal treeview As Renvetro.TreeCharts.Windows.Forms.WrappedTreeview)
        _model = model
        _treeview = treeview
    End Sub

    ''' <summary>
    ''' The default set is rename, insertName, delete, promote, demote, moveDown and moveUp, the
    ''' same order as the context menu, and each ID gets its own command object.
    ''' </summary>
    Public Function CreateDefaultCollection() As Renvetro.Views.CommandCollection Implements Renvetro.Views.ICommandFactory.CreateDefaultCollection
        Dim coll As New CommandCollection
        coll.Add(CreateCommand("rename"))
        coll.Add(CreateCommand("insertName"))
        coll.Add(CreateCommand("delete"))
        coll.Add(CreateCommand("promote")) 'levelup
        coll.Add(CreateCommand("demote")) 'leveldown
        coll.Add(CreateCommand("moveDown"))
        coll.Add(CreateCommand("moveUp"))
        Return coll
    End Function

    ''' <summary>
    ''' Any ID is accepted. An ID that TreeviewCommand does not know yields a command that is
    ''' enabled and does nothing.
    ''' </summary>
    Public Function CreateCommand(ByVal commandID As String) As Renvetro.Views.ICommand Implements Renvetro.Views.ICommandFactory.CreateCommand
        Return New TreeviewCommand(commandID, _model, _treeview)
    End Function
End Class
