Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Renvetro.Core.Windows.Desktop.Fenbetix
Imports Xunit

''' <summary>
''' Tests of one xUnit collection run one at a time, so this program run shares the screen with no
''' other windowed test of the collection.
''' </summary>
<Collection("Wizard windows")>
Public Class TemplateProgramTests

    ' From the program's start: a plan saved with File > Save As Template (table
    ' numbers included) and started again from that template on the start screen has the
    ' template's Sales Forecast figures, not the seed's.
    <Fact>
    Public Sub NewPlanFromASavedTemplateHasTheTemplatesFigures()
        ' Passing False means a missing key is not an error. The same call also ends the test.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        ' A GUID makes the name unique, so the template is found again on the start screen and in
        ' the settings. Sales is filled in by the second run.
        Dim Name As String = "Template " & Guid.NewGuid().ToString("N"), Sales As Object = Nothing
        Dim Desktop = Function() StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        ' Each step returns False while the window it needs is not open, and True once it has
        ' acted on it.
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
            Function()
                If Desktop() Is Nothing Then Return False
                With StartupTests.Workbook(Desktop())
                    Dim Range As Renvetro.Tables.RangeItem = .GetRangeItem("db_sales")
                    Range.Rows(1).Cells(1).Value = 55000.0
                    .SaveRangeItem(Range)
                End With
                ' The menu click is posted with BeginInvoke, so this step returns before the
                ' template window appears. The next step acts on that window.
                Desktop().BeginInvoke(New MethodInvoker(AddressOf FenbetixProgramTests.MenuItem("Save As Template...").PerformClick))
                Return True
            End Function,
            Function()
                Dim Window = StartupTests.OpenForm(Of FormSaveAsTemplate)()
                If Window Is Nothing Then Return False
                Window.Controls.Find("TextBoxTitle", True)(0).Text = Name
                Window.BeginInvoke(New MethodInvoker(AddressOf CType(Window.Controls.Find("ButtonOk", True)(0), Button).PerformClick))
                Return True
            End Function,
            Function()
                If ActivatorTests.MessageBox() Is Nothing Then Return False
                ActivatorTests.MessageBox().Close()
                Return True
            End Function, AddressOf StartupTests.Closes, AddressOf StartupTests.AnswersNo)
        StartupTests.RunProgram({},
            Function()
                Dim Start = StartupTests.OpenForm(Of Renvetro.Core.Windows.StartDocument)()
                If Start Is Nothing Then Return False
                Dim Link = StartupTests.AllControls(Of Renvetro.Core.Windows.StartDocument.TemplateLink)(Start).First(Function(l) l.Template.Name = Name)
                ' OnLinkClicked is protected on LinkLabel, so it is called through reflection with
                ' the link's first Link, standing in for a click. First throws when no link
                ' carries the name.
                Start.BeginInvoke(New MethodInvoker(Sub() GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Link, {New LinkLabelLinkClickedEventArgs(Link.Links(0))})))
                Return True
            End Function,
            Function()
                If Desktop() Is Nothing Then Return False
                Sales = StartupTests.Workbook(Desktop()).GetRangeItem("db_sales").Rows(1).Cells(1).Value
                Return StartupTests.Closes()
            End Function, AddressOf StartupTests.AnswersNo)

        ' Cleanup runs before the assert, so a wrong figure still leaves no template file or
        ' settings entry behind. Single throws unless exactly one template has the name.
        Dim Settings As New Renvetro.Core.Windows.UserSettings
        Dim Template = Settings.Templates.Cast(Of Renvetro.Core.Template).Single(Function(t) t.Name = Name)
        File.Delete(Template.Filename)
        Settings.Templates.Remove(Template)
        Settings.Save()
        Assert.Equal(55000.0, CDbl(Sales))
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
