' Gathers items untyped, then ProvideValue copies them into a new List(Of T), where T is resolved
' from the Type name.
Imports System.Collections

Public Class ListOf : Inherits ArrayList : Implements Xamlish.IMarkupExtension
    Public Type As String
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Dim listtype = GetType(List(Of ))
        Dim ittype = System.Type.GetType(Type)
        Dim list_t As System.Type = listtype.MakeGenericType(ittype)
        Dim l As IList = Activator.CreateInstance(list_t)
        For Each it In Me
            ' Through IList, List(Of T).Add throws ArgumentException for an item not assignable to
            ' T.
            l.Add(it)
        Next
        Return l
    End Function
End Class
