' Wizard page that lets the user export either all items of the given data types or only the ones
' they check. Init collects matching nodes at any depth from a supplied outline or the document's
' current outline, then hands them to the outline control. If nothing matches, AllowAdvance
' switches the page to a warning, and the Advancing handler refuses to move on. SelectedItems is
' rebuilt from the checked nodes on each read, and the radio buttons decide whether the outline
' can be edited.
Imports System.Windows.Forms
Imports RENVETRO.Document
Imports RENVETRO.Outline
Imports RENVETRO.Data
Imports RENVETRO.Wizard

Public Class ItemOfTypeSelection

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public ReadOnly Property SelectedItems() As IOutlineNodeCollection
        Get
            ' This does not look at AllItems, so it reflects whatever is checked even when the
            ' all-items option is chosen.
            Return Me.SimpleOutline.OutlineNodes.CreateOutlineFromCheckedNodes
        End Get
    End Property

    ''' <summary>
    ''' Defaults to True so the page can advance before Init has run.
    ''' </summary>
    Private _AllowAdvance As Boolean = True
    Public Property AllowAdvance() As Boolean
        Get
            Return _AllowAdvance
        End Get
        Set(ByVal value As Boolean)
            _AllowAdvance = value

            ' The two branches are exact mirrors: either the warning shows alone, or the choice
            ' controls show without it.
            If Not _AllowAdvance Then
                Me.LabelWarning.Visible = True
                Me.RadioButtonAllItems.Visible = False
                Me.RadioButtonSelectedItems.Visible = False
                Me.SimpleOutline.Visible = False
            Else
                Me.LabelWarning.Visible = False
                Me.RadioButtonAllItems.Visible = True
                Me.RadioButtonSelectedItems.Visible = True
                Me.SimpleOutline.Visible = True
            End If
        End Set
    End Property

    Public Property AllItems() As Boolean
        Get
            Return Me.RadioButtonAllItems.Checked
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me.RadioButtonAllItems.Checked = True
            Else
                Me.RadioButtonSelectedItems.Checked = True
            End If

        End Set
    End Property

    ''' <summary>
    ''' A non-Nothing Outline takes precedence over Document.CurrentOutline. DataTypeIds are
    ''' compared with each node's DataGroup.ID.
    ''' </summary>
    Public Sub Init(ByVal Document As Renvetro.Document.IDocument, ByVal Outline As RENVETRO.Data.IOutlineNodeCollection, ByVal ParamArray DataTypeIds() As String)

        Dim Nodes As IOutlineNodeCollection

        If Not Outline Is Nothing Then
            Nodes = Outline
        Else
            Nodes = Document.CurrentOutline
        End If

        Dim NewOutline As New OutlineNodeCollection(Of OutlineNode)
        GatherNodesOfType(Nodes, NewOutline, DataTypeIds)

        ' With no matching nodes, the outline control is left uninitialized and only the warning
        ' is shown.
        If NewOutline.Count = 0 Then
            Me.AllowAdvance = False
        Else
            Me.AllowAdvance = True
            Me.ImageList.Images.Clear()
            If Document.DataItemInfo IsNot Nothing Then
                ' Because of Exit For, at most one image is added: the first data type, in
                ' DataTypes order, whose ID is requested. With IDs "A" and "B", only one of them
                ' gets an image.
                For Each dt As DataType In Document.DataItemInfo.DataTypes
                    If Array.IndexOf(Of String)(DataTypeIds, dt.Id) >= 0 Then
                        Me.ImageList.Images.Add(dt.Id, dt.SmallImage)
                        Exit For
                    End If
                Next
            End If
            Me.SimpleOutline.Init(Document.ContentModel, NewOutline)
        End If

    End Sub

    Private Sub GatherNodesOfType(ByVal OutlineNodes As RENVETRO.Data.IOutlineNodeCollection, ByVal NewNodes As RENVETRO.Data.IOutlineNodeCollection, ByVal ParamArray DataTypeIds() As String)


        Dim orgnode As IOutlineNode
        For Each orgnode In OutlineNodes
            ' An empty DataTypeIds never matches, so the result stays empty and advancing is
            ' blocked.
            If Array.IndexOf(Of String)(DataTypeIds, orgnode.DataGroup.ID) >= 0 Then
                NewNodes.Add(orgnode)
            End If
            ' The search recurses into children even when the parent matched, so a node and its
            ' matching descendants are both added, parent first.
            GatherNodesOfType(orgnode.Nodes, NewNodes, DataTypeIds)
        Next
    End Sub

    Private Sub ItemOfTypeSelection_Advancing(ByVal sender As Object, ByVal CancelEventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Advancing
        If Not Me._AllowAdvance Then
            MessageBox.Show("You cannot continue with the export. No items are available.", Me.Title)
            CancelEventArgs.Cancel = True
        End If
    End Sub

    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonAllItems.CheckedChanged, RadioButtonSelectedItems.CheckedChanged
        ' The outline can only be edited while the selected-items option is chosen.
        Me.SimpleOutline.Enabled = Not Me.RadioButtonAllItems.Checked
    End Sub
End Class
