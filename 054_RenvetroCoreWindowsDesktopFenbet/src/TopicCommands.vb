Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Data.Command
Imports Renvetro.Document
Imports Renvetro.Core
Imports Renvetro.Core.Windows
Imports Renvetro.Views
Imports Renvetro.Views.Common
Imports Renvetro.Data.Fenbetix.Windows.Forms
Imports Renvetro.Tables

	
''' <summary>
''' Adds one command, a TopicOptionsCommand keyed "settings", to the inherited command set, built
''' from the document's content model and the setting group that SettingsId names.
''' </summary>
Public Class TopicCommands
	Inherits FenbetixCommands
	
	''' <summary>
	''' Read on each CreateCommands call, so it must be set first.
	''' </summary>
	Public SettingsId As String
	
	Public Overrides Function CreateCommands(
			ByVal Commands As CommandCollection,
			Document As Renvetro.Document.IDocument) As CommandCollection
		
		Dim MyCommands As CommandCollection
		' The topic command is added to whichever collection the base call returns.
		MyCommands = MyBase.CreateCommands(Commands, Document)
		' SettingsId must name an existing setting group before this runs. Nothing is nested in
		' properties.
		MyCommands.Add(new TopicOptionsCommand(
		"settings", Document.ContentModel,
		Document.ContentModel.Data.SettingGroups(SettingsId)
		))
		Return MyCommands
	End Function
	
End Class
	
