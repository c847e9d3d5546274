' Markup extension producing a dictionary of 101 entries, StartYear-50 through StartYear+50 in
' ascending order, each key and value the number as a string; StartYear 100 gives "50" to "150".
Imports Renvetro.Xamlish
Imports Renvetro.Data

Public Class StartYearList
    Implements Renvetro.Xamlish.IMarkupExtension

    Public Property StartYear As Integer
    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Dim list As New Generic.Dictionary(Of String, String)
        For i = -50 To -1
            list.Add(StartYear + i, StartYear + i)
        Next
        list.Add(StartYear, StartYear)
        For i = 1 To 50
            list.Add(StartYear + i, StartYear + i)
        Next

        Return list
    End Function
End Class
