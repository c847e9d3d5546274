''' <summary>
''' Modal window that FlashBrowser sizes, captions and loads a URL into.
''' </summary>
Public Class FlashBrowserWindow

End Class
