' Extends the base command set for an org chart view by adding a tree chart options command named
' "settings". That command is bound to the document's content model and to the setting group keyed
' by SettingsId, which must be set before CreateCommands is called. Nothing is added inside the
' properties command.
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

	
Public Class OrgChartCommands
	Inherits FenbetixCommands
	
	Public SettingsId As String
	
	Public Overrides Function CreateCommands(
			ByVal Commands As CommandCollection,
			Document As Renvetro.Document.IDocument) As CommandCollection		
			
		Dim MyCommands As CommandCollection	
		MyCommands = MyBase.CreateCommands(Commands, Document)	
        
        MyCommands.Add(new TreechartOptionsCommand( "settings", Document.ContentModel,
		    Document.ContentModel.Data.SettingGroups(SettingsId)))
		Return MyCommands
	End Function	

	
End Class
	
