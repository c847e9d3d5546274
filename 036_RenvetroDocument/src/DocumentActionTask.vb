''' <summary>
''' Pairs an action with its event arguments so that Go can run them later; any exception goes into
''' ex instead of escaping Go.
''' </summary>
Public Class DocumentActionTask
    Public Action As IDocumentAction
    Public e As DocumentEventArgs
    Public ex As Exception
    Public Sub New(ByVal Action As IDocumentAction, ByVal e As DocumentEventArgs)
        Me.Action = Action
        Me.e = e
    End Sub
    Public Sub New()
    End Sub
    Public Sub Go()
        Try
            Me.Action.Run(Me.e)
        Catch ex As Exception
            Me.ex = ex
        End Try
    End Sub
End Class
