' A sort command bound to a workbook view, exposing the command interface: an ID, queries for
' enabled state, toggle state and value, and two Execute entry points. The constructor stores the
' id, a view command identifier and the view.
Imports Renvetro.Views

Namespace Windows.Forms
    Public Class SortCommand
        Implements ICommand

        Private _id As String

        Private _workbookViewCommandId As String
        Private _workbookView As SpreadsheetGear.Windows.Forms.WorkbookView


        Public Event AfterExecute As ICommand.AfterExecuteEventHandler Implements ICommand.AfterExecute

        Public Sub New(ByVal id As String, ByVal workbookViewCommandId As String, ByVal workbookview As SpreadsheetGear.Windows.Forms.WorkbookView)
            _id = id
            _workbookViewCommandId = workbookViewCommandId
            _workbookView = workbookview
        End Sub

        ''' <summary>
        ''' Always reports disabled, so callers that check Enabled before executing will not run it.
        ''' </summary>
        Public Function Enabled() As Boolean Implements Views.ICommand.Enabled

            Return False

        End Function

        Public Function Enabled(ByVal args As Object) As Boolean Implements Views.ICommand.Enabled
        End Function

        Public Sub Execute() Implements Views.ICommand.Execute
            MsgBox("SortCommand not implemented")
        End Sub

        Public Sub Execute(ByVal args As Object) Implements Views.ICommand.Execute
            ' The argument is ignored, so both Execute overloads behave the same.
            Execute()
        End Sub

        Public Property ID() As String Implements Views.ICommand.ID
            Get
                Return _id
            End Get
            Set(ByVal Value As String)
                _id = Value
            End Set

        End Property

        ''' <summary>
        ''' State is always False and Value is always Nothing, so the command never shows as toggled
        ''' and carries no value.
        ''' </summary>
        Public Function State() As Boolean Implements Views.ICommand.State
            Return False
        End Function

        Public Function Value() As Object Implements Views.ICommand.Value
            Return Nothing
        End Function
    End Class

End Namespace
