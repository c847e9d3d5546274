' Sets up a document by showing a wizard dialog whose title comes from Text and whose pages come
' from WizardSteps, owned by the given parent. The Document property only stores whatever instance
' callers assign to it.
Imports System.ComponentModel
Imports Renvetro.Wizard
Imports Renvetro.Views
Imports Renvetro.Core.DocumentSetup

''' <summary>
''' An IDocumentSetup that shows a wizard for setting up an IDocument
''' instance.
''' </summary>
<DefaultProperty("WizardSteps")> _
Public Class DocumentCreationWizard
    Implements IDocumentSetup

    ''' <summary>
    ''' Default window title, read when Go runs, so it can be replaced beforehand.
    ''' </summary>
    Public Text As String = "Set up your Document"
    Public WizardSteps As IWizardSteps
    ''' <summary>
    ''' A new WizardForm is built on each call, so no dialog state carries over between runs.
    ''' </summary>
    Public Sub Go(ByVal Parent As Object) Implements IDocumentSetup.Go
        Dim Dialog As New WizardForm
        Dialog.Text = Text
        Dialog.ShowWizard(WizardSteps, Parent)
    End Sub

    Private _Document As Document.IDocument
    Public Property Document() As Document.IDocument Implements IDocumentSetup.Document
        Get
            Return _Document
        End Get
        Set(ByVal value As Document.IDocument)
            _Document = value
        End Set
    End Property
End Class
