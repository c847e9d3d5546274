Imports Renvetro.Accounting
Imports Renvetro.Tables
Imports Xunit

Public Class FinancialsModelTests

    Private Shared Function Texts(ByVal row As Row) As String()
        Return (From c As Cell In row.Cells Select c.Text).ToArray()
    End Function

    ' Figures imported per name and month (a second one for the same month is summed) become one
    ' table row per name: the name, one cell per month of the range and an empty last cell;
    ' months outside the range are left out.
    <Fact>
    Public Sub EntriesBecomeOneRowPerNameWithACellPerMonth()
        Dim model As New FinancialsModel
        With model.Actual.Expenses
            .Add("Wages", 100, 11, 2021)
            .Add("Rent", 100, 11, 2021)
            .Add("Rent", 50.5, 11, 2021)
            .Add("Rent", 70, 1, 2022)
            .Add("Rent", 999, 2, 2022)
        End With

        Dim range As RangeItem = model.Actual.Expenses.CreateRangeItem(11, 2021, 3)

        Assert.Equal(2, range.Rows.Count)
        Assert.Equal(New String() {"Rent", "150.5", Nothing, "70", Nothing}, Texts(range.Rows(0)))
        Assert.Equal(New String() {"Wages", "100", Nothing, Nothing, Nothing}, Texts(range.Rows(1)))
        Assert.Equal(5, range.Columns.Count)
    End Sub

End Class
