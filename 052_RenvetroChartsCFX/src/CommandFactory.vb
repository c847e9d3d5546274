' Turns each requested command ID into a new ChartCommand tied to the editor passed to the
' constructor.
Imports Renvetro.Views
Imports Renvetro.Charts.CFX.Windows.Forms

<CLSCompliant(False)> _
Public Class CommandFactory
    Inherits Charts.CommandFactory
    Private _chart As ChartEditor
    Public Sub New(ByVal chart As ChartEditor)
        Me._chart = chart
    End Sub
    ''' <summary>
    ''' No caching or ID check here: every call returns a fresh command.
    ''' </summary>
    Public Overrides Function CreateCommand(ByVal commandID As String) As ICommand
        Return New ChartCommand(commandID, Me._chart)
    End Function
End Class
