''' <summary>
''' Calls save on the current view when the command is executed.
''' </summary>
''' <remarks></remarks>
Public Class SaveViewCommandDecorator
    Implements Views.ICommand

    ''' <summary>
    ''' The wrapped command; every ICommand member below is passed through to it.
    ''' </summary>
    Dim Command As Renvetro.Views.ICommand
    Dim Desktop As Renvetro.Core.Windows.IDesktop

    Public Sub New(ByVal Command As Renvetro.Views.ICommand, ByVal Desktop As Renvetro.Core.Windows.IDesktop)
        Me.Command = Command
        Me.Desktop = Desktop
    End Sub

    Public Function Enabled() As Boolean Implements Views.ICommand.Enabled
        Return Command.Enabled()
    End Function

    Public Function Enabled(ByVal args As Object) As Boolean Implements Views.ICommand.Enabled
        Return Command.Enabled(args)
    End Function

    ''' <summary>
    ''' Only views that implement IEditableView are saved; any other current view is left as is. The
    ''' save runs before the wrapped command, so the command works on saved data.
    ''' </summary>
    Private Sub SaveCurrentView()
        If TypeOf Desktop.CurrentView Is Views.IEditableView Then
            CType(Desktop.CurrentView, Views.IEditableView).Save()
        End If
    End Sub

    ''' <summary>
    ''' AfterExecute is raised by this decorator with itself as sender, after the wrapped command
    ''' returns.
    ''' </summary>
    Public Sub Execute() Implements Views.ICommand.Execute
        SaveCurrentView()
        Command.Execute()
        RaiseEvent AfterExecute(Me)
    End Sub

    Public Sub Execute(ByVal args As Object) Implements Views.ICommand.Execute
        SaveCurrentView()
        Command.Execute(args)
        RaiseEvent AfterExecute(Me)
    End Sub

    Public Property ID() As String Implements Views.ICommand.ID
        Get
            Return Command.ID
        End Get
        Set(ByVal value As String)
            Command.ID = value
        End Set
    End Property

    Public Function State() As Boolean Implements Views.ICommand.State
        Return Command.State
    End Function

    Public Function Value() As Object Implements Views.ICommand.Value
        Return Command.Value()
    End Function

    ''' <summary>
    ''' Raised only by this class's two Execute methods; the wrapped command's own AfterExecute is
    ''' not passed on.
    ''' </summary>
    Public Event AfterExecute(ByVal sender As Object) Implements Views.ICommand.AfterExecute

End Class
