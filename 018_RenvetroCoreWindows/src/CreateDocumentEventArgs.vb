''' <summary>
''' Event data carrying the Template a new document is to be created from.
''' </summary>
Public Class CreateDocumentEventArgs
    Inherits EventArgs

    Public Template As Template

    Public Sub New(ByVal Template As Template)
        Me.Template = Template
    End Sub

End Class
