''' <summary>
''' Shows the symbol chart over the installed fonts and pastes the chosen symbol as a FONT element.
''' </summary>
<CLSCompliant(False)> _
Public Class WebBrowserInsertSymbolCommand
    Inherits WebBrowserPasteHTMLCommand

    Public Sub New(ByVal id As String, ByVal webBrowser As System.Windows.Forms.WebBrowser)
        MyBase.New(id, webBrowser)
    End Sub

    Public Overrides Sub Execute()
        Using dialog As New InsertSymbolDialog
            dialog.Initialize(FontFamily.Families)
            If dialog.ShowDialog() = DialogResult.OK Then
                Execute(dialog.GetSymbolHTML())
            End If
        End Using
    End Sub
End Class
