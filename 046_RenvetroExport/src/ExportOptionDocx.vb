' Offers .docx export as one choice in the export wizard. It builds three steps: select items,
' choose the file, and finish. When the finish step advances, it writes the chosen outline items
' to the file through a publish provider. Document and Outline must be set before WizardSteps is
' read, because the steps are built from them. Setting either one discards the cached steps so
' that they are rebuilt.
Imports Renvetro.Core.Export
Imports Renvetro.Wizard
Imports Renvetro.Document
Imports Renvetro.Wizard.Chooser
Imports Renvetro.Core.HelpSystem
Imports Renvetro.Document.Fenbetix
Imports Renvetro.Data
Imports Renvetro.Publish
Imports Renvetro.Core.Publish
Imports Renvetro.Collections
Imports Renvetro.PrintPlan
Imports Renvetro.Views.Common
Imports Renvetro.Tables
Imports Renvetro.Charts
Imports Renvetro.TreeCharts
Imports System.ComponentModel
Imports System.IO

Public Class ExportOptionDocx
    Implements IExportOption

    ''' <summary>
    ''' Declared WithEvents so the Handles clause below follows whichever instance GetWizard last
    ''' assigned. Each rebuild replaces all three steps.
    ''' </summary>
    Private WithEvents SelectFileStep As SelectFile
    Private WithEvents FinishExport As FinishExport
    Private WithEvents DocSelection As DocumentSelection

    Private _Key As String = "Docx"
    Public Property Key() As String Implements IExportOption.Key
        Get
            Return _Key
        End Get
        Set(ByVal value As String)
            _Key = value
        End Set
    End Property

    Private _Description As String = "Creates a Word 2007 document featuring tables, charts, and topics."
    Public Property Description() As String Implements IExportOption.Description
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Private _Name As String = "Microsoft Word 2007 Document"
    Public Property Name() As String Implements IExportOption.Name
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Dim _WizardSteps As SimpleWizardSteps

    ''' <summary>
    ''' Built on first read and cached until Document or Outline changes. Assigning a value always
    ''' throws, so callers can only read it.
    ''' </summary>
    Public Property WizardSteps() As Wizard.IWizardSteps Implements IExportOption.WizardSteps
        Get
            If _WizardSteps Is Nothing Then
                _WizardSteps = GetWizard()
            End If
            Return _WizardSteps
        End Get
        Set(ByVal value As Wizard.IWizardSteps)
            Throw New ApplicationException
        End Set
    End Property

    ''' <summary>
    ''' Reads the Title setting of the PlanSettings group and falls back to "My Document" when its
    ''' value is Nothing. A title of "Budget" gives the default name "Budget.docx". Document must
    ''' not be Nothing.
    ''' </summary>
    Function GetDocumentTitle(ByVal Document As Document.IDocument) As String
        Dim title As String
        title = Document.ContentModel.Data.SettingGroups("PlanSettings")("Title").Value
        If title Is Nothing Then Return "My Document" Else Return title
    End Function

    Private Function GetWizard() As SimpleWizardSteps

        Dim st As New SimpleWizardSteps

        'Document Selection
        DocSelection = New DocumentSelection
        ' The selection step needs both the document and the outline, so both properties have to
        ' be set before the steps are built.
        DocSelection.Init(_Document, _Outline)
        st.Add(DocSelection)


        'Select File
        SelectFileStep = New SelectFile
        SelectFileStep.DefaultFilename = GetDocumentTitle(_Document) & ".docx"
        SelectFileStep.SaveFileDialog.DefaultExt = ".docx"
        SelectFileStep.SaveFileDialog.Filter = "Microsoft Word 2007 Document (*.docx)|*.docx"
        st.Add(SelectFileStep)

        'Finish Step
        FinishExport = New FinishExport
        st.Add(FinishExport)


        Return st
    End Function

    Overrides Function ToString() As String
        Return _Name
    End Function

    ''' <summary>
    ''' Typed as IPlanDocument although the property takes IDocument. The setter therefore converts
    ''' implicitly and throws InvalidCastException for a document that does not implement
    ''' IPlanDocument.
    ''' </summary>
    Dim _Document As Fenbetix.IPlanDocument

    Public Property Document() As Document.IDocument Implements IExportOption.Document
        Get
            Return _Document
        End Get
        Set(ByVal value As Document.IDocument)
            _Document = value
            ' Dropping the cache makes the next read of WizardSteps rebuild the steps, including
            ' the default file name, from the new document.
            _WizardSteps = Nothing
        End Set
    End Property

    Private Sub FinishExport_Advancing(ByVal sender As Object, ByVal CancelEventArgs As System.ComponentModel.CancelEventArgs) Handles FinishExport.Advancing
        ' Only an existing file is probed. Opening it in Open mode with write access does not
        ' truncate it, but it fails if the file is locked or not writable by this user.
        If My.Computer.FileSystem.FileExists(SelectFileStep.SelectedFile) Then
            Try
                Dim fs As IO.FileStream
                fs = New IO.FileStream(SelectFileStep.SelectedFile, IO.FileMode.Open, IO.FileAccess.Write)
                fs.Close()
                fs = Nothing
            Catch ex As Exception
                MessageBox.Show("Cannot export to the file: '" & SelectFileStep.SelectedFile & "'. Check that you have permissions to the path and that the file is not currently in use.", "Cannot write to file", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Cancelling keeps the wizard on the finish step so that another file can be
                ' chosen, and no export is attempted.
                CancelEventArgs.Cancel = True
                Exit Sub
            End Try
        End If

        ' When all items are chosen, Nothing is passed so that the whole outline is exported.
        ' Otherwise only the selected nodes go out.
        CreateWordFile(SelectFileStep.SelectedFile, FinishExport.ViewAfterExport, IIf(DocSelection.AllItems, Nothing, DocSelection.SelectedItems))
    End Sub

    Private Sub CreateWordFile(ByVal Filename As String, ByVal View As Boolean, ByVal SelectedItems As Renvetro.Data.IOutlineNodeCollection)
        Dim doc As Renvetro.Publish.PublishDocument

        If SelectedItems Is Nothing Then
            doc = Renvetro.PrintPlan.Helper.GetPublishDocument(_Document, _Outline)
        Else
            doc = Renvetro.PrintPlan.Helper.GetPublishDocument(_Document, SelectedItems)
        End If

        Dim factory As New Renvetro.Core.Publish.PublishProviderFactory
        ' The provider takes its arguments as an object array, with the publish document first and
        ' the target path second.
        Dim printprovider As Renvetro.Publish.IPublishProvider = factory.CreateWordDocXExportProvider
        Dim gopars() As Object = {doc, Filename}
        printprovider.Go(gopars)

        ' The file is already written at this point, so a failure to open it with its associated
        ' application only reports that it must be opened by hand.
        If View Then
            Try
                System.Diagnostics.Process.Start(Filename)
            Catch ex As Exception
                MessageBox.Show("The export successfully completed but the file could not be opened automatically. Please open the resulting file manually in the appropriate application." & Environment.NewLine & Environment.NewLine & "Details: " & ex.Message, "Error viewing file")
            End Try
        End If
    End Sub

    Dim _Outline As Renvetro.Data.IOutlineNodeCollection

    Property Outline() As Renvetro.Data.IOutlineNodeCollection Implements IExportOption.Outline
        Get
            Return _Outline
        End Get
        Set(ByVal Value As Renvetro.Data.IOutlineNodeCollection)
            _Outline = Value
            _WizardSteps = Nothing
        End Set
    End Property

End Class
