' Creates an instance of a stored type, given directly or as a name resolved by Type.GetType,
' which throws when the name is not found. Stored Args pick the constructor; when Args is Nothing
' the parameterless one is used.
Imports Renvetro.Factory
<System.ComponentModel.DefaultProperty("Typename")> Public Class TypeActivator : Implements IActivator
    Public Args() As Object
    Public Type As System.Type

    Public Sub New()
    End Sub

    Public Sub New(ByVal Typename As String)
        Me.Typename = Typename
    End Sub
    Public Sub New(ByVal Type As Type)
        If Type Is Nothing Then Throw New ApplicationException("Type cannot be empty")
        Me.Type = Type
    End Sub

    Public Sub New(ByVal Type As Type, ByVal ParamArray Args() As Object)
        Me.New(Type)
        Me.Args = Args
    End Sub
    Public Sub New(ByVal Typename As String, ByVal ParamArray Args() As Object)
        Me.New(Typename)
        Me.Args = Args
    End Sub

    Public Property Typename() As String
        Get
            ' Throws a NullReferenceException if no type has been set yet.
            Return Type.ToString
        End Get
        Set(ByVal value As String)
            Type = System.Type.GetType(value, True)
        End Set
    End Property

    Public Function GetStartingObject() As Object Implements IActivator.GetStartingObject
        Return Activator.CreateInstance(Type, Args)
    End Function
End Class
