''' <summary>
''' Example pairs a key and title with HtmlContent; Examples lists them.
''' </summary>
<System.ComponentModel.DefaultProperty("Content")> _
Public Class Example

    Public SampleKey As String

    Public SampleTitle As String

    Public Content As Renvetro.HtmlContent.HtmlContent

End Class

Public Class Examples

    Inherits List(Of Example)

End Class
