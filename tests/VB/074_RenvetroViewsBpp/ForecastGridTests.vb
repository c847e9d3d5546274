Imports System.Linq
Imports System.Windows.Forms
Imports Renvetro.Data
Imports Renvetro.Tables
Imports Renvetro.Views.Bpp
Imports Xunit

''' <summary>
''' Tests in one xUnit collection never run in parallel with one another, and each of these tests
''' opens windows.
''' </summary>
<Collection("Wizard windows")>
Public Class ForecastGridTests

    ' A forecast grid page shows the plan's rows under its month columns; an edit goes
    ' back to the plan's table and is saved, and Insert Row adds a row to the table.
    <Fact>
    Public Sub GridEditsAreSavedAndRowsInserted()
        Dim Table As New RangeItem("Sales")
        For Each Name As String In {"Bakery", "Cafe"}
            Table.Rows.Add(New Row With {.Column001 = Name})
        Next
        Dim Saves As New List(Of UpdateDataItemAction)
        ' Records, in order, every action the table raises on UpdateDataItem, so the test can
        ' check which saves one edit causes.
        AddHandler Table.UpdateDataItem, Sub(sender As Object, ByRef e As UpdateDataItemEventArgs) Saves.Add(e.Action)
        ' StartIndex 3 to EndIndex 5 gives the month columns Column003 to Column005, shown after
        ' the name column Column001, as checked below.
        Dim Page As New Grid With {.RangeItem = Table, .StartIndex = 3, .EndIndex = 5, .Insert = True}
        Using Window As New Form
            Window.Controls.Add(Page)
            Page.Init()
            Window.Show()
            Dim View As DataGridView = CType(Page.Controls.Find("DataGridView1", True)(0), DataGridView)
            Assert.Equal({"Column001", "Column003", "Column004", "Column005"}, View.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.DataPropertyName))
            Assert.Equal("Cafe", View.Rows(1).Cells(0).FormattedValue)

            ' The cells map to Column001, 003, 004 and 005, so Cells(2) of row 1 is Cafe's
            ' Column004.
            View.CurrentCell = View.Rows(1).Cells(2)
            View.BeginEdit(True)
            View.EditingControl.Text = "250"
            View.EndEdit()
            ' Lets queued window messages run before the table is read.
            Application.DoEvents()
            Assert.Equal("250", Table.Rows(1).Column004)
            ' The one edit adds to the cache and then makes a single optimized save.
            Assert.Equal(New UpdateDataItemAction() {UpdateDataItemAction.AddToCache, UpdateDataItemAction.SaveOptimized}, Saves.ToArray())

            Page.Controls.OfType(Of Button).Single(Function(b) b.Text = "Insert Row").PerformClick()
            ' The click adds a row to both the table and the grid, taking each from 2 rows to 3.
            Assert.Equal({3, 3}, {Table.Rows.Count, View.Rows.Count})
        End Using
    End Sub

End Class
