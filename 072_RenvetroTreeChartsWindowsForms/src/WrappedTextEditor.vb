Imports Renvetro.Data

''' <summary>
''' Edits the description of the selected tree chart node (its Text, with the pictures kept in its
''' Blobs) in the HTML text editor, under a caption with the node's title. Edits are saved to
''' the node before another node is shown.
''' </summary>
Public Class WrappedTextEditor
    Inherits System.Windows.Forms.UserControl
    Implements ITreeChartTextEditor

    Public Event SaveSelectedItem(ByVal sender As Object) Implements ITreeChartTextEditor.SaveSelectedItem

    Private _selectedItem As TreeChartNode
    Private WithEvents _textEditor As New Global.ValnoLix.WebBrowser.Windows.Forms.TextEditor
    Private _titleLabel As New Label
    Private _toolStripController As Renvetro.Editor.Windows.Forms.ToolStripController

    Public Sub New()
        _titleLabel.Dock = DockStyle.Top
        _titleLabel.Font = New Font(_titleLabel.Font, FontStyle.Bold)
        Dim container As New ToolStripContainer
        container.Dock = DockStyle.Fill
        _textEditor.Dock = DockStyle.Fill
        container.ContentPanel.Controls.Add(_textEditor)

        ' The editor's own toolbars and context menu, as the notes editor has them.
        Dim toolStrips As List(Of ToolStrip) = New Global.ValnoLix.Windows.Forms.ToolStripFactory().GetDefaultToolStrips()
        Dim menus As List(Of ContextMenuStrip) = New Global.ValnoLix.Windows.Forms.ContextMenuFactory().GetDefaultContextMenus()
        _textEditor.ContextMenuStrip = menus(0)
        _toolStripController = New Renvetro.Editor.Windows.Forms.ToolStripController(_textEditor.Commands, toolStrips, menus)
        For Each ts As ToolStrip In toolStrips
            container.TopToolStripPanel.Controls.Add(ts)
        Next
        AddHandler _textEditor.SelectionChange, AddressOf _toolStripController.NotifySelectionChange

        Controls.Add(container)
        Controls.Add(_titleLabel)
    End Sub

    Public Property Title() As String
        Get
            Return _titleLabel.Text
        End Get
        Set(ByVal value As String)
            _titleLabel.Text = value
        End Set
    End Property

    Public Property SelectedItem() As TreeChartNode Implements ITreeChartTextEditor.SelectedItem
        Get
            Return _selectedItem
        End Get
        Set(ByVal value As TreeChartNode)
            If IsDirty AndAlso _selectedItem IsNot Nothing Then Save()
            _selectedItem = value
            If value Is Nothing Then
                Title = ""
                _textEditor.BodyInnerHTML = ""
            Else
                Title = value.Title
                _textEditor.BodyInnerHTML = If(value.Text, "")
            End If
            IsDirty = False
        End Set
    End Property

    Public Property IsDirty() As Boolean Implements ITreeChartTextEditor.IsDirty
        Get
            Return _textEditor.IsDirty
        End Get
        Set(ByVal value As Boolean)
            _textEditor.IsDirty = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the editor's HTML into the node's Text and its pictures into the node's Blobs.
    ''' </summary>
    Public Sub Save() Implements ITreeChartTextEditor.Save
        If _selectedItem Is Nothing Then Return
        If _textEditor.Document IsNot Nothing Then
            If _selectedItem.Blobs Is Nothing Then _selectedItem.Blobs = New BlobItemCollection
            Global.ValnoLix.Windows.Forms.HTMLHelper.SaveImagesToBlobItemCollection(_textEditor.Document.GetElementsByTagName("IMG"), _selectedItem.Blobs)
        End If
        _selectedItem.Text = _textEditor.BodyInnerHTML
        IsDirty = False
        RaiseEvent SaveSelectedItem(Me)
    End Sub

    ''' <summary>
    ''' The node's stored pictures are written out and the loaded IMG elements pointed at them.
    ''' </summary>
    Private Sub _textEditor_Navigated(ByVal sender As Object) Handles _textEditor.Navigated
        If _selectedItem IsNot Nothing AndAlso _selectedItem.Blobs IsNot Nothing AndAlso _selectedItem.Blobs.Count > 0 AndAlso _textEditor.Document IsNot Nothing Then
            Global.ValnoLix.Windows.Forms.HTMLHelper.UpdateImagesSrcAttribute(_textEditor.Document.GetElementsByTagName("IMG"), _selectedItem.Blobs.WriteFiles)
        End If
    End Sub

End Class
