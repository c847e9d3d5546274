Namespace Renvetro.Core.Import

    ''' <summary>
    ''' Imports into TargetDocument. Go runs the option named by Key, or lets the user choose when
    ''' Key is empty, and returns the key of the item imported.
    ''' </summary>
    Public Interface IImporter
        Function Go(ByVal Parent As Object, ByVal Key As String, ByVal StartupInfo As Object) As String
        Property TargetDocument() As Renvetro.Document.IDocument
    End Interface

    ''' <summary>
    ''' One choice of the import wizard, with the steps it runs.
    ''' </summary>
    Public Interface IImportOption
        Inherits Renvetro.Wizard.Chooser.IWizardChoice

        Property Document() As Renvetro.Document.IDocument
        Property StartupInfo() As Object
        Property ImportedItemId() As String
    End Interface

End Namespace
