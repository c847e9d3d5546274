''' <summary>
''' Markup extension whose value is always Nothing, for writing a null.
''' </summary>
Public Class [Null] : Implements Xamlish.IMarkupExtension
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Return Nothing
    End Function
End Class
