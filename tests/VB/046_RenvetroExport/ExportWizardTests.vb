Imports System.IO
Imports System.Windows.Forms
Imports Renvetro.Export
Imports Renvetro.Wizard
Imports Xunit

<Collection("Wizard windows")>
Public Class ExportWizardTests

    ' J20: the Export command opens the product's export wizard (Export.xml); the PDF option
    ' chosen, its steps follow (what to export, the file, finish), and Finish writes the PDF.
    <Fact>
    Public Sub ChosenOptionWritesThePdf()
        Dim App As Renvetro.Core.Windows.Application = Nothing
        WordExportTests.NewPlan(App)
        Dim Pdf As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".pdf")
        Dim Window As Func(Of Form) = Function() Application.OpenForms.OfType(Of WizardForm).SingleOrDefault(Function(f) Not f.InvokeRequired)
        Using ActivatorTests.Script(
                  Function()
                      Dim Chooser = If(Window() Is Nothing, Nothing, ActivatorTests.Find(Of Renvetro.Views.Common.ListboxChooser)(Window()))
                      If Chooser Is Nothing Then Return False
                      Chooser.SelectedKey = "Acrobat"
                      Return ActivatorTests.Click(Window(), "Next >")
                  End Function,
                  Function() ActivatorTests.Find(Of DocumentSelection)(Window()) IsNot Nothing AndAlso ActivatorTests.Click(Window(), "Next >"),
                  Function()
                      Dim Target = ActivatorTests.Find(Of SelectFile)(Window())
                      If Target Is Nothing Then Return False
                      Assert.EndsWith(".pdf", Target.SelectedFile)
                      Target.SelectedFile = Pdf
                      Return ActivatorTests.Click(Window(), "Next >")
                  End Function,
                  Function()
                      Dim Finish = ActivatorTests.Find(Of FinishExport)(Window())
                      If Finish Is Nothing Then Return False
                      Finish.ViewAfterExport = False
                      Return ActivatorTests.Click(Window(), "Finish")
                  End Function,
                  Function() Window() Is Nothing OrElse ActivatorTests.Click(Window(), "Close"))
            App.Export()
        End Using
        Assert.Equal("%PDF", File.ReadAllText(Pdf).Substring(0, 4))
        File.Delete(Pdf)
    End Sub

End Class
