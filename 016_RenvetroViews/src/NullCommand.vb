''' <summary>
''' Provides a graceful failure for nonexisting commands
''' </summary>
''' <remarks></remarks>
Public Class NullCommand 
	  Implements ICommand

  Public Event AfterExecute(ByVal sender As Object) Implements ICommand.AfterExecute


  ''' <summary>
  ''' Keeps the requested ID, so a lookup of a missing command still reports which ID was asked for.
  ''' </summary>
  Public Sub New(ByVal id As String)
    _id = id
  End Sub

  Public Function Enabled() As Boolean Implements ICommand.Enabled
    ' Always false, so callers that check Enabled before acting skip the action.
    Return False
  End Function

  ''' <summary>
  ''' Returns the Boolean default, False, matching the parameterless overload.
  ''' </summary>
  Public Function Enabled(ByVal args As Object) As Boolean Implements ICommand.Enabled
  End Function

  ''' <summary>
  ''' Does nothing, so executing a command looked up by a missing ID has no effect.
  ''' </summary>
  Public Sub Execute() Implements ICommand.Execute
  End Sub

  Public Sub Execute(ByVal args As Object) Implements ICommand.Execute
  End Sub

  Private _id As String
  Public Property ID() As String Implements ICommand.ID
    Get
      Return _id
    End Get

    Set(ByVal value As String)
      _id = value
    End Set
  End Property

  Public Function State() As Boolean Implements ICommand.State
    Return False
  End Function

  Public Function Value() As Object Implements ICommand.Value
	Return Nothing
  End Function
End Class
