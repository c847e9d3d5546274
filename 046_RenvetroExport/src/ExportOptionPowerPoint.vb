' Exports selected outline items of a plan document to a .ppt file through a three-step wizard:
' item selection, file choice, then finish options. When the finish step raises Advancing, the
' handler first checks that an existing target file can be opened for writing, and cancels the
' advance if it cannot. It then calls CreatePowerPointFile, which builds a publish document from
' the chosen items and hands it to a provider from the publish factory. Document and Outline must
' be set before WizardSteps is read, and setting either one discards the cached wizard.
Imports System.ComponentModel
Imports Renvetro.Data
Imports Renvetro.Document
Imports Renvetro.Document.Fenbetix

Public Class ExportOptionPowerPoint
    Implements IExportOption

#Region " Fields and Properties "

    Private WithEvents SelectFileStep As SelectFile
    Private WithEvents FinishExport As FinishExport

    ''' <summary>
    ''' Supplies AllItems and SelectedItems, which decide whether the whole outline or only a subset
    ''' is published.
    ''' </summary>
    Private WithEvents DocSelection As DocumentSelection
    Private _Key As String = "PowerPoint"
    Private _Description As String = "Create a Microsoft PowerPoint presentation that can be opened in Microsoft PowerPoint. Use the Reports feature (click Reports in the toolbar) to export our recommended presentation."
    Private _Name As String = "Microsoft PowerPoint"
    Private _WizardSteps As Wizard.SimpleWizardSteps
    Private _Document As IPlanDocument
    Private _Outline As IOutlineNodeCollection

    Public Property Key() As String Implements export.IExportOption.Key
        Get
            Return _Key
        End Get
        Set(ByVal value As String)
            _Key = value
        End Set
    End Property

    Public Property Description() As String Implements export.IExportOption.Description
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Public Property Name() As String Implements export.IExportOption.Name
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property WizardSteps() As Wizard.IWizardSteps Implements export.IExportOption.WizardSteps
        Get
            ' Created on first read and kept until Document or Outline is reassigned.
            If _WizardSteps Is Nothing Then
                _WizardSteps = GetWizard()
            End If
            Return _WizardSteps
        End Get
        Set(ByVal value As Wizard.IWizardSteps)
            ' Assignment always throws; the steps come only from GetWizard.
            Throw New ApplicationException()
        End Set
    End Property

#End Region

#Region " Get the Wizard "
    Private Function GetWizard() As Wizard.SimpleWizardSteps
        Dim Wizard As New Renvetro.Wizard.SimpleWizardSteps

        DocSelection = New DocumentSelection()
        DocSelection.Init(_Document, _Outline)
        Wizard.Add(DocSelection)

        SelectFileStep = New SelectFile
        ' The suggested name is the document title plus .ppt, for example Budget.ppt, or My
        ' Document.ppt when the title value is Nothing.
        SelectFileStep.DefaultFilename = GetDocumentTitle(_Document) & ".ppt"
        SelectFileStep.SaveFileDialog.DefaultExt = ".ppt"
        SelectFileStep.SaveFileDialog.Filter = "Microsoft PowerPoint (*.ppt)|*.ppt"
        Wizard.Add(SelectFileStep)

        FinishExport = New FinishExport
        Wizard.Add(FinishExport)
        Return Wizard
    End Function
#End Region

    Public Function GetDocumentTitle(ByVal Document As Renvetro.Document.IDocument) As String
        ' Reads the Title entry of the PlanSettings group. The cast fails if that entry is not a
        ' NameValueItem.
        Dim DocTitle As String = CType(Document.ContentModel.Data.SettingGroups("PlanSettings")("Title"), NameValueItem).Value
        If DocTitle Is Nothing Then Return "My Document"
        Return DocTitle

    End Function

    Public Overrides Function ToString() As String
        Return _Name
    End Function

    Public Property Document() As Renvetro.Document.IDocument Implements export.IExportOption.Document
        Get
            Return _Document
        End Get
        Set(ByVal value As Renvetro.Document.IDocument)
            _Document = CType(value, IPlanDocument)
            ' Forces GetWizard to run again so the default file name and selection step reflect
            ' the new document.
            _WizardSteps = Nothing
        End Set
    End Property

    Private Sub FinishExport_Advancing(ByVal sender As Object, ByVal CancelEventArgs As System.ComponentModel.CancelEventArgs) Handles FinishExport.Advancing
        ' Only existing files are probed; a new path goes straight to export.
        If My.Computer.FileSystem.FileExists(SelectFileStep.SelectedFile) Then
            Try
                'Try to open the file with write access. If this fails, it is open in another program likely.
                Dim TestStream As New IO.FileStream(SelectFileStep.SelectedFile, IO.FileMode.Open, IO.FileAccess.Write)
                TestStream.Close()
                TestStream = Nothing
            Catch ex As Exception
                MessageBox.Show("Cannot export to the file: '" & SelectFileStep.SelectedFile & "'. Check that you have permissions to the path and that the file is not currently in use.", "Cannot write to file", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Cancelling the advance keeps the export from running against a file that cannot
                ' be written, and Exit Sub skips the publish call.
                CancelEventArgs.Cancel = True
                Exit Sub
            End Try
        End If
        ' Nothing from IIf stands for all items and makes CreatePowerPointFile use the full
        ' outline.
        CreatePowerPointFile(SelectFileStep.SelectedFile, FinishExport.ViewAfterExport, CType(IIf(DocSelection.AllItems, Nothing, DocSelection.SelectedItems), IOutlineNodeCollection))
    End Sub

    Private Sub CreatePowerPointFile(ByVal Filename As String, ByVal View As Boolean, ByVal SelectedItems As IOutlineNodeCollection)
        Dim PublishDoc As Renvetro.Publish.PublishDocument
        If SelectedItems Is Nothing Then
            PublishDoc = Renvetro.PrintPlan.Helper.GetPublishDocument(_Document, _Outline)
        Else
            PublishDoc = Renvetro.PrintPlan.Helper.GetPublishDocument(_Document, SelectedItems)
        End If
        Dim Factory As New Renvetro.Core.Publish.PublishProviderFactory
        Dim Provider As Renvetro.Publish.IPublishProvider = Factory.CreatePPTExportProvider
        ' The provider receives the publish document first and the target file name second.
        Dim Params() As Object = New Object() {PublishDoc, Filename}
        'Publish the presentation
        Provider.Go(Params)
        If View Then
            Try
                ' Opens the file with its registered application. A failure here is reported but
                ' does not undo the completed export.
                Process.Start(Filename)
            Catch ex As Exception
                MessageBox.Show("The export successfully completed but the file could not be opened automatically. Please open the resulting file manually in the appropriate application." & Environment.NewLine & Environment.NewLine & "Details: " & ex.Message, "Error viewing file")
            End Try
        End If
    End Sub

    Public Property Outline() As IOutlineNodeCollection Implements export.IExportOption.Outline
        Get
            Return _Outline
        End Get
        Set(ByVal value As IOutlineNodeCollection)
            _Outline = value
            _WizardSteps = Nothing
        End Set
    End Property

End Class
