''' <summary>
''' Plain text window over an HTML source, with the simple text editor's Copy, Cut and Paste menu.
''' </summary>
Public Class RawHTMLDialog

    Public Sub New()
        InitializeComponent()
        ' The factory is used only for its simple menu, whose items are tagged "copy", "cut" and
        ' "paste"; the handler below matches those tags.
        Dim factory As New ContextMenuFactory
        uxHTML.ContextMenuStrip = factory.CreateSimpleTextEditorContextMenu()
        AddHandler uxHTML.ContextMenuStrip.ItemClicked, AddressOf ContextMenu_ItemClicked
    End Sub

    Public Property HTML() As String
        Get
            Return uxHTML.Text
        End Get
        Set(ByVal value As String)
            uxHTML.Text = value
        End Set
    End Property

    Private Sub ContextMenu_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        ' An item with any other Tag, or with none, matches no case and does nothing.
        Select Case CStr(e.ClickedItem.Tag)
            Case "copy"
                uxHTML.Copy()
            Case "cut"
                uxHTML.Cut()
            Case "paste"
                uxHTML.Paste()
        End Select
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Setting DialogResult to OK makes ShowDialog return OK. RawHTMLCommand.Execute checks
        ' that result before writing the edited HTML back.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
