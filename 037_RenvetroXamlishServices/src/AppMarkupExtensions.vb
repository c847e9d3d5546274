' Markup extensions whose ProvideValue turns a few public fields into a runtime value: the
' application folder, an image read from a stream, a loaded assembly, a clone, a color, a font, or
' a path that is joined or chosen by whether a directory exists. Each class reads only its own
' fields, so those must be set before ProvideValue is called. CurrentCulture is not an extension;
' it is a plain wrapper whose Value property reads or changes the application culture.
Imports System.IO
Imports System.Security.Permissions
Imports System.Drawing

Public Class AppPath : Implements Xamlish.IMarkupExtension
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Return My.Application.Info.DirectoryPath
    End Function
End Class
<System.ComponentModel.DefaultProperty("Stream")> _
Public Class Image : Implements Xamlish.IMarkupExtension
    Public Stream As IO.Stream
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Return Drawing.Image.FromStream(Stream)
    End Function
End Class
<System.ComponentModel.DefaultProperty("AssemblyName")> _
Public Class Assembly : Implements Xamlish.IMarkupExtension
    Public AssemblyName As String
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Return [Reflection].Assembly.Load(AssemblyName)
    End Function
End Class
<System.ComponentModel.DefaultProperty("Item")> _
Public Class Clone : Implements Xamlish.IMarkupExtension
    Public Item As Object
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        ' Item must implement ICloneable; otherwise the cast throws InvalidCastException.
        Return CType(Item, ICloneable).Clone()
    End Function

End Class
Public Class Color : Implements Xamlish.IMarkupExtension
    Public Name As String
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Return System.Drawing.Color.FromName(Name)
    End Function

End Class
Public Class Font : Implements Xamlish.IMarkupExtension
    ''' <summary>
    ''' Tahoma at size 10 is used when Name or Size is not set.
    ''' </summary>
    Public Name As String = "Tahoma"
    Public Size As Single = 10

    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Return New Drawing.Font(Name, Size)
    End Function
End Class
Public Class CombinePaths : Implements Xamlish.IMarkupExtension
    Public Path1 As String
    Public Path2 As String
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        ' A slash in Path1 marks a forward-slash path. One trailing slash is trimmed from Path1
        ' and one leading slash from Path2, then they are joined with a single slash, so "a/b/"
        ' and "/c" give "a/b/c". Other paths go through Path.Combine.
        If Path1.Contains("/") Then
            If Path1.EndsWith("/") Then
                Path1 = Path1.Substring(0, Path1.Length - 1)
            End If
            If Path2.StartsWith("/") Then
                Path2 = Path2.Substring(1, Path2.Length - 1)
            End If
            Return (Path1 & "/" & Path2)
        Else
            Return IO.Path.Combine(Path1, Path2)
        End If
    End Function
End Class
Public Class GetPath : Implements Xamlish.IMarkupExtension
    Public ConditionalPath As String
    Public DefaultPath As String
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        ' ConditionalPath wins only when that directory exists at call time; otherwise DefaultPath
        ' is returned unchecked.
        If My.Computer.FileSystem.DirectoryExists(ConditionalPath) Then
            Return ConditionalPath
        Else
            Return DefaultPath
        End If
    End Function
End Class
Public Class CurrentCulture
    Public Property Value As String
        Get
            Return My.Application.Culture.Name
        End Get
        Set(value As String)
            My.Application.ChangeCulture(value)
        End Set
    End Property
End Class
