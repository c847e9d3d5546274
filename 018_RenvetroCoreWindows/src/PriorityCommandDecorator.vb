' Presents two commands as one, with Command1 taking priority. The pair counts as enabled when
' either command is, and Execute and Value go to Command1 when it is enabled and otherwise to
' Command2. ID reads and writes only Command1, and State is true when either command's State is.
Imports Renvetro.Views
Public Class PriorityCommandDecorator
    Implements ICommand

    Private Command1 As ICommand
    Private Command2 As ICommand

    Public Sub New(ByVal Command1 As ICommand, ByVal Command2 As ICommand)
        Me.Command1 = Command1
        Me.Command2 = Command2
    End Sub

    Public Function Enabled() As Boolean Implements Views.ICommand.Enabled
        ' Returns False only when both are disabled. For example, with Command1 off and Command2
        ' on the result is True, and Execute would then run Command2.
        If Not Command1.Enabled AndAlso Not Command2.Enabled Then Return False
        Return True
    End Function

    Public Function Enabled(ByVal args As Object) As Boolean Implements Views.ICommand.Enabled
        If Not Command1.Enabled(args) AndAlso Not Command2.Enabled(args) Then Return False
        Return True
    End Function

    Public Sub Execute() Implements Views.ICommand.Execute
        If Command1.Enabled Then
            Command1.Execute()
        ElseIf Command2.Enabled Then
            Command2.Execute()
        End If
    End Sub

    Public Sub Execute(ByVal args As Object) Implements Views.ICommand.Execute
        If Command1.Enabled(args) Then
            Command1.Execute(args)
        ElseIf Command2.Enabled(args) Then
            Command2.Execute(args)
        End If
    End Sub

    Public Property ID() As String Implements Views.ICommand.ID
        Get
            Return Command1.ID
        End Get
        Set(ByVal Value As String)
            Command1.ID = Value
        End Set
    End Property

    Public Function State() As Boolean Implements Views.ICommand.State
        ' Or rather than OrElse, so both State calls always run.
        Return Command1.State Or Command2.State
    End Function

    Public Function Value() As Object Implements Views.ICommand.Value
        ' Picks the source with the parameterless Enabled check and returns Nothing when neither
        ' is enabled.
        If Command1.Enabled Then
            Return Command1.Value
        ElseIf Command2.Enabled Then
            Return Command2.Value
        End If
        Return Nothing
    End Function

    Public Event AfterExecute(ByVal sender As Object) Implements Views.ICommand.AfterExecute
End Class
