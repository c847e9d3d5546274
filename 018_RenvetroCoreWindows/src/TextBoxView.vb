' Wraps a WinForms text box so it can serve as an IView whose named edit commands act on that box.
' The constructor builds the command list once; cut and copy are checked against the current
' selection, undo against the box's own CanUndo, and navigation requests are ignored.
Partial Public Class TextBoxView
    Implements Views.IView

    Private TextBoxBase As System.Windows.Forms.TextBoxBase
    Public Event Navigate As Views.NavigateDelegate Implements Views.IView.Navigate
    Public Property Commands() As Views.CommandCollection Implements Views.IView.Commands

    Public Sub New(ByVal TextBoxBase As System.Windows.Forms.TextBoxBase)
        Me.TextBoxBase = TextBoxBase
        InitCommands()
    End Sub

    Public Sub NavigationHandler(ByVal Sender As Object, ByVal EventArgs As Views.NavigationEventArgs) Implements Views.IView.NavigationHandler
    End Sub

    Private Sub Delete()
        ' A selection is cleared as a whole; otherwise the single character after the caret is
        ' removed, so in "abcde" with the caret at 3 the "d" goes. At the end of the text nothing
        ' happens.
        If TextBoxBase.SelectionLength > 0 Then
            TextBoxBase.SelectedText = ""
        ElseIf TextBoxBase.SelectionStart < TextBoxBase.TextLength Then
            TextBoxBase.Select(TextBoxBase.SelectionStart, 1)
            TextBoxBase.SelectedText = ""
        End If
    End Sub

    ''' <summary>
    ''' The edit commands act on the wrapped text box.
    ''' </summary>
    Private Sub InitCommands()
        Commands = New Views.CommandCollection
        Commands.Add(New Views.CommandDelegator("cut", AddressOf IsSomethingSelected, AddressOf TextBoxBase.Cut))
        Commands.Add(New Views.CommandDelegator("copy", AddressOf IsSomethingSelected, AddressOf TextBoxBase.Copy))
        ' Paste, delete and selectAll are added with only a name and an action, without the
        ' availability check that cut, copy and undo get.
        Commands.Add(New Views.CommandDelegator("paste", AddressOf TextBoxBase.Paste))
        Commands.Add(New Views.CommandDelegator("delete", AddressOf Delete))
        Commands.Add(New Views.CommandDelegator("undo", AddressOf CanUndo, AddressOf TextBoxBase.Undo))
        Commands.Add(New Views.CommandDelegator("selectAll", AddressOf TextBoxBase.SelectAll))
    End Sub

    Private Function CanUndo() As Boolean
        Return TextBoxBase.CanUndo
    End Function

    Private Function IsSomethingSelected() As Boolean
        ' SelectedText is empty whenever the selection length is zero.
        Return Not String.IsNullOrEmpty(TextBoxBase.SelectedText)
    End Function
End Class
