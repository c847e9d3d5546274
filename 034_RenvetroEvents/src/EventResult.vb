''' <summary>
''' EventArgs that carries an untyped result object, and a generic subclass that shadows Result with
''' a typed view over the same stored value.
''' </summary>
Public Class EventResult
    Inherits EventArgs

    Private _Result As Object
    Public Sub New(ByVal Result As Object)
        Me.Result = Result
    End Sub
    Public Property Result() As Object
        Get
            Return _Result
        End Get
        Set(ByVal value As Object)
            _Result = value
        End Set
    End Property
End Class

Public Class EventResult(Of T)
    Inherits EventResult

    Public Sub New(ByVal Result As T)
        MyBase.New(Result)
    End Sub

    Public Shadows Property Result() As T
        Get
            ' If a value was set through the base type and cannot be converted to T, this cast
            ' throws.
            Return CType(MyBase.Result, T)
        End Get
        Set(ByVal value As T)
            MyBase.Result = value
        End Set
    End Property
End Class
