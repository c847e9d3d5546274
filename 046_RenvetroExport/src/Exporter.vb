' Holds the available export options and runs the export wizard over them. Export gives each
' option the document and the outline, falling back to the document's current outline when none is
' passed. It then offers the options in a list chooser as the wizard's first step and shows the
' wizard over Parent. The help button and help requests on the wizard window both open the
' "Export_wizard" help topic.
Imports Renvetro.Outline

Public Class Exporter
    Inherits List(Of IExportOption)
    Implements Renvetro.Core.Export.IExporter

    ''' <summary>
    ''' Must be set before the user asks for help, otherwise ShowHelp fails on a null reference.
    ''' </summary>
    Public HelpSystem As Renvetro.Core.HelpSystem.IHelpSystem

    Private WithEvents WizardWindow As Wizard.WizardForm

    Private Sub WizardWindow_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WizardWindow.HelpButtonClicked
        ShowHelp()
    End Sub

    Private Sub WizardWindow_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles WizardWindow.HelpRequested
        ShowHelp()
    End Sub

    Private Sub ShowHelp()
        HelpSystem.ShowTopic("Export_wizard", Me)
    End Sub

    Public Sub Export(ByVal Document As Renvetro.Document.IDocument, ByVal Parent As Object, Optional ByVal Outline As Renvetro.Data.IOutlineNodeCollection = Nothing) Implements Renvetro.Core.Export.IExporter.Export
        WizardWindow = New Wizard.WizardForm
        WizardWindow.ShowProgress = False

        Dim ExportOptionDataItems As New List(Of Renvetro.Collections.ISimpleItem)

        For Each itm In Me
            ' Setting these on an option such as ExportOptionAcrobat also clears its cached wizard
            ' steps, so each call starts from fresh steps.
            itm.Document = Document
            If Not Outline Is Nothing Then
                itm.Outline = Outline
            Else
                itm.Outline = Document.CurrentOutline
            End If

            ' The options are added in list order, and that is the order the chooser shows them.
            ExportOptionDataItems.Add(itm)
        Next

        Dim chooser As New Views.Common.ListboxChooser
        chooser.Title = "Select an export option below and click Next"
        chooser.Choices = ExportOptionDataItems
        Dim chooserStep As New Wizard.Chooser.ChooserStep
        chooserStep.Title = "Export Options"
        chooserStep.View = chooser
        Dim wizardChooser As New Wizard.Chooser.WizardChooser
        wizardChooser.ChooserStep = chooserStep
        WizardWindow.Text = "Export"

        WizardWindow.ShowWizard(wizardChooser, Parent)
        ' Clearing the WithEvents field after ShowWizard returns unhooks the help handlers from
        ' this window.
        WizardWindow = Nothing
    End Sub

End Class
