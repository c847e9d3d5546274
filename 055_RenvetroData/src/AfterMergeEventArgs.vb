''' <summary>
''' Carries the group collection that received a merge, for AfterMerge handlers.
''' </summary>
Public Class AfterMergeEventArgs
    Inherits EventArgs

    Public Items As IDataItemCollection

    Public Sub New(ByVal items As IDataItemCollection)
        Me.Items = items
    End Sub

End Class
