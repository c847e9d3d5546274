Imports Renvetro.Views

''' <summary>
''' The HTML source view: shows the topic's stored HTML as plain text. Save is raised first so the
''' editor's pending changes reach Item; an edited source is written back to Item.Text and
''' MakeDirty is raised.
''' </summary>
Public Class RawHTMLCommand
    Implements ICommand

    Public Event MakeDirty(ByVal sender As Object)
    Public Event Save(ByVal sender As Object, ByVal e As EventArgs)
    Public Event AfterExecute(ByVal sender As Object) Implements ICommand.AfterExecute

    Private _id As String
    Private _item As Object

    Public Sub New(ByVal id As String)
        _id = id
    End Sub

    ''' <summary>
    ''' The topic shown; read and written late-bound through its Text property.
    ''' </summary>
    Public Property Item() As Object
        Get
            Return _item
        End Get
        Set(ByVal value As Object)
            _item = value
        End Set
    End Property

    Public Property ID() As String Implements ICommand.ID
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Function Enabled() As Boolean Implements ICommand.Enabled
        Return _item IsNot Nothing
    End Function

    Public Function Enabled(ByVal args As Object) As Boolean Implements ICommand.Enabled
        Return Enabled()
    End Function

    Public Sub Execute() Implements ICommand.Execute
        If _item Is Nothing Then Return
        RaiseEvent Save(Me, EventArgs.Empty)

        Using dialog As New RawHTMLDialog
            dialog.HTML = CStr(_item.Text)
            If dialog.ShowDialog() = DialogResult.OK Then
                Execute(dialog.HTML)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' args is the new HTML source. Item changes, and MakeDirty is raised, only when it differs.
    ''' </summary>
    Public Sub Execute(ByVal args As Object) Implements ICommand.Execute
        If _item Is Nothing OrElse args Is Nothing Then Return
        Dim html As String = CStr(args)
        If html <> CStr(_item.Text) Then
            _item.Text = html
            RaiseEvent MakeDirty(Me)
        End If
        RaiseEvent AfterExecute(Me)
    End Sub

    Public Function State() As Boolean Implements ICommand.State
        Return False
    End Function

    Public Function Value() As Object Implements ICommand.Value
        Return Nothing
    End Function
End Class
