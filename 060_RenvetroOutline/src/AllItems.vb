' Hosts several outline views in one panel, shows whichever one is picked in a toolbar combo box,
' and sends the toolbar commands to that view. Init rebuilds the views: it keeps the Everything
' view, disposes the rest, and then adds one AllItemsOfType for each data group in the document.
' Picking an entry makes only that view visible and sets it as ActiveOutline. That also moves the
' SelectionChanged subscription, so the toolbar buttons follow the active view. Document must be
' set before Init, because Init reads its data groups.
Imports System.ComponentModel
Imports Renvetro.Data, Renvetro.Document
Partial Public Class AllItems
    Implements IDocumentConsumer
    Private _ActiveOutline As AllItemsBase
    Private _Document As Document.IDocument
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ActiveOutline() As AllItemsBase
        Get
            Return _ActiveOutline
        End Get
        Set(ByVal value As AllItemsBase)
            ' Unhook from the previous outline before replacing it, so a hidden view can no longer
            ' refresh the toolbar.
            If _ActiveOutline IsNot Nothing Then RemoveHandler _ActiveOutline.SelectionChanged, AddressOf Me_SelectionChanged
            _ActiveOutline = value
            UpdateToolbar()
            If _ActiveOutline IsNot Nothing Then AddHandler _ActiveOutline.SelectionChanged, AddressOf Me_SelectionChanged
        End Set
    End Property
    Public Property Document() As Document.IDocument Implements IDocumentConsumer.Document
        Get
            Return _Document
        End Get
        Set(ByVal value As Document.IDocument)
            _Document = value
        End Set
    End Property
    Public ReadOnly Property Outlines As System.Collections.IEnumerable
        Get
            Return Panel1.Controls
        End Get
    End Property
    Public Sub Init(ByVal RelationNodes As IRelationNodeCollection)
        OutlineToolStripComboBox.Items.Clear()
        ' Copy the controls into an array first, so they can still be disposed after Clear empties
        ' the collection.
        Dim OldViews(Panel1.Controls.Count - 1) As Control
        Panel1.Controls.CopyTo(OldViews, 0)
        Panel1.Controls.Clear()
        For Each C As Control In OldViews
            ' Everything is reused on every call, so it is kept; every other view came from an
            ' earlier Init and is disposed.
            If C IsNot Everything Then C.Dispose()
        Next
        Everything.RelationNodes = RelationNodes
        Everything.Text = "All Items"
        Panel1.Controls.Add(Everything)
        ' Everything is added first, so index 0 is always the all-items view; combo entries and
        ' panel controls are added in the same order.
        OutlineToolStripComboBox.Items.Add(Everything)
        Everything.Document = _Document
        Everything.Init()
        For Each Dg As DataGroup In _Document.DataItemInfo.DataGroups
            Dim TypeView As New AllItemsOfType
            TypeView.Document = _Document
            TypeView.DataGroup = Dg
            TypeView.Init()
            OutlineToolStripComboBox.Items.Add(TypeView)
            TypeView.Dock = DockStyle.Fill
            Panel1.Controls.Add(TypeView)
        Next
        ' After Items.Clear the index is -1, so setting 0 raises SelectedIndexChanged, which shows
        ' Everything and makes it active.
        OutlineToolStripComboBox.SelectedIndex = 0
    End Sub

    Private Sub OutlineToolStripComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutlineToolStripComboBox.SelectedIndexChanged
        With Panel1
            .SuspendLayout()
            For Each C As Control In .Controls
                ' The combo items are the views themselves, so a reference comparison shows only
                ' the selected view and hides the rest.
                C.Visible = OutlineToolStripComboBox.SelectedItem Is C
            Next
            .ResumeLayout()
        End With
        ' Going through the property rather than the field moves the SelectionChanged handler to
        ' the new view and refreshes the toolbar.
        ActiveOutline = OutlineToolStripComboBox.SelectedItem
    End Sub
    Private Sub NotesToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotesToolStripButton.Click
        ' Each button hands its command to the active outline; UpdateToolbar enables it only when
        ' the matching Can flag allows it.
        ActiveOutline.DoNotes()
    End Sub

    Private Sub PropertiesToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertiesToolStripButton.Click
        ActiveOutline.DoProperties()
    End Sub
    Private Sub PreviewToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviewToolStripButton.Click
        ActiveOutline.DoPrintPreview()
    End Sub
    Private Sub PrintToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripButton.Click
        ActiveOutline.DoPrint()
    End Sub

    Private Sub RemoveToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveToolStripButton.Click
        ActiveOutline.DeleteAfterPrompt()
    End Sub

    Private Sub RenameToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameToolStripButton.Click
        ActiveOutline.Rename()
    End Sub
    Private Sub UpdateToolbar()
        RemoveToolStripButton.Enabled = ActiveOutline.CanDelete
        RenameToolStripButton.Enabled = ActiveOutline.CanRename
        PrintToolStripButton.Enabled = ActiveOutline.CanPrint
        PreviewToolStripButton.Enabled = ActiveOutline.CanPrintPreview
        PropertiesToolStripButton.Enabled = ActiveOutline.CanDoProperties
        NotesToolStripButton.Enabled = ActiveOutline.CanDoNotes
    End Sub

    ''' <summary>
    ''' Attached only to the active outline, so the button states are recomputed whenever its
    ''' selection changes.
    ''' </summary>
    Private Sub Me_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        UpdateToolbar()
    End Sub
End Class
