''' <summary>
''' Text colour: without args a colour dialog asks for it; args is an HTML colour such as "#FF0000".
''' </summary>
<CLSCompliant(False)> _
Public Class WebBrowserColorCommand
    Inherits WebBrowserCommand

    Public Sub New(ByVal id As String, ByVal webBrowser As System.Windows.Forms.WebBrowser)
        MyBase.New(id, "ForeColor", webBrowser)
    End Sub

    Public Overrides Sub Execute()
        Using dialog As New ColorDialog
            If dialog.ShowDialog() = DialogResult.OK Then
                Execute(ColorTranslator.ToHtml(dialog.Color))
            End If
        End Using
    End Sub
End Class
