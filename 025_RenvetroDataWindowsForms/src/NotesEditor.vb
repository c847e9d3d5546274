' A user control for editing a notes object that holds HTML text and embedded images. Setting
' Notes loads its text into the editor. ApplyEditorChangesToNotesObject must be called to copy the
' edited images into the notes' blob collection and the HTML back into Notes. After the editor
' navigates, the map returned by the blobs' WriteFiles is used to rewrite the IMG src attributes.
' The constructor builds the toolstrips and context menus and wires selection changes to a
' controller.
Imports System.Windows.Forms
Imports ValnoLix
Imports ValnoLix.Windows.Forms
Imports Renvetro.Spellcheck
Imports Renvetro.Editor

Public Class NotesEditor
    Private _notes As TextImagesEmbedded

    Private _toolstripController As Renvetro.Editor.Windows.IToolStripController

    Public Property Notes() As TextImagesEmbedded
        Get
            Return _notes
        End Get
        Set(ByVal value As TextImagesEmbedded)
            _notes = value
            ' A null value clears the editor instead of leaving the previous notes' HTML on
            ' screen.
            If _notes Is Nothing Then
                TextEditor1.BodyInnerHTML = ""
            Else
                TextEditor1.BodyInnerHTML = _notes.Text
            End If
        End Set
    End Property

    Public Sub ApplyEditorChangesToNotesObject()
        ' With no Notes set this does nothing, so edits are not kept anywhere.
        If Not Me.Notes Is Nothing Then
            ' The blob collection is created on demand so the images always have a target.
            If Me.Notes.Blobs Is Nothing Then
                Me.Notes.Blobs = New BlobItemCollection
            End If
            Dim images As HtmlElementCollection
            images = Me.TextEditor1.Document.GetElementsByTagName("IMG")
            ValnoLix.Windows.Forms.HTMLHelper.SaveImagesToBlobItemCollection(images, Me.Notes.Blobs)

            Me.Notes.Text = TextEditor1.BodyInnerHTML
        End If
    End Sub

    Private Sub TextEditor1_Navigated(ByVal sender As Object) Handles TextEditor1.Navigated
        ' _notes is tested first, so Notes.Blobs is never read through a null reference.
        If Not Me._notes Is Nothing AndAlso Not Me.Notes.Blobs Is Nothing AndAlso Me.Notes.Blobs.Count > 0 Then
            Dim images As HtmlElementCollection
            Dim map As Dictionary(Of String, String)
            map = Me.Notes.Blobs.WriteFiles
            images = Me.TextEditor1.Document.GetElementsByTagName("IMG")
            ValnoLix.Windows.Forms.HTMLHelper.UpdateImagesSrcAttribute(images, map)
        End If
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me._toolstripController = Me.CreateToolStripController
        ' The spellcheck command is set up only if it is present, and its check-all dialog is
        ' turned off.
        If Me.TextEditor1.Commands.Contains("spellcheck") Then
            Dim cmd As SpellcheckCommand
            cmd = Me.TextEditor1.Commands.Item("spellcheck")
            cmd.UseSpellCheckAllItemsDialog = False
        End If
    End Sub

    Private Function CreateToolStripController() As Renvetro.Editor.Windows.Forms.ToolStripController
        ' create an editor extension and attach it to the editor
        Dim factory As New ToolStripFactory
        Dim toolstrips As List(Of ToolStrip) = factory.GetDefaultToolStrips()
        factory = Nothing

        Dim cfactory As New ValnoLix.Windows.Forms.ContextMenuFactory

        Dim menus As List(Of ContextMenuStrip) = cfactory.GetDefaultContextMenus
        cfactory = Nothing

        ' Only the first default context menu is attached to the editor, but the controller
        ' receives the whole list.
        Me.TextEditor1.ContextMenuStrip = menus.Item(0)


        Dim controller As New Renvetro.Editor.Windows.Forms.ToolStripController(CType(Me.TextEditor1, IEditorView).Commands, toolstrips, menus)
        ' The top panel is cleared so only the default toolstrips remain.
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Clear()
        Dim ts As ToolStrip
        For Each ts In toolstrips
            Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(ts)
        Next
        AddHandler Me.TextEditor1.SelectionChange, New Renvetro.Editor.IEditorView.SelectionChangeEventHandler(AddressOf controller.NotifySelectionChange)

        Return controller
    End Function
End Class
