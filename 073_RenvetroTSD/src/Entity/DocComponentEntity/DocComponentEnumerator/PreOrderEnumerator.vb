' Gives a pre-order name to the base class's walk and adds no behavior of its own.
Namespace Entity.DocComponentEntity.DocComponentEnumerator
Public Class PreOrderEnumerator
    Inherits DocComponentEnumerator
    Public Sub New(ByVal docComponent As DocComponent)
        MyBase.New(docComponent)
    End Sub

End Class
End Namespace
