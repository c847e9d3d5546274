' Defines two export options, Word 97-2003 (.doc) and Rich Text (.rtf), that each give the export
' dialog a three-step wizard: pick the document items, pick the target file, then finish. The
' wizard is built lazily from the current Document and Outline, and setting either property
' discards it so the next read rebuilds it with the new values. When the finish step advances, an
' existing target file is first probed for write access, and the advance is cancelled if the probe
' fails. Otherwise a publish document is built from the whole outline or the chosen nodes and
' handed, with the filename, to a provider from PublishProviderFactory. The result can then be
' opened in its associated application. The two classes differ only in extension, dialog filter
' and the provider they request.
Imports Renvetro.Core.Export
Imports System.ComponentModel
Imports System.IO
Imports Renvetro.Data
Imports Renvetro.Data.Forms
Imports Renvetro.Document
Imports Renvetro.Wizard
Imports Renvetro.Core.Publish
Imports Renvetro.Publish
Imports Renvetro.Document.Fenbetix
Imports Renvetro.Core.HelpSystem
Imports Renvetro.PrintPlan
Imports System.Windows

Public Class ExportOptionWord
    Implements IExportOption

    ''' <summary>
    ''' The step fields are WithEvents so the Advancing handler can read the user's choices;
    ''' GetWizard replaces all three each time it runs.
    ''' </summary>
    Private WithEvents SelectFileStep As SelectFile
    Private WithEvents FinishExport As FinishExport
    Private WithEvents DocSelection As DocumentSelection
    ''' <summary>
    ''' Key, Description and Name are the identity shown and used by the export dialog; ToString
    ''' returns Name so list controls display it.
    ''' </summary>
    Private _Key As String = "Word"
    Private _Description As String = "Creates a Word document featuring tables, charts, and topics."
    Private _Name As String = "Microsoft Word 97-2003 Document"

    Public Property Key As String Implements IExportOption.Key
        Get
            Return _Key
        End Get
        Set(ByVal value As String)
            _Key = value
        End Set
    End Property

    Public Property Description As String Implements IExportOption.Description
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Public Property Name As String Implements IExportOption.Name
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _WizardSteps As SimpleWizardSteps

    Public Property WizardSteps As IWizardSteps Implements IExportOption.WizardSteps
        Get
            ' Built on first read, so Document (and normally Outline) must be set beforehand,
            ' because GetWizard passes _Document to GetDocumentTitle, which dereferences it.
            If _WizardSteps Is Nothing Then _WizardSteps = GetWizard()
            Return _WizardSteps
        End Get
        Set(ByVal value As IWizardSteps)
            ' The wizard can only come from GetWizard, so any assignment throws.
            Throw New ApplicationException()
        End Set
    End Property

    Private Function GetWizard() As SimpleWizardSteps
        Dim wizard As New SimpleWizardSteps

        'chooses the document to export
        DocSelection = New DocumentSelection
        ' The selection step receives the full outline so it can offer every item or a subset.
        DocSelection.Init(_Document, _Outline)
        wizard.Add(DocSelection)

        'chooses the file to export it to
        SelectFileStep = New SelectFile
        ' With a Title setting of "Budget" the suggested name is "Budget.doc"; with no title it
        ' becomes "My Document.doc".
        SelectFileStep.DefaultFilename = GetDocumentTitle(_Document) & ".doc"
        SelectFileStep.SaveFileDialog.DefaultExt = ".doc"
        SelectFileStep.SaveFileDialog.Filter = "Microsoft Word 97-2003 Document (*.doc)|*.doc"
        wizard.Add(SelectFileStep)

        FinishExport = New FinishExport()
        wizard.Add(FinishExport)

        Return wizard
    End Function

    Public Function GetDocumentTitle(ByVal Document As Renvetro.Document.IDocument) As String
        ' Reads the Title value from the PlanSettings group; only a Nothing value triggers the
        ' fallback name.
        Dim title As String = Document.ContentModel.Data.SettingGroups("PlanSettings")("Title").Value
        If title Is Nothing Then
            Return "My Document"
        Else
            Return title
        End If
    End Function

    Public Overrides Function ToString() As String
        Return _Name
    End Function

    ''' <summary>
    ''' Held as IPlanDocument although the property exposes IDocument, so any document assigned must
    ''' also implement IPlanDocument or the implicit conversion in the setter fails at run time.
    ''' </summary>
    Private _Document As Renvetro.Document.Fenbetix.IPlanDocument

    Public Property Document As Renvetro.Document.IDocument Implements IExportOption.Document
        Get
            Return _Document
        End Get
        Set(ByVal value As Renvetro.Document.IDocument)
            _Document = value
            ' Dropping the cached wizard makes the next WizardSteps read rebuild the steps against
            ' the new document.
            _WizardSteps = Nothing
        End Set
    End Property

    Private Sub FinishExport_Advancing(ByVal sender As Object, ByVal CancelEventArgs As System.ComponentModel.CancelEventArgs) Handles FinishExport.Advancing

        ' Only an existing file is probed; a path that does not exist yet skips the check and goes
        ' straight to export.
        If My.Computer.FileSystem.FileExists(SelectFileStep.SelectedFile) Then
            Try
                ' FileMode.Open with write access fails when the file is locked or not writable,
                ' and nothing is written, so the existing contents are left as they were.
                Dim testFile As New FileStream(SelectFileStep.SelectedFile, FileMode.Open, FileAccess.Write)
                testFile.Close()
                testFile = Nothing
            Catch ex As Exception
                MessageBox.Show("Cannot export to the file: '" & SelectFileStep.SelectedFile & "'. Check that you have permissions to the path and that the file is not currently in use.", "Cannot write to file", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Cancelling keeps the wizard on the finish step and skips the export entirely.
                CancelEventArgs.Cancel = True
                Return
            End Try
        End If

        ' When AllItems is true, Nothing is passed so CreateWordFile falls back to the whole
        ' outline; IIf evaluates both branches, so SelectedItems is read either way.
        CreateWordFile(SelectFileStep.SelectedFile, FinishExport.ViewAfterExport, IIf(DocSelection.AllItems, Nothing, DocSelection.SelectedItems))
    End Sub

    Private Sub CreateWordFile(ByVal Filename As String, ByVal View As Boolean, ByVal SelectedItems As IOutlineNodeCollection)
        Dim doc As PublishDocument
        If SelectedItems Is Nothing Then
            ' Nothing means export everything, so the full outline given to this option is used.
            doc = PrintPlan.Helper.GetPublishDocument(_Document, _Outline)
        Else
            doc = PrintPlan.Helper.GetPublishDocument(_Document, SelectedItems)
        End If
        Dim factory As New PublishProviderFactory
        Dim p As IPublishProvider = factory.CreateWordExportProvider()
        ' The provider takes its inputs as an untyped array in the order publish document, then
        ' target filename.
        Dim args() As Object = New Object() {doc, Filename}
        p.Go(args)

        If View Then
            Try
                ' Process.Start on a file path opens it with the application associated with its
                ' extension.
                System.Diagnostics.Process.Start(Filename)
            Catch ex As Exception
                ' The file is already written at this point, so a failure to open it is only
                ' reported and nothing is rolled back.
                MessageBox.Show("The export successfully completed but the file could not be opened automatically. Please open the resulting file manually in the appropriate application." & _
                    Environment.NewLine & Environment.NewLine & "Details: " & ex.Message, "Error viewing file")
            End Try
        End If
    End Sub

    Private _Outline As IOutlineNodeCollection

    Public Property Outline As IOutlineNodeCollection Implements IExportOption.Outline
        Get
            Return _Outline
        End Get
        Set(ByVal value As IOutlineNodeCollection)
            _Outline = value
            ' Changing the outline also invalidates the cached wizard, whose selection step was
            ' initialised with the old outline.
            _WizardSteps = Nothing
        End Set
    End Property
End Class


''' <summary>
''' Follows the same flow as the Word option; only the default extension, the dialog filter and the
''' provider requested from the factory differ.
''' </summary>
Public Class ExportOptionRTF
    Implements IExportOption

    Private WithEvents SelectFileStep As SelectFile
    Private WithEvents FinishExport As FinishExport
    Private WithEvents DocSelection As DocumentSelection
    Private _Key As String = "Rtf"
    Private _Description As String = "Create an RTF file to be opened in applications such as MS Word, Write, and Works."
    Private _Name As String = "Rich Text Formatted Document"

    Public Property Key As String Implements IExportOption.Key
        Get
            Return _Key
        End Get
        Set(ByVal value As String)
            _Key = value
        End Set
    End Property

    Public Property Description As String Implements IExportOption.Description
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Public Property Name As String Implements IExportOption.Name
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _WizardSteps As SimpleWizardSteps

    Public Property WizardSteps As IWizardSteps Implements IExportOption.WizardSteps
        Get
            ' Same lazy build as the Word option; Document must be set before the first read.
            If _WizardSteps Is Nothing Then _WizardSteps = GetWizard()
            Return _WizardSteps
        End Get
        Set(ByVal value As IWizardSteps)
            Throw New ApplicationException()
        End Set
    End Property

    Private Function GetWizard() As SimpleWizardSteps
        Dim wizard As New SimpleWizardSteps

        'chooses the document to export
        DocSelection = New DocumentSelection
        DocSelection.Init(_Document, _Outline)
        wizard.Add(DocSelection)

        'chooses the file to export it to
        SelectFileStep = New SelectFile
        ' A document titled "Budget" gets "Budget.rtf" as its suggested filename.
        SelectFileStep.DefaultFilename = GetDocumentTitle(_Document) & ".rtf"
        SelectFileStep.SaveFileDialog.DefaultExt = ".rtf"
        SelectFileStep.SaveFileDialog.Filter = "Rich Text Format (*.rtf)|*.rtf"
        wizard.Add(SelectFileStep)

        FinishExport = New FinishExport()
        wizard.Add(FinishExport)

        Return wizard
    End Function

    Public Function GetDocumentTitle(ByVal Document As Renvetro.Document.IDocument) As String
        Dim title As String = Document.ContentModel.Data.SettingGroups("PlanSettings")("Title").Value
        If title Is Nothing Then
            Return "My Document"
        Else
            Return title
        End If
    End Function

    Public Overrides Function ToString() As String
        Return _Name
    End Function

    Private _Document As Renvetro.Document.Fenbetix.IPlanDocument

    Public Property Document As Renvetro.Document.IDocument Implements IExportOption.Document
        Get
            Return _Document
        End Get
        Set(ByVal value As Renvetro.Document.IDocument)
            _Document = value
            ' Forces the next WizardSteps read to rebuild the steps against the new document.
            _WizardSteps = Nothing
        End Set
    End Property

    Private Sub FinishExport_Advancing(ByVal sender As Object, ByVal CancelEventArgs As System.ComponentModel.CancelEventArgs) Handles FinishExport.Advancing

        ' Write-access probe on an existing file; a failure keeps the wizard on this step.
        If My.Computer.FileSystem.FileExists(SelectFileStep.SelectedFile) Then
            Try
                Dim testFile As New FileStream(SelectFileStep.SelectedFile, FileMode.Open, FileAccess.Write)
                testFile.Close()
                testFile = Nothing
            Catch ex As Exception
                MessageBox.Show("Cannot export to the file: '" & SelectFileStep.SelectedFile & "'. Check that you have permissions to the path and that the file is not currently in use.", "Cannot write to file", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CancelEventArgs.Cancel = True
                Return
            End Try
        End If

        ' Passing Nothing when AllItems is set makes CreateRTFFile export the whole outline.
        CreateRTFFile(SelectFileStep.SelectedFile, FinishExport.ViewAfterExport, IIf(DocSelection.AllItems, Nothing, DocSelection.SelectedItems))
    End Sub

    Private Sub CreateRTFFile(ByVal Filename As String, ByVal View As Boolean, ByVal SelectedItems As IOutlineNodeCollection)
        Dim doc As PublishDocument
        If SelectedItems Is Nothing Then
            doc = PrintPlan.Helper.GetPublishDocument(_Document, _Outline)
        Else
            doc = PrintPlan.Helper.GetPublishDocument(_Document, SelectedItems)
        End If
        Dim factory As New PublishProviderFactory
        ' The only difference from the Word path: the factory's RTF provider writes the file.
        Dim p As IPublishProvider = factory.CreateRtfExportProvider()
        Dim args() As Object = New Object() {doc, Filename}
        p.Go(args)

        If View Then
            Try
                System.Diagnostics.Process.Start(Filename)
            Catch ex As Exception
                ' The export has already succeeded, so only the viewing failure is reported.
                MessageBox.Show("The export successfully completed but the file could not be opened automatically. Please open the resulting file manually in the appropriate application." & _
                    Environment.NewLine & Environment.NewLine & "Details: " & ex.Message, "Error viewing file")
            End Try
        End If
    End Sub

    Private _Outline As IOutlineNodeCollection

    Public Property Outline As IOutlineNodeCollection Implements IExportOption.Outline
        Get
            Return _Outline
        End Get
        Set(ByVal value As IOutlineNodeCollection)
            _Outline = value
            ' Invalidates the cached wizard so the selection step is rebuilt with the new outline.
            _WizardSteps = Nothing
        End Set
    End Property
End Class
