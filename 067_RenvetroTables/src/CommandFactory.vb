''' <summary>
''' Builds the standard set of spreadsheet commands for the views layer. A derived class supplies
''' CreateCommand, which maps a string ID to an ICommand. CreateDefaultCollection calls it once for
''' each fixed ID and adds each result to a new CommandCollection. The collection keeps the order of
''' the calls and is returned only after every creation has succeeded.
''' </summary>
Public MustInherit Class CommandFactory
    Implements Views.ICommandFactory

    ''' <summary>
    ''' Create the Command or Raises Error
    ''' </summary>
    ''' <param name="commandID">The Command ID Value</param>
    ''' <returns>ICommand</returns>
    ''' <remarks>
    ''' Create the Command or Raises Error
    ''' </remarks>
    Public MustOverride Function CreateCommand(ByVal commandID As String) As Renvetro.Views.ICommand Implements Views.ICommandFactory.CreateCommand

    ''' <summary>
    ''' Create the default CommandCollection
    ''' </summary>
    ''' <returns>CommandCollection</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function CreateDefaultCollection() As Views.CommandCollection Implements Views.ICommandFactory.CreateDefaultCollection
        Dim collection As New Views.CommandCollection
        ' One Try covers every Add: if CreateCommand throws, the error is passed on to the
        ' caller, so no partial collection is returned.
        Try
            ' Each ID is passed exactly as written, so an override must handle all 34 of these
            ' strings. The calls run top to bottom, so an exception on one leaves the later IDs
            ' uncreated.
            collection.Add(CreateCommand("copy"))
            collection.Add(CreateCommand("cut"))
            collection.Add(CreateCommand("delete"))
            collection.Add(CreateCommand("paste"))
            collection.Add(CreateCommand("pasteSpecial"))
            collection.Add(CreateCommand("undo"))
            collection.Add(CreateCommand("redo"))
            collection.Add(CreateCommand("insertFunction"))
            collection.Add(CreateCommand("currency"))
            collection.Add(CreateCommand("percent"))
            collection.Add(CreateCommand("formatCells"))

            collection.Add(CreateCommand("setPrintArea"))
            collection.Add(CreateCommand("showPrintArea"))
            collection.Add(CreateCommand("clearPrintArea"))
            collection.Add(CreateCommand("fillDown"))
            collection.Add(CreateCommand("fillRight"))
            collection.Add(CreateCommand("deleteColumns"))
            collection.Add(CreateCommand("deleteRows"))
            collection.Add(CreateCommand("goto"))
            collection.Add(CreateCommand("sort"))

            ' The formula reset and backstep commands form their own block, followed by the
            ' insertion, row, column and message-box commands. The blank lines only group the IDs
            ' and change nothing at run time.
            collection.Add(CreateCommand("formulaResetTable"))
            collection.Add(CreateCommand("formulaResetRow"))
            collection.Add(CreateCommand("formulaResetCell"))
            collection.Add(CreateCommand("formulaBackstep"))

            collection.Add(CreateCommand("insertRows"))
            collection.Add(CreateCommand("insertColumns"))

            collection.Add(CreateCommand("rowHeight"))
            collection.Add(CreateCommand("rowHide"))
            collection.Add(CreateCommand("rowUnhide"))

            collection.Add(CreateCommand("columnWidth"))
            collection.Add(CreateCommand("columnAutoFit"))
            collection.Add(CreateCommand("columnHide"))
            collection.Add(CreateCommand("columnUnhide"))

            collection.Add(CreateCommand("displayFormulaMessageBox"))

        Catch ex As Exception
            ' A bare Throw rethrows the caught exception with its original stack trace, unlike
            ' Throw ex.
            Throw
        End Try

        Return collection

    End Function

End Class
