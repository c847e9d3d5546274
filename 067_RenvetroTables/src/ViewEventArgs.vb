''' <summary>
''' Event data holding one public flag, IsViewWiredUp, which starts False and handlers may set.
''' </summary>
<CLSCompliant(True)> _
Public Class ViewEventArgs
    Inherits EventArgs
    Public IsViewWiredUp As Boolean = False
End Class
