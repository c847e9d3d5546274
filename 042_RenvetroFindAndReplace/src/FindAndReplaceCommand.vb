' Adds a find-and-replace dialog on top of the find command. The first Execute, while no dialog is
' set, opens the dialog modally and pre-fills it with the trimmed text selected in the web
' browser. When a dialog is already set, Execute defers to the base instead.
Imports Renvetro.Data

Public Class FindAndReplaceCommand
    Inherits FindCommand



    Public Sub New()

    End Sub

    Public Sub New(ByVal id As String, ByVal view As Object)
        Me.ID = id
        Me.View = view
    End Sub


    Public Overrides Sub ProcessNode(ByVal node As Data.IOutlineNode)
        MyBase.ProcessNode(node)
    End Sub

    Public Overrides Sub Execute()
        If Me.Dialog Is Nothing Then
            Me.Clear()
            Me.Dialog = New FindAndReplaceDialog
            Me.Dialog.Command = Me
            ' Any failure while reading the browser selection is swallowed, so the dialog still
            ' opens, just without pre-filled text.
            Try

                If WebBrowser Is Nothing = False Then

                    Dim range As mshtml.IHTMLTxtRange = Command.CommandVisitorBase.GetSelectedRange(Me.WebBrowser)

                    If range Is Nothing = False Then
                        Me.Dialog.FindText = range.text.Trim
                    End If

                End If

            Catch : End Try

            Dim shown As Object = Me.Dialog
            shown.ShowDialog()
            shown.Dispose()
        Else
            MyBase.Execute()
        End If
    End Sub

End Class
