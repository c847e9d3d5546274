' A wizard step that lets the user export either the whole outline or only the outline nodes they
' tick. Init fills the image list with one small image per document data type, then loads the
' SimpleOutline tree with the outline it is given or, if none, the document's current outline. The
' two radio buttons switch the tree on and off, and SelectedItems builds a new collection from the
' checked nodes.
Imports Renvetro.Document
Imports Renvetro.Outline
Imports Renvetro.Data
Imports Renvetro.Wizard

Public Class DocumentSelection
    Inherits WizardStepView

    Public ReadOnly Property SelectedItems() As IOutlineNodeCollection
        Get
            Return SimpleOutline.OutlineNodes.CreateOutlineFromCheckedNodes(True)
        End Get
    End Property

    Public Property AllItems() As Boolean
        Get
            Return RadioButtonAllItems.Checked
        End Get
        Set(ByVal value As Boolean)
            If value Then
                RadioButtonAllItems.Checked = True
            Else
                RadioButtonSelectedItems.Checked = True
            End If
        End Set
    End Property

    Public Sub Init(ByVal Document As Renvetro.Document.IDocument, Optional ByVal Outline As IOutlineNodeCollection = Nothing)
        ImageList.Images.Clear()

        ' With no DataItemInfo the image list stays empty after the Clear above, and the tree is
        ' still loaded.
        If Not Document.DataItemInfo Is Nothing Then
            For Each t In Document.DataItemInfo.DataTypes
                ImageList.Images.Add(t.Id, t.SmallImage)
            Next
        End If

        If Not Outline Is Nothing Then
            SimpleOutline.Init(Document.ContentModel, Outline)
        Else
            SimpleOutline.Init(Document.ContentModel, Document.CurrentOutline)
        End If
    End Sub

    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonAllItems.CheckedChanged, RadioButtonSelectedItems.CheckedChanged
        ' The tree can only be edited while "selected items" is chosen.
        SimpleOutline.Enabled = Not RadioButtonAllItems.Checked
    End Sub
End Class
