' Builds the command set for a table view: the base set plus a table options command named
' "settings", and a sections command placed inside the properties command. The options command
' gets its spreadsheet model from SpreadsheetModel, which may be set before or after
' CreateCommands.
Imports Renvetro.Data
Imports Renvetro.Data.Command
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Document
Imports Renvetro.Data.Fenbetix.Windows.Forms
Imports Renvetro.Views
Imports Renvetro.Tables


	
Public Class TableCommands
	Inherits FenbetixCommands

	Public SettingsId As String
	
	Private TableOptionsCommand As TableOptionsCommand
	Private _SpreadsheetModel As ISpreadsheetModel
	''' <summary>
	''' Set after CreateCommands, the model is pushed into the options command created there; set
	''' earlier, the stored value goes to that command's constructor. Each CreateCommands call
	''' replaces the held command, so only the latest one is updated.
	''' </summary>
	Public Property SpreadsheetModel As ISpreadsheetModel
		Set (value As ISpreadsheetModel)
			_SpreadsheetModel = value
			If Not TableOptionsCommand Is Nothing Then
				TableOptionsCommand.SpreadsheetModel = _SpreadsheetModel
			End If
		End Set
		Get
			SpreadsheetModel = _SpreadsheetModel
		End Get
	End Property
	
	Public Overrides Function CreateCommands(
			ByVal Commands As CommandCollection,
			Document As Renvetro.Document.IDocument) As CommandCollection

		Dim MyCommands As CommandCollection
		MyCommands = MyBase.CreateCommands(Commands, Document)
				
		TableOptionsCommand = New TableOptionsCommand(
			"settings", _SpreadsheetModel, 
			Document.ContentModel.Data.SettingGroups(SettingsId))
				
		With CType(MyCommands("properties"), PropertiesCommand)
			.InternalCommands.Add(New Renvetro.Data.Sections.Windows.Forms.SectionsCommand(Document.ContentModel))
		End With

		MyCommands.Add(TableOptionsCommand)
		
		Return MyCommands
	End Function

End Class
	
