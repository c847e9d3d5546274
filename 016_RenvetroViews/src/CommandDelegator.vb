''' <summary>
''' Implements a command by calling delegates passed to a constructor or assigned to its public
''' fields, so behavior can be registered without a new class. Both Execute overloads run their
''' delegate only when the parameterless Enabled check passes, and a missing Enabled delegate counts
''' as enabled. The parameterized Enabled calls its delegate directly, with no such default.
''' </summary>
Public Class CommandDelegator
  Implements ICommand

#Region "Private Fields"

  Private _Id As String
  Public EnabledHandler As EnabledDelegate
  Public ExecuteHandler As ExecuteDelegate
  Public EnabledParamHandler As EnabledParamDelegate
  Public ExecuteParamHandler As ExecuteParamDelegate
  Public Event AfterExecute(ByVal sender As Object) Implements ICommand.AfterExecute
#End Region

#Region "Constructors"

  Public Sub New(ByVal Id As String, _
    ByVal EnabledHandler As EnabledDelegate, _
    ByVal ExecuteHandler As ExecuteDelegate)
    _Id = Id
    Me.EnabledHandler = EnabledHandler
    Me.ExecuteHandler = ExecuteHandler
  End Sub

  Public Sub New(ByVal Id As String, ByVal ExecuteHandler As ExecuteDelegate)
    _Id = Id
    Me.ExecuteHandler = ExecuteHandler
  End Sub

  Public Sub New(ByVal Id As String)
    _Id = Id
  End Sub

#End Region

#Region "Methods"

  Public Function Enabled() As Boolean Implements ICommand.Enabled
    ' Short-circuits: with no Enabled delegate the command counts as enabled; otherwise the
    ' delegate decides.
    Return (EnabledHandler Is Nothing) OrElse EnabledHandler()
  End Function

  Public Sub Execute() Implements ICommand.Execute
    If Enabled() Then
      ExecuteHandler()
    End If
  End Sub

  ''' <summary>
  ''' The gate is the parameterless Enabled, not EnabledParamHandler; args pass straight to
  ''' ExecuteParamHandler.
  ''' </summary>
  Public Sub Execute(ByVal args As Object) Implements ICommand.Execute
    If Enabled() Then
      ExecuteParamHandler(args)
    End If
  End Sub

#End Region

  Public Property ID() As String Implements ICommand.ID
    Get
      Return _Id
    End Get
    Set(ByVal value As String)
      _Id = value
    End Set
  End Property

  Public Function State() As Boolean Implements ICommand.State
  End Function

  Public Function Value() As Object Implements ICommand.Value
    Return Nothing
  End Function

  Public Function Enabled(ByVal args As Object) As Boolean Implements ICommand.Enabled
    Return EnabledParamHandler(args)
  End Function
End Class
