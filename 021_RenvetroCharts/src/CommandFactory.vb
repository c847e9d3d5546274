Imports Renvetro.Views
Imports Renvetro.Charts.Definitions

''' <summary>
''' Subclasses map a command ID string to a command.
''' </summary>
Public MustInherit Class CommandFactory
	Implements ICommandFactory

	Public MustOverride Function CreateCommand(ByVal commandID As String) As Views.ICommand Implements Views.ICommandFactory.CreateCommand

	''' <summary>
	''' CreateCommand must handle all six IDs used here, including customProperties, which has
	''' no toolbar button.
	''' </summary>
	Public Function CreateDefaultCollection() As Views.CommandCollection Implements Views.ICommandFactory.CreateDefaultCollection
		Dim commands As New CommandCollection
		commands.Add(CreateCommand("defaultFormat"))
		commands.Add(CreateCommand("customFormat"))
		commands.Add(CreateCommand("customProperties"))
		commands.Add(CreateCommand("resetProperties"))
		commands.Add(CreateCommand("dataGrid"))
		commands.Add(CreateCommand("legend"))
		Return commands
	End Function
End Class
