' Gives the partial My application class a parameterless constructor that does nothing.
Namespace My
    Partial Friend Class MyApplication

        Public Sub New()
        End Sub
    End Class
End Namespace
