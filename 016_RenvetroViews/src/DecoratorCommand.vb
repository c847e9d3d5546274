Imports System

''' <summary>
''' The is an abstract composite command, allowing new commands to be added to a collection
''' but only sharing some of the functionality of an existing command
''' most likely the State or Value method.
''' </summary>
''' <remarks></remarks>
Public Class DecoratorCommand
  Implements ICommand
  ''' <summary>
  ''' This event is separate from the wrapped command's event and is not relayed from it.
  ''' </summary>
  Public Event AfterExecute(ByVal sender As Object) Implements ICommand.AfterExecute
    Private Command As ICommand

    ''' <summary>
    ''' Everything except ID goes to the wrapped command, so the same behaviour can be stored under
    ''' another key.
    ''' </summary>
    Public Sub New(ByVal Command As ICommand, ByVal NewId As String)
        Me.Command = Command
        _ID = NewId
    End Sub
    Public Function Enabled() As Boolean Implements ICommand.Enabled
        ' Every member uses Command, so it must not be Nothing.
        Return Command.Enabled
    End Function

    Public Function Enabled(ByVal args As Object) As Boolean Implements ICommand.Enabled
        Return Command.Enabled(args)
    End Function

    Public Sub Execute() Implements ICommand.Execute
        Command.Execute()
    End Sub

    Public Sub Execute(ByVal args As Object) Implements ICommand.Execute
        Command.Execute(args)
    End Sub

    Private _ID As String
    Public Property ID() As String Implements ICommand.ID
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
        End Set
    End Property

    Public Function State() As Boolean Implements ICommand.State
        Return Command.State
    End Function

    Public Function Value() As Object Implements ICommand.Value
        Return Command.Value
    End Function

    ''' <summary>
    ''' The signature fits standard control events such as Click, so this can run the parameterless
    ''' Execute directly.
    ''' </summary>
    Public Sub OnExecute(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Execute()
    End Sub

End Class
