' A user control that lets the user pick either every node of an outline or only the checked ones,
' using two radio buttons and an embedded outline view. Init loads data type icons into the image
' list and hands the outline to SimpleOutline. SelectedItems then returns whichever set the radio
' buttons indicate.
Imports Renvetro.Data
Imports Renvetro.Document

Public Class NodeSelector

    Public Property AllItemsText() As String
        Get
            Return RadioButtonAllItems.Text
        End Get
        Set(Value As String)
            RadioButtonAllItems.Text = Value
        End Set
    End Property

    Public Property SelectedItemsText() As String
        Get
            Return RadioButtonSelectedItems.Text
        End Get
        Set(Value As String)
            RadioButtonSelectedItems.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the outline's own node collection when all items are chosen; otherwise it builds one
    ''' from the checked nodes each time it is read.
    ''' </summary>
    Public Overridable ReadOnly Property SelectedItems() As IOutlineNodeCollection
        Get
            If AllItems Then
                Return SimpleOutline.OutlineNodes
            Else
                Return SimpleOutline.OutlineNodes.CreateOutlineFromCheckedNodes
            End If
        End Get
    End Property

    Public Overridable Property AllItems() As Boolean
        Get
            Return RadioButtonAllItems.Checked
        End Get
        Set(Value As Boolean)
            ' False is expressed by checking the selected-items button rather than by unchecking
            ' the all-items one.
            If Value Then
                RadioButtonAllItems.Checked = True
            Else
                RadioButtonSelectedItems.Checked = True
            End If
        End Set
    End Property

    Public Overridable Sub Init(ContentModel As ContentModel, DataItemInfo As DataItemInfo, Outline As IOutlineNodeCollection)
        ' Clearing first keeps icons from a previous Init call from lingering; when DataItemInfo
        ' is Nothing the list stays empty.
        ImageList.Images.Clear()
        If DataItemInfo IsNot Nothing Then
            For Each DataType As DataType In DataItemInfo.DataTypes
                ' Icons are keyed by data type id.
                ImageList.Images.Add(DataType.Id, DataType.SmallImage)
            Next
        End If
        SimpleOutline.Init(ContentModel, Outline)
    End Sub

    Public Overridable Sub Init(ContentModel As ContentModel, DataItemInfo As DataItemInfo, OutlineID As String)
        Init(ContentModel, DataItemInfo, ContentModel.OutlineGroups(OutlineID))
    End Sub

    Public Sub Init(Document As Document.IDocument, Optional Outline As IOutlineNodeCollection = Nothing)
        If Outline IsNot Nothing Then
            Init(Document.ContentModel, Document.DataItemInfo, Outline)
        Else
            ' Falls back to the document's current outline when no outline is passed.
            Init(Document.ContentModel, Document.DataItemInfo, Document.CurrentOutline)
        End If
    End Sub

    Private Sub RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonAllItems.CheckedChanged, RadioButtonSelectedItems.CheckedChanged
        ' The outline view is enabled only while the selected-items option applies.
        SimpleOutline.Enabled = Not RadioButtonAllItems.Checked
    End Sub
End Class
