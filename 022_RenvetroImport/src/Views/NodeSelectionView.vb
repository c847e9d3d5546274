Namespace Global.Renvetro.Wizard.Views

    ''' <summary>
    ''' Wizard step listing an outline with "all items" or "only the checked items". BeforeAdd
    ''' passes on each node's BeforeAdd while the outline is built; a handler may cancel the node.
    ''' </summary>
    Public Class NodeSelectionView
        Inherits WizardStepView

        Public Event BeforeAdd(ByVal sender As Object, ByVal e As Renvetro.Data.OutlineFactoryEventArgs)

        Public ReadOnly NodeSelector As New Renvetro.Outline.NodeSelector With {.Dock = DockStyle.Fill}

        Public Sub New()
            Title = "Select Items"
            Controls.Add(NodeSelector)
            AddHandler NodeSelector.SimpleOutline.BeforeAdd, AddressOf OnBeforeAdd
        End Sub

        Public Sub Init(ByVal ContentModel As Renvetro.Data.ContentModel, ByVal DataItemInfo As Renvetro.Document.DataItemInfo, ByVal OutlineID As String)
            NodeSelector.Init(ContentModel, DataItemInfo, OutlineID)
        End Sub

        Private Sub OnBeforeAdd(ByVal sender As Object, ByVal e As Renvetro.Data.OutlineFactoryEventArgs)
            RaiseEvent BeforeAdd(sender, e)
        End Sub
    End Class

End Namespace
