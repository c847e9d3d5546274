Imports System.Windows.Forms
Imports Renvetro.Data
Imports Renvetro.Data.Windows.Forms
Imports Xunit

''' <summary>
''' Shares the collection with the other window tests, so they never run alongside it.
''' </summary>
<Collection("Wizard windows")>
Public Class NotesCommandTests

    ' Runs the command and, once its dialog is up, hands the dialog to answer.
    Private Shared Sub ExecuteAnswering(ByVal command As NotesCommand, ByVal answer As Action(Of NotesDialog))
        ' A Windows Forms timer ticks on this thread's message loop, so its tick can run while
        ' Execute is still showing the dialog.
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   ' The timer is stopped on the first tick, so the answer runs
                                   ' only once.
                                   timer.Stop()
                                   ' Single throws unless exactly one NotesDialog is open.
                                   answer(Application.OpenForms.OfType(Of NotesDialog).Single)
                               End Sub
        timer.Start()
        command.Execute()
    End Sub

    <Fact>
    Public Sub NotesDialogOpensOnTheItemsNoteAndCancelKeepsItWithItsImage()
        ' The note refers to an image by id, and its Blobs hold one three-byte png blob. This lets
        ' the test check that Cancel leaves both the text and the image data unchanged.
        Dim notes As New TextImagesEmbedded("<P>Logo <IMG id=RENVETRO://1></P>")
        notes.Blobs = New BlobItemCollection
        notes.Blobs.Add(New BlobItem With {.Data = New Byte() {1, 2, 3}, .Extension = "png"})
        Dim item As New Renvetro.Data.Fenbetix.TextItem With {.Notes = notes}
        Dim command As New NotesCommand("notes")
        Dim saved As Boolean
        ' The flag is set only if the command raises Save, which Cancel must not do.
        AddHandler command.Save, Sub(s, e) saved = True

        Dim editor As NotesEditor = Nothing
        command.Item = item
        ExecuteAnswering(command, Sub(dialog)
                                      ' The editor is captured before the dialog is cancelled, so
                                      ' it can be checked after the dialog closes.
                                      editor = CType(dialog.Controls.Find("NotesEditor1", True)(0), NotesEditor)
                                      CType(dialog.Controls.Find("Cancel_Button", True)(0), Button).PerformClick()
                                  End Sub)
        ' The editor was built with the spelling part's command, set to check only the note.
        Assert.Same(notes, editor.Notes)
        Dim spellcheck = CType(editor.Controls.Find("TextEditor1", True)(0), ValnoLix.WebBrowser.Windows.Forms.TextEditor).Commands("spellcheck")
        Assert.False(CType(spellcheck, Renvetro.Spellcheck.RS.SpellcheckCommand).UseSpellCheckAllItemsDialog)
        Assert.False(saved)
        Assert.Same(notes, item.Notes)
        Assert.Equal("<P>Logo <IMG id=RENVETRO://1></P>", item.Notes.Text)
        ' The blob bytes are compared by value: 1, 2, 3.
        Assert.Equal(New Byte() {1, 2, 3}, item.Notes.Blobs(0).Data)

        ' An item without notes gets an empty note before the dialog opens.
        Dim bare As New Renvetro.Data.Fenbetix.TextItem
        ' The same command is reused with an item whose Notes is Nothing.
        command.Item = bare
        ExecuteAnswering(command, Sub(dialog) CType(dialog.Controls.Find("Cancel_Button", True)(0), Button).PerformClick())
        Assert.NotNull(bare.Notes)
    End Sub

End Class
