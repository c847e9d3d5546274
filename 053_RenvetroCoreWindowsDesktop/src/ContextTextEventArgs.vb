''' <summary>
''' Holds a context id set at construction and ContextText, empty until assigned; InfoEntries is a
''' list of InfoEntryItem.
''' </summary>
Public Class ContextTextEventArgs
    Public ContextId As String
    Public ContextText As String = String.Empty

    Public Sub New(ByVal ContextId As String)
        Me.ContextId = ContextId

    End Sub
End Class

Public Class InfoEntries
    Inherits List(Of InfoEntryItem)


End Class
