' Creates the base command set that the chart, org chart and table factories extend: a fresh
' collection holding one command named "properties" that wraps the host's "printOptions" command.
' Subclasses call this first and then look up "properties" by that name and cast it, so both the
' name and the type must stay.
Imports Renvetro.Data
Imports Renvetro.Tables
Imports Renvetro.Core
Imports Renvetro.Core.Windows
Imports Renvetro.Document
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Data.Command
Imports Renvetro.Views
Imports Renvetro.Data.Fenbetix.Windows.Forms


	
Public Class FenbetixCommands
	Implements ICommandFactory
		
	Public Overridable Function CreateCommands(
			ByVal Commands As CommandCollection, 
			Document As Renvetro.Document.IDocument) As CommandCollection Implements ICommandFactory.CreateCommands
            	
		Dim MyCommands As CommandCollection		
		MyCommands = New CommandCollection()
	
		Dim propertiesCommand As Renvetro.Data.Fenbetix.Windows.Forms.PropertiesCommand 
		propertiesCommand = New PropertiesCommand("properties")  

        propertiesCommand.InternalCommands.Add (Commands("printOptions"))        
        MyCommands.Add(propertiesCommand)
			
		Return MyCommands
			
	End Function
	
End Class
	
