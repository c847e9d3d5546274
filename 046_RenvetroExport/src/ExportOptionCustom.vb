''' <summary>
''' A bare export option whose Key is fixed to "Custom", while its description, name, document,
''' wizard steps and outline are plain auto-properties that outside code fills in. ToString returns
''' Name, so a list shows that name.
''' </summary>
Public Class ExportOptionCustom
    Implements IExportOption

    Public Property Key() As String = "Custom" Implements Collections.ISimpleItem.Key
    Public Property Description() As String Implements IExportOption.Description
    Public Property Name() As String Implements Collections.ISimpleItem.Name

    Public Property Document() As Renvetro.Document.IDocument Implements IExportOption.Document

    Public Property WizardSteps() As Wizard.IWizardSteps Implements IExportOption.WizardSteps

    Public Overrides Function ToString() As String
        Return Name
    End Function

    Public Property Outline() As Renvetro.Data.IOutlineNodeCollection Implements Renvetro.Export.IExportOption.Outline

End Class
