' Builds the editor's default set of commands by asking a subclass to turn each string ID into an
' ICommand and gathering the results into one CommandCollection. CreateDefaultCollection holds the
' fixed list and order of IDs. CreateCommand is the single point a subclass must supply, and it is
' called once for each ID, in the order listed. The IDs are plain strings such as "bold" or
' "alignLeft", and the toolbar factory uses these same strings when it builds its buttons and
' combo boxes.
Imports Renvetro.Views

Public MustInherit Class CommandFactory
    Implements ICommandFactory


    Public Function CreateDefaultCollection() As CommandCollection Implements ICommandFactory.CreateDefaultCollection
        ' The collection is filled in the order of the calls below, starting with unselect, so
        ' anything that walks it sees the commands in that order.
        Dim commands As New CommandCollection
        ' The first exception ends the loading and is passed on to the caller, so no
        ' partial collection is returned.
        Try
            commands.Add(CreateCommand("unselect"))

            'edit commands
            commands.Add(CreateCommand("copy"))
            commands.Add(CreateCommand("cut"))
            commands.Add(CreateCommand("paste"))
            commands.Add(CreateCommand("pasteSpecial"))
            commands.Add(CreateCommand("pasteHTML"))

            commands.Add(CreateCommand("undo"))
            commands.Add(CreateCommand("redo"))

            commands.Add(CreateCommand("insertImage"))
            commands.Add(CreateCommand("editTable"))
            commands.Add(CreateCommand("insertTable"))
            commands.Add(CreateCommand("insertColumn"))
            commands.Add(CreateCommand("insertRow"))
            commands.Add(CreateCommand("deleteColumn"))
            commands.Add(CreateCommand("deleteRow"))
            commands.Add(CreateCommand("insertHyperlink"))

            commands.Add(CreateCommand("bold"))
            commands.Add(CreateCommand("underline"))
            commands.Add(CreateCommand("italic"))
            commands.Add(CreateCommand("fontName"))
            commands.Add(CreateCommand("fontSize"))

            commands.Add(CreateCommand("thesaurus"))
            commands.Add(CreateCommand("zoom"))
            commands.Add(CreateCommand("spellcheck"))

            commands.Add(CreateCommand("find"))
            commands.Add(CreateCommand("findAndReplace"))

            commands.Add(CreateCommand("color"))

            commands.Add(CreateCommand("numbering"))
            commands.Add(CreateCommand("bullets"))
            commands.Add(CreateCommand("decreaseIndent"))
            commands.Add(CreateCommand("increaseIndent"))

            commands.Add(CreateCommand("alignLeft"))
            commands.Add(CreateCommand("alignCenter"))
            commands.Add(CreateCommand("alignRight"))

            commands.Add(CreateCommand("formatParagraph"))
            commands.Add(CreateCommand("font"))
            commands.Add(CreateCommand("superscript"))
            commands.Add(CreateCommand("insertSymbol"))

        Catch ex As Exception
            ' Throw with no argument rethrows the caught exception itself, so the caller sees the
            ' original stack trace and not one starting here.
            Throw
        End Try
        Return commands
    End Function

    ''' <summary>
    ''' A subclass maps each ID to a command object. The IDs listed above are the same strings that
    ''' ToolStripFactory passes as command IDs for its buttons and stores in the Tag of its combo
    ''' boxes.
    ''' </summary>
    Public MustOverride Function CreateCommand(ByVal commandID As String) As ICommand Implements ICommandFactory.CreateCommand

End Class
