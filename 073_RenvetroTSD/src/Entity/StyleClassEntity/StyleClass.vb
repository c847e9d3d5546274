' Holds a named style class with its attribute list and the style states it relates to; the
' constructor starts both lists empty so callers can append without null checks.
#Region " Imports "

Imports Renvetro.TSD.Interfaces

#End Region

Namespace Entity.StyleClassEntity
<Serializable()> Public Class StyleClass

#Region " Properties "

    Public Property StyleStates() As List(Of StyleStateBase)

    Public Property Name() As String
        Get
            ' The name is stored raw and trimmed only on read, so a class whose name was never set
            ' throws here.
            Return _name.Trim
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property

    Public Property Attributes() As List(Of StyleClassAttribute)
#End Region

#Region " Fields "
    Private _name As String
#End Region

#Region " Construction "
    Sub New()
        _StyleStates = New List(Of StyleStateBase)
        _Attributes = New List(Of StyleClassAttribute)
    End Sub
#End Region

End Class
End Namespace
