Imports Renvetro.Tables
Imports Renvetro.Tables.Definitions
Imports Renvetro.Tables.Windows.Forms

Namespace Renvetro.Core.Editor.Tables

Partial Public Class TableEditorController

    ''' <summary>
    ''' The Go To command first asks for its list of names, which is cut to the names of ready
    ''' tables, and then for the name chosen, which is shown.
    ''' </summary>
    Private Sub NotifyGoToCommandEvent(ByVal sender As Object, ByVal e As GoToCommandEventArgs)
        Select Case e.Action
            Case GoToCommandEventArgs.GoToAction.FilterNamedRanges
                If e.GoToCommand.NamedRanges IsNot Nothing Then e.GoToCommand.NamedRanges = FilterNamedRanges(e.GoToCommand.NamedRanges)
            Case GoToCommandEventArgs.GoToAction.NavigateToNamedRange
                GoToNamedRange(e.GoToCommand.NamedRange)
        End Select
    End Sub

    ''' <summary>
    ''' Formula backstep: shows the name or cell that the formula refers to.
    ''' </summary>
    Private Sub NotifyFormulaBackstepCommand(ByVal sender As Object, ByVal e As EventArgs)
        GoToNamedRange(CType(sender, FormulaBackstepCommand).GoToRangeReference)
    End Sub

    ''' <summary>
    ''' Formula backstep: goes back to the table and the place where the backstep started.
    ''' </summary>
    Private Sub NotifyDisplayOriginalTable(ByVal sender As Object, ByVal e As EventArgs)
        Dim command As FormulaBackstepCommand = CType(sender, FormulaBackstepCommand)
        If Not String.IsNullOrEmpty(command.OriginalTableID) Then DisplayTableView(command.OriginalTableID, Nothing)
        If command.OriginalTableDefinitionViewState IsNot Nothing Then
            CType(Me.EditorView, ISpreadsheetView).SetTableDefinitionViewState(command.OriginalTableDefinitionViewState)
        End If
    End Sub

    ''' <summary>
    ''' Shows the first table that holds the name, with the name selected. A name that lies in the
    ''' table shown, or a plain cell reference, is selected where it is.
    ''' </summary>
    Private Sub GoToNamedRange(ByVal name As String)
        If String.IsNullOrEmpty(name) Then Return
        Dim view As ISpreadsheetView = CType(Me.EditorView, ISpreadsheetView)
        Dim current As TableDefinition = view.LastTableDefinition
        If (current Is Nothing OrElse Not current.ContainsNamedRange(Me._displayTable, name)) AndAlso Me.TableDefinitions IsNot Nothing Then
            For Each tableDef As TableDefinition In Me.TableDefinitions
                If tableDef.ContainsNamedRange(Me._displayTable, name) Then
                    Me.Save()
                    DisplayTableView(tableDef.ID, tableDef)
                    Exit For
                End If
            Next
        End If
        Dim state As ITableDefinitionViewState = view.GetTableDefinitionViewState()
        state.Address = name
        view.SetTableDefinitionViewState(state)
    End Sub

End Class
End Namespace
