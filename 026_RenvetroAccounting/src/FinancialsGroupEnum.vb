''' <summary>
''' Wraps a group identifier string, set at construction or later through ID; EntryBase.LongID uses
''' it as prefix.
''' </summary>
Public Class FinancialsGroupEnum
    Private _groupID As String
    Public Sub New(ByVal groupID As String)
        _groupID = groupID
    End Sub


    Public Property [ID]() As String
        Get
            Return _groupID
        End Get
        Set(ByVal value As String)
            _groupID = value
        End Set
    End Property
End Class
