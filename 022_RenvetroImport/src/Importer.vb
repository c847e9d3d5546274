' Runs an import wizard over the import options this list holds and returns the id of the item
' that was imported. Go either shows the wizard steps of the single option whose Key matches, or,
' with an empty key, shows a chooser step listing every option. In both cases each option involved
' receives the target document and startup info before the wizard opens, and the result is read
' from the option's ImportedItemId after ShowWizard returns. Help requests from the wizard window
' go to HelpSystem, which must be assigned before the user asks for help.
Imports System.Windows.Forms
Imports Renvetro.Core.Import
Imports Renvetro.Core.HelpSystem
Imports Renvetro.Collections
Imports System.ComponentModel

Public Class Importer
    Inherits List(Of IImportOption)
    Implements IImporter

    Public HelpSystem As IHelpSystem
    ''' <summary>
    ''' Declared WithEvents so the help handlers below attach whenever a new form is assigned in Go.
    ''' </summary>
    Private WithEvents WizardWindow As Renvetro.Wizard.WizardForm

    Private Sub WizardWindow_HelpButtonClicked(ByVal sender As Object, ByVal e As CancelEventArgs) Handles WizardWindow.HelpButtonClicked
        ShowHelp()
    End Sub

    Private Sub WizardWindow_HelpRequested(ByVal sender As Object, ByVal hlpevent As HelpEventArgs) Handles WizardWindow.HelpRequested
        ShowHelp()
    End Sub

    ''' <summary>
    ''' Both the wizard's help button and the help key end here, so they open the same topic.
    ''' </summary>
    Private Sub ShowHelp()
        HelpSystem.ShowTopic("Import_wizard", Me)
    End Sub

    Public Function Go(ByVal Parent As Object, ByVal Key As String, ByVal StartupInfo As Object) As String Implements IImporter.Go
        WizardWindow = New Renvetro.Wizard.WizardForm()
        WizardWindow.ShowProgress = False

        Dim Result As String
        Dim Wiz As Renvetro.Wizard.IWizardSteps = Nothing

        If Not String.IsNullOrEmpty(Key) Then
            Dim [Option] As IImportOption = Nothing
            ' If several options share a key, only the first one is used.
            For Each importOption As IImportOption In Me
                If importOption.Key = Key Then
                    [Option] = importOption
                    importOption.Document = _TargetDocument
                    importOption.StartupInfo = StartupInfo
                    Wiz = importOption.WizardSteps
                    WizardWindow.Text = "Import : " & importOption.Name
                    Exit For
                End If
            Next

            ' An unknown key returns Nothing without ever showing the window.
            If [Option] Is Nothing Then
                WizardWindow = Nothing
                Return Nothing
            End If

            WizardWindow.ShowWizard(Wiz, Parent)

            Result = [Option].ImportedItemId
        Else
            ' The options are passed as ISimpleItem so the list box can show them; the chosen one
            ' is cast back to IImportOption after the wizard closes.
            Dim Options As New List(Of ISimpleItem)()
            For Each importOption As IImportOption In Me
                importOption.Document = _TargetDocument
                importOption.StartupInfo = StartupInfo
                Options.Add(importOption)
            Next
            Dim OptionsView As New Renvetro.Views.Common.ListboxChooser()
            OptionsView.Title = "Select an import option below and click Next"
            OptionsView.Choices = Options
            Dim ImportChooser As New Renvetro.Wizard.Chooser.ChooserStep()
            ImportChooser.Title = "Import Options"
            ImportChooser.View = OptionsView
            Wiz = New Renvetro.Wizard.Chooser.WizardChooser(ImportChooser)
            WizardWindow.Text = "Import"

            WizardWindow.ShowWizard(Wiz, Parent)

            Result = CType(ImportChooser.Choice, IImportOption).ImportedItemId
        End If

        ' Clearing the WithEvents field detaches the help handlers from the finished form.
        WizardWindow = Nothing
        Return Result
    End Function

    ''' <summary>
    ''' Must be set before Go, because every option receives this document before its wizard runs.
    ''' </summary>
    Private _TargetDocument As Document.IDocument
    Public Property TargetDocument() As Document.IDocument Implements IImporter.TargetDocument
        Get
            Return _TargetDocument
        End Get
        Set(ByVal value As Document.IDocument)
            _TargetDocument = value
        End Set
    End Property
End Class
