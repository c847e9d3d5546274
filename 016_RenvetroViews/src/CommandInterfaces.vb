Imports System.Security.Permissions


''' <summary>
''' Used by CommandDelegator. The parameterless delegates and the args-taking delegates are wired
''' separately.
''' </summary>
Public Delegate Function EnabledDelegate() As Boolean
Public Delegate Function EnabledParamDelegate(ByVal args As Object) As Boolean
Public Delegate Sub ExecuteDelegate()
Public Delegate Sub ExecuteParamDelegate(ByVal args As Object)

''' <summary>
''' ID is the CommandCollection key, so it must be unique within a collection. It must not change
''' while the command is stored, or key lookups go stale.
''' </summary>
<CLSCompliant(True)> _
Public Interface ICommand

#Region "Events and Methods"

#Region "Properties"

  'The ID of the Executive
  'This ID will be used to fetch the command
  'from the CommandCollection associated with the View
  Property ID() As String

#End Region

#Region "Methods"
  'Enabled and Execute can have overloaded versions
  'that take an object parameter.
  'Used by views that can handle parmetrized commands.

  Function Enabled() As Boolean
  Function Enabled(ByVal args As Object) As Boolean

  Function State() As Boolean
  Function Value() As Object

  Sub Execute()
  Sub Execute(ByVal args As Object)

#End Region

#Region "Events"

  'Raised after the executive modifies the state of the business object
  Event AfterExecute(ByVal sender As Object)

#End Region

#End Region

End Interface
''' <summary>
''' Creates commands by ID and a starting CommandCollection.
''' </summary>
Public Interface ICommandFactory
  Function CreateCommand(ByVal commandID As String) As ICommand
  Function CreateDefaultCollection() As CommandCollection
End Interface
