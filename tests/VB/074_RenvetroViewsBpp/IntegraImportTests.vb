Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Renvetro.Tables
Imports Renvetro.Views.Bpp
Imports Xunit

''' <summary>
''' Shares the collection with the other window tests, so none of them runs alongside another.
''' </summary>
<Collection("Wizard windows")>
Public Class IntegraImportTests

    ''' <summary>
    ''' Makes a table of empty rows whose indexes stand for the positions of the ratio lines.
    ''' </summary>
    Private Shared Function Table(ByVal Rows As Integer) As RangeItem
        Dim Result As New RangeItem("Ratios")
        For i As Integer = 1 To Rows
            Result.Rows.Add(New Row)
        Next
        Return Result
    End Function

    ' The industry comparison: a search finds the industry, its sales ranges come from the
    ' product's IndustryReports.xml, the profile sets the plan beside the industry, and Import
    ' writes the industry's ratios into the plan's table.
    <Fact>
    Public Sub IndustryFoundComparedAndImported()
        ' The product's resources come from the Renvetro assembly, and IndustryReports.xml is read
        ' through them below.
        Dim Product As New Renvetro.Core.Product.Product(Renvetro.Core.Product.Product.GetResourceGroups(Assembly.Load("Renvetro")))
        ' Row 20, Column033 holds the plan's own figure, 40.5. It shows as the Planned value on
        ' the GrossMargin line.
        Dim Planned As RangeItem = Table(31), Imported As RangeItem = Table(28)
        Planned.Rows(20).Column033 = "40.5"
        Dim View As New IntegraImport With {.ResourceFactory = Product, .PlannedRangeItem = Planned, .IntegraRangeItem = Imported,
            .Industries = Product.GetObject(Of Industries)("IndustryReports.xml", "/IndustryReports/Industries")}
        ' Looks a control up by name anywhere inside the view and takes the first match.
        Dim Control = Function(Name As String) View.Controls.Find(Name, True)(0)
        ' These are filled inside the scripted steps and checked only after the window has closed.
        Dim Margins As Decimal() = Nothing, Found As String() = Nothing, Ranges As String() = Nothing, Done As String = Nothing
        Using Window As New Form
            Window.Controls.Add(View)
            View.Init()
            ' Each step returns False while what it waits for is not yet there, and True once it
            ' has done its part.
            ActivatorTests.Script(
                Function()
                    Control("SearchTextBox").Text = "bakeries"
                    ' The click is queued on the window's message loop, so this step returns
                    ' before the search runs.
                    Window.BeginInvoke(New MethodInvoker(AddressOf CType(Control("SearchButton"), Button).PerformClick))
                    Return True
                End Function,
                Function()
                    Dim List As ListBox = CType(Control("SearchListBox"), ListBox)
                    ' The search results have not arrived yet.
                    If List.Items.Count = 0 Then Return False
                    ' The user picks the industry found, and its sales ranges are listed.
                    List.SelectedIndex = 0
                    Found = List.Items.Cast(Of Object).Select(Function(i) List.GetItemText(i)).ToArray()
                    Ranges = CType(Control("AnnualSalesCombo"), ComboBox).Items.Cast(Of Object).Select(Function(i) CType(Control("AnnualSalesCombo"), ComboBox).GetItemText(i)).ToArray()
                    ' Index 1 picks "$1 million to $5 million", the second of the ranges listed.
                    CType(Control("AnnualSalesCombo"), ComboBox).SelectedIndex = 1
                    ' Import is queued as well, because it shows a message box that this step must
                    ' not wait on.
                    Window.BeginInvoke(New MethodInvoker(AddressOf CType(Control("ImportButton"), Button).PerformClick))
                    Return True
                End Function,
                Function()
                    Dim Box As Form = ActivatorTests.MessageBox()
                    If Box Is Nothing Then Return False
                    ' The box's text is read by reflection from its non-public instance field
                    ' msgbox_text.
                    Done = CStr(Box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Box))
                    Box.Close()
                    Dim GrossMargin As IntegraImport_Line = CType(Control("GrossMargin"), IntegraImport_Line)
                    Margins = {GrossMargin.Planned, GrossMargin.Industry}
                    ' Closing the window ends the ShowDialog call below, and with it the script.
                    Window.Close()
                    Return True
                End Function)
            ' The scripted steps run inside this modal message loop.
            Window.ShowDialog()
        End Using

        Assert.Equal({"Retail Bakeries"}, Found)
        Assert.Equal({"Under $1 million", "$1 million to $5 million"}, Ranges)
        Assert.Equal("Import Complete", Done)
        Assert.Equal({40.5D, 49.8D}, Margins)
        ' Rows 0, 17 and 25 of Column001 get the imported ratios. Row 17's 49.8 is the same figure
        ' the GrossMargin line shows for the industry.
        Assert.Equal({"4.8", "49.8", "55.4"}, {Imported.Rows(0).Column001, Imported.Rows(17).Column001, Imported.Rows(25).Column001})
    End Sub

End Class
