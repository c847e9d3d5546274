''' <summary>
''' One choice of the export wizard: the document and outline to export, and (as a wizard
''' choice) the steps that follow when it is chosen.
''' </summary>
Public Interface IExportOption
    Inherits Renvetro.Wizard.Chooser.IWizardChoice

    Property Document() As Renvetro.Document.IDocument
    Property Outline() As Renvetro.Data.IOutlineNodeCollection
End Interface
