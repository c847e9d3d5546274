' Delayed action that shows a message box with its Text and Title when run; DocumentObserver runs
' these after conversion finishes.
Imports Renvetro.Fact
Imports Renvetro.Data

Public Class FinishLoad_PromptUser
    Implements IDelayedInstructionAction

    Public Text As String
    Public Title As String

    Public Sub New()

    End Sub

    Public Sub New(ByVal Title As String, _
                   ByVal Text As String)
        Me.Title = Title
        Me.Text = Text

    End Sub

    Public Sub Go() Implements IDelayedInstructionAction.Go
        System.Windows.Forms.MessageBox.Show(Me.Text, Me.Title)

    End Sub
End Class
