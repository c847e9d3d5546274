' Builds the command set for a chart view. It takes the base set and creates one chart options
' command bound to the document's content model and a setting group. That command is exposed
' twice: wrapped as "chartOptions" inside the properties command, and directly under its own
' "settings" name.
Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Data.Command
Imports Renvetro.Document
Imports Renvetro.Core
Imports Renvetro.Core.Windows
Imports Renvetro.Views
Imports Renvetro.Views.Common
Imports Renvetro.Core.Windows.Desktop
Imports Renvetro.Data.Fenbetix.Windows.Forms
Imports Renvetro.Tables

	
Public Class ChartCommands
	Inherits FenbetixCommands
	''' <summary>
	''' Key into the document's setting groups. It must be set before CreateCommands runs.
	''' </summary>
	Public SettingsId As String
	
	Public Overrides Function CreateCommands(
			ByVal Commands As CommandCollection,
			Document As Renvetro.Document.IDocument) As CommandCollection

		Dim MyCommands As CommandCollection
		MyCommands = MyBase.CreateCommands(Commands, Document)
		
        Dim ChartOptionsCommand As ChartOptionsCommand = _
            New ChartOptionsCommand("settings", _
                                   Document.ContentModel, _
                                   Document.ContentModel.Data.SettingGroups(SettingsId))
		
		With CType(MyCommands("properties"), PropertiesCommand)
			.InternalCommands.Add(new DecoratorCommand(
			    ChartOptionsCommand, "chartOptions"))
		End With
		
		MyCommands.Add(ChartOptionsCommand)
		
		Return MyCommands
	End Function
    
End Class
	
