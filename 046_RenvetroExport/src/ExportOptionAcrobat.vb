' Supplies the Adobe Acrobat PDF option for the export wizard. WizardSteps builds its three steps
' on first read and caches them: document selection, file selection and finish. When the finish
' step advances, the handler checks that an existing target file can be opened for writing. It
' then publishes the whole outline, or only the checked nodes, through a PDF provider and can open
' the result. Setting Document or Outline discards the cached steps, so the next read rebuilds
' them with the new values.
#Region " Imports "

Imports System.IO
Imports System.Windows.Forms

Imports Renvetro.Wizard
Imports Renvetro.Document
Imports Renvetro.Document.Fenbetix
Imports Renvetro.Data
Imports Renvetro.Views.Common
Imports Renvetro.TreeCharts
Imports Renvetro.Charts
Imports Renvetro.Collections
Imports Renvetro.Tables
Imports Renvetro.Core.Publish
Imports Renvetro.Core.Export
Imports Renvetro.Treecharts.Editor
Imports Renvetro.PrintPlan

#End Region

Public Class ExportOptionAcrobat
    Implements IExportOption

#Region " Global Variables and Properties "

    Public Property Key() As String = "Acrobat" Implements ISimpleItem.Key
    Public Property Description() As String = "Create an Adobe Acrobat portable document format (PDF) file that can be opened in Adobe Acrobat Reader." Implements IExportOption.Description
    Public Property Name() As String = "Adobe Acrobat PDF Document" Implements ISimpleItem.Name

    ''' <summary>
    ''' These fields are filled by GetWizard; WithEvents lets FinishExport_Advancing handle the
    ''' finish step's Advancing event.
    ''' </summary>
    Private WithEvents SelectFileStep As SelectFile
    Private WithEvents FinishExport As FinishExport
    Private WithEvents DocSelection As DocumentSelection

#End Region

#Region " Methods "

    Private _WizardSteps As SimpleWizardSteps
    Public Property WizardSteps() As IWizardSteps Implements IExportOption.WizardSteps
        Get
            ' The cache is cleared by the Document and Outline setters.
            If _WizardSteps Is Nothing Then
                _WizardSteps = GetWizard()
            End If
            Return _WizardSteps
        End Get
        Set(ByVal value As IWizardSteps)
            ' Assignment always throws; the steps can only come from GetWizard.
            Throw New ApplicationException()
        End Set
    End Property


    Private Function GetWizard() As SimpleWizardSteps
        Dim wizard As New SimpleWizardSteps

        DocSelection = New DocumentSelection
        ' Init reads _Document straight away, so Document must be set before WizardSteps is first
        ' read; with _Document still Nothing, the call fails with a null reference.
        DocSelection.Init(_Document, _Outline)
        wizard.Add(DocSelection)

        SelectFileStep = New SelectFile
        ' For example, a plan titled "Budget" gives the default name "Budget.pdf".
        SelectFileStep.DefaultFilename = GetDocumentTitle(_Document) & ".pdf"
        SelectFileStep.SaveFileDialog.DefaultExt = ".pdf"
        SelectFileStep.SaveFileDialog.Filter = "Adobe Acrobat Format (*.pdf)|*.pdf"
        wizard.Add(SelectFileStep)

        FinishExport = New FinishExport
        wizard.Add(FinishExport)

        Return wizard
    End Function


    Public Function GetDocumentTitle(ByVal Document As Renvetro.Document.IDocument) As String
        ' Reads the Title value of the "PlanSettings" setting group and casts it to a string; if
        ' that value is Nothing, "My Document" is used.
        Dim defaultFilename As String = CType(CType(Document.ContentModel.Data.SettingGroups.Item("PlanSettings").Item("Title"), Renvetro.Data.NameValueItem).Value, String)
        If defaultFilename Is Nothing Then defaultFilename = "My Document"
        Return defaultFilename
    End Function

    Public Overrides Function ToString() As String
        Return _Name
    End Function

    Private _Document As IPlanDocument
    Public Property Document() As Renvetro.Document.IDocument Implements IExportOption.Document
        Get
            Return _Document
        End Get
        Set(ByVal value As Renvetro.Document.IDocument)
            _Document = value
            _WizardSteps = Nothing
        End Set
    End Property


    Private Sub FinishExport_Advancing(ByVal sender As Object, ByVal CancelEventArgs As System.ComponentModel.CancelEventArgs) Handles FinishExport.Advancing
        ' Only files that already exist are probed. Opening one with FileMode.Open and
        ' FileAccess.Write throws if the file is locked or access is denied, and setting Cancel
        ' keeps the wizard on the finish step.
        If My.Computer.FileSystem.FileExists(SelectFileStep.SelectedFile) Then
            Try
                Dim f As New FileStream(SelectFileStep.SelectedFile, FileMode.Open, FileAccess.Write)
                f.Close()
                f = Nothing
            Catch ex As Exception
                MessageBox.Show("Cannot export to the file: '" & SelectFileStep.SelectedFile & "'. Check that you have permissions to the path and that the file is not currently in use.", "Cannot write to file", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CancelEventArgs.Cancel = True
                Exit Sub
            End Try
        End If
        ' When AllItems is true, Nothing is passed so the whole outline is published. IIf
        ' evaluates both arguments, so SelectedItems is built in either case.
        CreateAcrobatFile(SelectFileStep.SelectedFile, FinishExport.ViewAfterExport, IIf(DocSelection.AllItems, Nothing, DocSelection.SelectedItems))
    End Sub

    Private Sub CreateAcrobatFile(ByVal Filename As String, ByVal View As Boolean, ByVal SelectedItems As IOutlineNodeCollection)

        Dim pubdoc As Renvetro.Publish.PublishDocument
        ' Nothing means "everything": the outline given to this option is published instead of a
        ' subset.
        If SelectedItems Is Nothing Then
            pubdoc = Renvetro.PrintPlan.Helper.GetPublishDocument(_Document, _Outline)
        Else
            pubdoc = Renvetro.PrintPlan.Helper.GetPublishDocument(_Document, SelectedItems)
        End If

        Dim fty As New PublishProviderFactory
        Dim pva As Renvetro.Publish.IPublishProvider = fty.CreatePdfExportProvider()
        ' The provider takes its arguments as an object array in this order: the publish document,
        ' then the target file name.
        Dim args() As Object = New Object() {pubdoc, Filename}
        pva.Go(args)

        If View Then
            Try
                ' This opens the PDF with the application registered for it; a failure here only
                ' shows a message, and the exported file is kept.
                Process.Start(Filename)
            Catch ex As Exception
                MessageBox.Show("The export successfully completed but the file could not be opened automatically. Please open the resulting file manually in the appropriate application." & Environment.NewLine & Environment.NewLine & "Details: " & ex.Message, "Error viewing file")
            End Try
        End If
    End Sub

#End Region

    ' The following are used as data properties for the list
    Private _Outline As IOutlineNodeCollection
    ''' <summary>
    ''' Like Document, setting the outline drops the cached wizard steps so the next read rebuilds
    ''' them.
    ''' </summary>
    Public Property Outline() As IOutlineNodeCollection Implements IExportOption.Outline
        Get
            Return _Outline
        End Get
        Set(ByVal value As IOutlineNodeCollection)
            _Outline = value
            _WizardSteps = Nothing
        End Set
    End Property

End Class
