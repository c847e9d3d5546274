''' <summary>
''' Pastes the HTML given as args over the current selection.
''' </summary>
<CLSCompliant(False)> _
Public Class WebBrowserPasteHTMLCommand
    Inherits WebBrowserCommand

    Public Sub New(ByVal id As String, ByVal webBrowser As System.Windows.Forms.WebBrowser)
        MyBase.New(id, "Paste", webBrowser)
    End Sub

    Public Overrides Function Enabled() As Boolean
        Return DomDocument IsNot Nothing
    End Function

    Public Overrides Sub Execute(ByVal args As Object)
        Dim html As String = CStr(args)
        ' CStr turns a Nothing args into Nothing, so missing or empty HTML returns here without
        ' marking the document dirty.
        If String.IsNullOrEmpty(html) OrElse DomDocument Is Nothing Then Return

        Dim doc As mshtml.IHTMLDocument2 = DomDocument
        ' When the selection is a control selection rather than text, createRange gives no text
        ' range, the cast yields Nothing and nothing is pasted.
        Dim range As mshtml.IHTMLTxtRange = TryCast(doc.selection.createRange(), mshtml.IHTMLTxtRange)
        If range Is Nothing Then Return
        range.pasteHTML(html)
        WebBrowser.Tag = "dirty"
        OnAfterExecute(Me)
    End Sub
End Class
