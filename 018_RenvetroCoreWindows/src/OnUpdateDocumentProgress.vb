Imports Renvetro.Document

''' <summary>
''' Runs the configured document action against the stored document when the event fires, and,
''' unless ShowProgress is turned off, keeps a progress display open while it runs.
''' </summary>
Public Class OnUpdateDocumentProgress
    Implements Events.IEventHandler(Of EventArgs)

    Public Action As Document.IDocumentAction
    Public Document As Renvetro.Document.IDocument
    Public ShowProgress As Boolean = True
    Public Status As String = "Updating Document" & ControlChars.NewLine & _
        "Please wait..."

    Public Sub HandleEvent(ByVal Sender As Object, ByVal e As EventArgs) Implements Events.IEventHandler(Of EventArgs).HandleEvent
        ' The Finally block ends the progress even when the action throws. The null check covers
        ' ShowProgress = False.
        Dim prog As IProgress = Nothing
        If ShowProgress Then
            prog = New Progress
            prog.Start()
        End If
        Try
            ' The task gets the stored Document in new event args, so the incoming Sender and e
            ' are never passed to the action.
            Dim doctask As New DocumentActionTask(Action, New DocumentEventArgs(Document))
            doctask.Go()

        Finally
            If prog IsNot Nothing Then prog.Finish()
        End Try
    End Sub

End Class
