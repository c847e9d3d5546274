''' <summary>
''' Zooms a WinForms WebBrowser by writing a stored zoom string, initially "100%", into the loaded
''' page's body style through the MSHTML DOM. Execute with an argument stores that string, sets the
''' browser's Tag to "dirty" and applies it. Execute without an argument reapplies the stored
''' string.
''' </summary>
Public Class WebBrowserZoomCommand
    Inherits WebBrowserCommand
    Private _value As String

    Public Sub New(ByVal id As String, ByVal webBrowserCommandId As String, ByVal webBrowser As System.Windows.Forms.WebBrowser)
        MyBase.New(id, webBrowserCommandId, webBrowser)
        _value = "100%"
    End Sub

    Public Overrides Function Enabled() As Boolean
        Return True
    End Function

    Public Overrides Sub Execute(ByVal args As Object)
        WebBrowser.Tag = "dirty"
        _value = CStr(args)
        ApplyZoomValue()
    End Sub

    Public Overrides Sub Execute()
        ApplyZoomValue()
    End Sub

    Private Sub ApplyZoomValue()
        Dim doc As System.Windows.Forms.HtmlDocument = WebBrowser.Document
        ' With no document loaded nothing is applied, but the stored value stays for a later
        ' Execute().
        If doc Is Nothing Then Return
        Dim doc2 As mshtml.IHTMLDocument2 = CType(WebBrowser.Document.DomDocument, mshtml.IHTMLDocument2)

        Dim body As mshtml.HTMLBody = CType(doc2.body, mshtml.HTMLBody)
        ' Uses a late-bound call through CObj to set the style's zoom, for example to "150%".
        CObj(body.style).zoom = _value
    End Sub

    Public Overrides Function State() As Boolean
        Return False
    End Function

    Public Overrides Function Value() As Object
        Return _value
    End Function
End Class
