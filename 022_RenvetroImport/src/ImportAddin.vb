' Offers an import that reads a chosen file as XML, turns it into a document action through
' DocumentHelper, and runs that action against the current plan document when the wizard finishes.
' Reading WizardSteps first builds a two-step wizard, a file picker followed by a finish step, and
' hooks their events through the WithEvents fields. Selecting a file fills _DocumentAction, which
' the file step's Advancing handler checks before letting the user move on; the finish step's
' Advancing handler then runs it. Any item the action asks to have selected is exposed afterwards
' through ImportedItemId.
Imports Renvetro.Document.Fenbetix
Imports Renvetro.Document
Imports Renvetro.Wizard
Imports Renvetro.Wizard.Views
Imports Renvetro.Views.Common
Imports Renvetro.Core
Imports Renvetro.Document.Menus
Imports Renvetro.HtmlContent
Imports System.ComponentModel
Imports System.IO
Imports Renvetro.Outline
Imports System.Xml
Public Class ImportAddin
    Implements IImportOption
    ''' <summary>
    ''' Must be assigned before a file is chosen; if it is Nothing, the call in the selection
    ''' handler fails inside its Try and the file is treated as unreadable.
    ''' </summary>
    Public DocumentHelper As Document.IDocumentHelper

    Private _Description As String = "Opens an Addin file for importing."
    Private _Key As String = "Addin"
    Private _Name As String = "Import an Addin"
    Private _Filter As String = "Add In (*.pdpx)|*.pdpx|All Files (*.*)|*.*"
    Private _DefaultExt As String = ".pdpx"

    Public Overrides Function ToString() As String
        Return _Name
    End Function

    Public Property Filter As String
        Get
            Return _Filter
        End Get
        Set(value As String)
            _Filter = value
        End Set
    End Property
    Public Property DefaultExt As String
        Get
            Return _DefaultExt
        End Get
        Set(value As String)
            _DefaultExt = value
        End Set
    End Property
    Public Property Document As IDocument Implements IImportOption.Document
        Get
            Return _Document
        End Get
        Set(ByVal value As IDocument)
            ' The backing field is typed as Fenbetix.IPlanDocument, so the value is converted on
            ' assignment and must be a plan document.
            _Document = value
        End Set
    End Property
    Public Property Description As String Implements IImportOption.Description
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property


    Public Property Key As String Implements IImportOption.Key
        Get
            Return _Key
        End Get
        Set(ByVal value As String)
            _Key = value
        End Set
    End Property


    Public Property Name As String Implements IImportOption.Name
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property


    Public Property WizardSteps As IWizardSteps Implements IImportOption.WizardSteps
        Get
            ' Built once on first read, so every later read returns the same event-wired steps.
            If _WizardSteps Is Nothing Then
                _WizardSteps = GetWizard()
            End If
            Return _WizardSteps
        End Get
        Set(ByVal value As IWizardSteps)
            ' The steps are owned by this option, and replacing them from outside is refused.
            Throw New ApplicationException()
        End Set
    End Property

    Private _Document As Fenbetix.IPlanDocument
    Private _WizardSteps As SimpleWizardSteps
    Private WithEvents SelectFileStep As SelectFile
    Private WithEvents FinishImport As FinishImport
    Private _DocumentAction As IDocumentAction
    ''' <summary>
    ''' Filter and DefaultExt are copied into the dialog only here, so changes made after the first
    ''' WizardSteps read do not reach it.
    ''' </summary>
    Private Function GetWizard() As SimpleWizardSteps
        Dim Wizard = New SimpleWizardSteps
        Me.SelectFileStep = New SelectFile
        Me.SelectFileStep.OpenFileDialog.DefaultExt = _DefaultExt
        Me.SelectFileStep.OpenFileDialog.Filter = _Filter
        Wizard.Add(Me.SelectFileStep)
        Me.FinishImport = New FinishImport
        Wizard.Add(Me.FinishImport)
        Return Wizard
    End Function
    Private Sub SelectFileStep_NewSelected() Handles SelectFileStep.NewFileSelected
        Dim X As New Xml.XmlTextReader(New StreamReader(Me.SelectFileStep.OpenFileDialog.FileName))
        ' With no resolver, the reader does not fetch external entities or DTDs that the file
        ' references.
        X.XmlResolver = Nothing
        Try
            ' If reading fails, the earlier file's action is dropped, so Next stays blocked.
            _DocumentAction = DocumentHelper.GetDocumentAction(X)
        Catch ex As Exception
            _DocumentAction = Nothing
            MessageBox.Show("You must select a file containing planning data to continue.")
        End Try

    End Sub
    ''' <summary>
    ''' This gate is what lets the finish step's handler run _DocumentAction directly.
    ''' </summary>
    Private Sub SelectFileStep_Advancing(ByVal sender As Object, ByVal CancelEventArgs As System.ComponentModel.CancelEventArgs) Handles SelectFileStep.Advancing
        If _DocumentAction Is Nothing Then
            MessageBox.Show("You must select a file containing planning data to continue.")
            CancelEventArgs.Cancel = True
        End If
    End Sub

    Private Sub FinishImport_Advancing(ByVal sender As Object, ByVal CancelEventArgs As System.ComponentModel.CancelEventArgs) Handles FinishImport.Advancing
        Dim E As New DocumentLoadEventArgs(Me.Document, Nothing)
        Try
            ' A DocumentActionException only shows its message. Cancel is left untouched, so the
            ' wizard still advances, and other exception types propagate.
            _DocumentAction.Run(E)
            If E.DelayedInstructions.Count > 0 Then
                ' When several SelectItemInstruction entries are present, the last one's ItemId is
                ' kept; with none, ImportedItemId keeps its earlier value.
                For Each Item As IDelayedInstruction In E.DelayedInstructions
                    If TypeOf (Item) Is SelectItemInstruction Then
                        _ImportedItemId = DirectCast(Item, SelectItemInstruction).ItemId
                    End If
                Next
            End If
        Catch ex As DocumentActionException
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Public Property StartupInfo As Object Implements IImportOption.StartupInfo
    Private _ImportedItemId As String
    Public Property ImportedItemId As String Implements IImportOption.ImportedItemId
        Get
            Return _ImportedItemId
        End Get
        Set(value As String)
            _ImportedItemId = value
        End Set
    End Property
End Class
