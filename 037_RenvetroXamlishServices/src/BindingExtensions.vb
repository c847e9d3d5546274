' Markup extensions that build framework values from plain fields: an instance created from a type
' name, drawing points and sizes, padding, type conversions, joined strings, and comma-separated
' string or integer arrays. Each class reads only its own fields, which must be set beforehand.
Imports Renvetro.Xamlish
Imports System.ComponentModel
Public Class TypeProvider : Implements Xamlish.IMarkupExtension
    Public TypeId As String
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        ' Type.GetType resolves TypeId, and the type needs a parameterless constructor.
        Return System.Activator.CreateInstance(System.Type.GetType(TypeId))
    End Function
End Class
Public Class Point : Implements Xamlish.IMarkupExtension
    Public X, Y As Integer

    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Return New System.Drawing.Point(X, Y)
    End Function

End Class
Public Class Size : Implements Xamlish.IMarkupExtension
    Public Width, Height As Integer
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Return New System.Drawing.Size(Width, Height)
    End Function
End Class
Public Class Padding : Implements Xamlish.IMarkupExtension
    Public Top, Left, Right, Bottom As Integer
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        ' The Padding constructor takes left, top, right, bottom, so the fields are passed in that
        ' order rather than as declared.
        Return New System.Windows.Forms.Padding(Left, Top, Right, Bottom)
    End Function
End Class
Public Class TypeCast : Implements Xamlish.IMarkupExtension
    Public Value As Object
    Private _Typename As String
    Public Type As System.Type
    Property Typename() As String
        Get
            Return _Typename
        End Get
        Set(ByVal value As String)
            _Typename = value
            ' Setting Typename resolves Type at once, so ProvideValue uses the last name assigned.
            Type = System.Type.GetType(value)
        End Set
    End Property
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        ' A Boolean given as a string is parsed as an integer first: "0" gives False and "1" or
        ' "5" give True, while "True" fails in Integer.Parse.
        If Type Is GetType(Boolean) And TypeOf Value Is String Then
            Return Convert.ToBoolean(Integer.Parse(DirectCast(Value, String)))
        Else
            Return System.Convert.ChangeType(Value, Type)
        End If
    End Function
End Class
Public Class StringBuilder : Inherits List(Of String) : Implements Xamlish.IMarkupExtension
    Public LineBreak As Boolean = True
    ''' <summary>
    ''' With LineBreak on, a newline follows every string, including the last: {"a","b"} gives "a",
    ''' newline, "b", newline.
    ''' </summary>
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Dim sb As New System.Text.StringBuilder
        For Each s As String In Me
            If LineBreak Then
                sb.AppendLine(s)
            Else
                sb.Append(s)
            End If

        Next
        Return sb.ToString()
    End Function
End Class
<DefaultProperty("Values")> Public Class StringArray : Implements Xamlish.IMarkupExtension
    Public Values As String
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        ' No trimming is done, so "a, b" yields "a" and " b".
        Return Values.Split(",")
    End Function
End Class
<DefaultProperty("Values")> Public Class IntegerArray : Implements Xamlish.IMarkupExtension
    Public Values As String
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        ' Integer.Parse allows surrounding spaces, so "1, 2" gives {1, 2}.
        Return Array.ConvertAll(Of String, Integer)(Values.Split(","), AddressOf Integer.Parse)
    End Function
End Class
