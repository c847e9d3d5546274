' Offers workbook export as one choice in the export wizard, using a file step and a finish step
' but no item selection. On finishing, it probes an existing target for write access. It then
' saves the document's current spreadsheet workbook to the chosen path, reopens that file, lets
' the WorkbookAction field alter it, and saves it again. Document must be set before WizardSteps
' is read. Setting Document or Outline discards the cached steps.
Imports Renvetro.Core.Export
Imports Renvetro.Wizard
Imports Renvetro.Wizard.Chooser
Imports Renvetro.Core.HelpSystem
Imports Renvetro.Document.Fenbetix
Imports Renvetro.Data
Imports Renvetro.Core.Publish
Imports Renvetro.PrintPlan
Imports Renvetro.Tables
Imports Renvetro.Tables.SSGear
Imports System.ComponentModel
Imports System.IO

Public Class ExportOptionExcel
    Implements IExportOption

    ''' <summary>
    ''' Must be set before the finish step advances. CreateExcelFile calls Go on it unconditionally,
    ''' so Nothing here raises NullReferenceException after the first save has already written the
    ''' file.
    ''' </summary>
    Public WorkbookAction As Renvetro.Document.Fenbetix.IWorkbookAction

    Private WithEvents SelectFileStep As SelectFile
    Private WithEvents FinishExport As FinishExport

    Private _Key As String = "Excel"
    Public Property Key() As String Implements IExportOption.Key
        Get
            Return _Key
        End Get
        Set(ByVal value As String)
            _Key = value
        End Set
    End Property

    Private _Description As String = "Create a Microsoft Excel Workbook that can be opened in Microsoft Excel."
    Public Property Description() As String Implements IExportOption.Description
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Private _Name As String = "Microsoft Excel Workbook"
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
    ''' Cached after the first read. The setter always throws, so the steps change only when
    ''' Document or Outline is reassigned.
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
    ''' Uses the plan's Title setting, or "My Document" when the value is Nothing. A title of
    ''' "Sales" yields "Sales.xls" as the default name.
    ''' </summary>
    Function GetDocumentTitle(ByVal Document As Document.IDocument) As String
        Dim title As String
        title = Document.ContentModel.Data.SettingGroups("PlanSettings")("Title").Value
        If title Is Nothing Then Return "My Document" Else Return title
    End Function

    Private Function GetWizard() As SimpleWizardSteps

        Dim st As New SimpleWizardSteps

        'Select File
        SelectFileStep = New SelectFile
        SelectFileStep.DefaultFilename = GetDocumentTitle(_Document) & ".xls"
        SelectFileStep.SaveFileDialog.DefaultExt = ".xls"
        SelectFileStep.SaveFileDialog.Filter = "Microsoft Excel Workbook (*.xls)|*.xls"
        st.Add(SelectFileStep)

        'Finish Step
        FinishExport = New FinishExport
        st.Add(FinishExport)


        Return st
    End Function

    Overrides Function ToString() As String
        Return _Name
    End Function

    Dim _Document As Renvetro.Document.Fenbetix.IPlanDocument

    Public Property Document() As Document.IDocument Implements IExportOption.Document
        Get
            Return _Document
        End Get
        Set(ByVal value As Document.IDocument)
            _Document = value
            _WizardSteps = Nothing
        End Set
    End Property

    Private Sub FinishExport_Advancing(ByVal sender As Object, ByVal CancelEventArgs As System.ComponentModel.CancelEventArgs) Handles FinishExport.Advancing
        ' A FileStream opened in Open mode for writing leaves an existing file unchanged but
        ' throws if the file is locked or access is denied. Paths that do not exist yet are not
        ' tested.
        If My.Computer.FileSystem.FileExists(SelectFileStep.SelectedFile) Then
            Try
                Dim fs As IO.FileStream
                fs = New IO.FileStream(SelectFileStep.SelectedFile, IO.FileMode.Open, IO.FileAccess.Write)
                fs.Close()
                fs = Nothing
            Catch ex As Exception
                MessageBox.Show("Cannot export to the file: '" & SelectFileStep.SelectedFile & "'. Check that you have permissions to the path and that the file is not currently in use.", "Cannot write to file", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Stops the wizard from advancing, so no file is written.
                CancelEventArgs.Cancel = True
                Exit Sub
            End Try
        End If

        CreateExcelFile(SelectFileStep.SelectedFile, FinishExport.ViewAfterExport)
    End Sub

    Private Sub CreateExcelFile(ByVal Filename As String, ByVal View As Boolean)

        ' The file is written twice. First the in-memory workbook is saved. It is then loaded back
        ' so the action works on the saved copy, and book.Save writes the changes to the same
        ' path.
        _Document.SpreadsheetModel.CurrentWorkbook.SaveTo(Filename)

        Dim book As New SSGear.Workbook(Filename)
        WorkbookAction.Go(book)
        book.Save()

        ' The export is complete here, so a failure to launch the associated application only
        ' produces a message.
        If View Then
            Try
                System.Diagnostics.Process.Start(Filename)
            Catch ex As Exception
                MessageBox.Show("The export successfully completed but the file could not be opened automatically. Please open the resulting file manually in the appropriate application." & Environment.NewLine & Environment.NewLine & "Details: " & ex.Message, "Error viewing file")
            End Try
        End If

    End Sub

    Dim _Outline As Renvetro.Data.IOutlineNodeCollection

    Public Property Outline() As Renvetro.Data.IOutlineNodeCollection Implements IExportOption.Outline
        Get
            Return _Outline
        End Get
        Set(ByVal Value As Renvetro.Data.IOutlineNodeCollection)
            ' Clearing the cache forces GetWizard to run again on the next read of WizardSteps.
            _Outline = Value
            _WizardSteps = Nothing
        End Set
    End Property
End Class
