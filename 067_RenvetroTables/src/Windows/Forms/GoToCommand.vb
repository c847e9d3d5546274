' Defines the event arguments and abstract base for a go-to command. The command holds a target
' named range and a dictionary of named ranges. OnGoToCommandEvent raises GoToCommandEvent with
' arguments that name the requested action and carry the command itself, so a handler can read the
' command's fields.
Imports System
Imports System.Collections.Generic

Namespace Windows.Forms
    <CLSCompliant(True)> _
    Public Class GoToCommandEventArgs
        Inherits System.EventArgs
        Public Enum GoToAction
            NavigateToNamedRange
            FilterNamedRanges
        End Enum
        ''' <summary>
        ''' Both fields are public and writable, so a handler can replace them after construction.
        ''' </summary>
        Public Action As GoToAction
        Public GoToCommand As GoToCommand
        Public Sub New(ByVal action As GoToAction, ByVal gotoCommand As GoToCommand)
            Me.Action = action
            Me.GoToCommand = gotoCommand
        End Sub
    End Class

    <CLSCompliant(True)> _
    Public MustInherit Class GoToCommand
        Implements Views.ICommand
        Public Event AfterExecute(ByVal sender As Object) Implements Views.ICommand.AfterExecute

        Public NamedRange As String
        ''' <summary>
        ''' Created with each instance, so it starts empty rather than Nothing; the default comparer
        ''' makes its keys case-sensitive.
        ''' </summary>
        Public NamedRanges As New Dictionary(Of String, String)

        Public MustOverride Function Enabled() As Boolean Implements Views.ICommand.Enabled

        Public MustOverride Function Enabled(ByVal args As Object) As Boolean Implements Views.ICommand.Enabled

        Public MustOverride Sub Execute() Implements Views.ICommand.Execute

        Public MustOverride Sub Execute(ByVal args As System.Object) Implements Views.ICommand.Execute

        Public MustOverride Property ID() As String Implements Views.ICommand.ID
        Public MustOverride Function State() As Boolean Implements Views.ICommand.State
        Public MustOverride Function Value() As Object Implements Views.ICommand.Value

        Public Event GoToCommandEvent(ByVal sender As System.Object, ByVal e As GoToCommandEventArgs)
        ''' <summary>
        ''' Not Overridable, unlike the On methods of the other command bases; attached handlers run
        ''' in the order they were added.
        ''' </summary>
        Public Sub OnGoToCommandEvent(ByVal sender As System.Object, ByVal e As GoToCommandEventArgs)
            RaiseEvent GoToCommandEvent(sender, e)
        End Sub
    End Class

End Namespace
