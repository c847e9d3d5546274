Imports System.ComponentModel
Imports System.Windows.Forms
Imports Renvetro.Data
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Data.Fenbetix.Windows.Forms
Imports Xunit

''' <summary>
''' The same collection name as the program tests puts both classes in one xUnit collection, so
''' their windows never run at the same time and the Single lookups find one form.
''' </summary>
<Collection("Wizard windows")>
Public Class PropertiesCommandTests

    ' Runs execute and, once a dialog of type T is up, hands it to answer.
    Private Shared Sub Answering(Of T As Form)(ByVal answer As Action(Of T), ByVal execute As Action)
        ' A Windows Forms timer ticks only while this thread pumps messages, so the answer runs
        ' inside the loop the dialog runs during execute, 300 ms after it starts.
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   ' Stopped first so the answer is given once; Single throws if
                                   ' no form of T, or more than one, is open.
                                   timer.Stop()
                                   answer(Application.OpenForms.OfType(Of T).Single)
                               End Sub
        timer.Start()
        execute()
    End Sub

    <Fact>
    Public Sub ChartDialogChangesReachTheItemOnOK()
        Dim item As New ChartItem With {.Title = "Sales by Year", .ChartColorSet = ChartItem.ChartColorSets.DefaultColors}
        Dim command As New PropertiesCommand("properties") With {.Item = item}
        ' As the editor controller does: the save is left to the controller.
        Dim saves As Integer
        ' Counting the raised Save events shows OK raises Save exactly once; setting Cancel leaves
        ' the save to this handler.
        AddHandler command.Save, Sub(s As Object, e As CancelEventArgs)
                                     saves += 1
                                     e.Cancel = True
                                 End Sub

        Answering(Of ChartItemPropertiesDialog)(Sub(dialog)
                                                    dialog.Controls.Find("uxTitle", True)(0).Text = "Sales"
                                                    CType(dialog.Controls.Find("uxChartColors", True)(0), ComboBox).SelectedValue = ChartItem.ChartColorSets.Sky
                                                    ' Validation is run before OK so the edited title
                                                    ' and colour set are committed from the controls.
                                                    dialog.ValidateChildren()
                                                    CType(dialog.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                                                End Sub, AddressOf command.Execute)
        ' The title is edited on a copy and only copied back when the dialog closes with OK.
        Assert.Equal("Sales", item.Title)
        Assert.Equal(ChartItem.ChartColorSets.Sky, item.ChartColorSet)
        ' One save: OK raised Save once, not once per changed field.
        Assert.Equal(1, saves)
    End Sub

    <Fact>
    Public Sub ChartDialogColourSetIsKeptOnCancel()
        Dim item As New ChartItem With {.Title = "Sales by Year", .ChartColorSet = ChartItem.ChartColorSets.DefaultColors}
        Dim command As New PropertiesCommand("properties") With {.Item = item}

        Answering(Of ChartItemPropertiesDialog)(Sub(dialog)
                                                    CType(dialog.Controls.Find("uxChartColors", True)(0), ComboBox).SelectedValue = ChartItem.ChartColorSets.Sky
                                                    CType(dialog.Controls.Find("Cancel_Button", True)(0), Button).PerformClick()
                                                End Sub, AddressOf command.Execute)
        ' The colour set picked before Cancel is never copied back, so the item keeps its default
        ' colours.
        Assert.Equal(ChartItem.ChartColorSets.DefaultColors, item.ChartColorSet)
    End Sub

    <Fact>
    Public Sub ChartOptionsOpenOnTheAskedPageAndSaveIntoTheSettingsGroup()
        Dim settings As New SettingItemCollection(Of SettingItem)
        ' The settings group given here is where the options dialog's choices are written.
        Dim command As New ChartOptionsCommand("chartOptions", Nothing, settings)

        Answering(Of OptionsDialog)(Sub(dialog)
                                        ' Execute("colors") must open the dialog with the tab
                                        ' named "colors" already selected.
                                        Assert.Equal("colors", CType(dialog.Controls.Find("Pages", True)(0), TabControl).SelectedTab.Name)
                                        CType(dialog.Controls.Find("ux2D", True)(0), RadioButton).Checked = True
                                        CType(dialog.Controls.Find("Cancel_Button", True)(0), Button).PerformClick()
                                    End Sub, Sub() command.Execute("colors"))
        ' Cancel writes nothing, so the settings still report 3D although 2D was checked.
        Assert.True(New ChartSettingsWrapper(settings).Use3D)

        Answering(Of OptionsDialog)(Sub(dialog)
                                        CType(dialog.Controls.Find("ux2D", True)(0), RadioButton).Checked = True
                                        CType(dialog.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                                    End Sub, Sub() command.Execute())
        ' OK writes the 2D choice into the same settings group, so Use3D now reads False.
        Assert.False(New ChartSettingsWrapper(settings).Use3D)
    End Sub

End Class
