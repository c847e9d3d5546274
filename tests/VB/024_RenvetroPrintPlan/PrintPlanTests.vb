Imports System.Drawing.Printing
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Renvetro.Core.Product
Imports Xunit

<Collection("Wizard windows")>
Public Class PrintPlanTests

    Private Shared Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible AndAlso Not f.InvokeRequired)
    End Function

    Private Shared Function Click(ByVal Window As Form, ByVal Name As String) As Boolean
        Dim Button As Button = CType(Window.Controls.Find(Name, True)(0), Button)
        Window.BeginInvoke(New MethodInvoker(AddressOf Button.PerformClick))
        Return True
    End Function

    ' The product's application with a new plan open, as the program starts one.
    Private Shared Function NewPlan() As Renvetro.Core.Windows.Application
        Dim Product As New Product(Product.GetResourceGroups(Assembly.Load("Renvetro")))
        Product.SerialNumber = New Renvetro.Editions.SerialHelper(Function(Code) False, "Renvetro")
        Dim App As New Renvetro.Core.Windows.Application(Product)
        Dim Context = CType(GetType(Renvetro.Core.Windows.Application).GetField("_DocumentContext", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(App), Renvetro.Document.DocumentContext)
        Assert.True(Context.CreateDocument(String.Empty))
        Return App
    End Function

    ' File > Print of the whole plan, to a file as chosen in the Printer Settings dialog: what was printed.
    Private Shared Function PrintsToAFile(ByVal App As Renvetro.Core.Windows.Application) As String
        Dim Dialog = Function() OpenForm(Of Renvetro.Core.Publish.Windows.Forms.PrintSelectedItemsDialog)()
        Dim Printed As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ps")
        Using ActivatorTests.Script(
                  Function()
                      If Dialog() Is Nothing Then Return False
                      Dim Settings = CType(Dialog().GetType().GetField("_printerSettings", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Dialog()), PrinterSettings)
                      Settings.PrintToFile = True
                      Settings.PrintFileName = Printed
                      Return Click(Dialog(), "Print_Button")
                  End Function)
            App.Print()
        End Using
        Dim Ps As String = File.ReadAllText(Printed)
        File.Delete(Printed)
        Return Ps
    End Function

    ' File > Print of a new plan, as the program reaches it (the product's Print.xml names
    ' the printer): the items chosen in the dialog are previewed through the C1 stand-in, then the
    ' entire plan is printed to a file.
    <Fact>
    Public Sub ChosenItemsArePreviewedAndThePlanIsPrintedToAFile()
        Dim App As Renvetro.Core.Windows.Application = NewPlan()
        Dim Dialog = Function() OpenForm(Of Renvetro.Core.Publish.Windows.Forms.PrintSelectedItemsDialog)()

        Dim Previewed As String = Nothing
        Using ActivatorTests.Script(
                  Function()
                      If Dialog() Is Nothing Then Return False
                      CType(Dialog().Controls.Find("RadioButton2", True)(0), RadioButton).Checked = True
                      Dim Tree As TreeView = CType(Dialog().Controls.Find("SimpleOutline1", True)(0), TreeView)
                      Dim Introduction = Tree.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text.EndsWith("Introduction"))
                      Introduction.Nodes(0).Checked = False
                      Return Click(Dialog(), "Preview_Button")
                  End Function,
                  Function()
                      Dim Preview = OpenForm(Of Renvetro.Publish.Component1.C1PreviewDialog)()
                      If Preview Is Nothing OrElse CType(Preview.Controls.Find("C1PrintPreviewControl1", True)(0), C1.Win.C1Preview.C1PrintPreviewControl).Document Is Nothing Then Return False
                      Using Rtf As New MemoryStream
                          Dim Exporter As New C1.C1Preview.Export.RtfExporter With {.Document = Preview.C1PrintDocument}
                          Exporter.Export(Rtf)
                          Previewed = System.Text.Encoding.ASCII.GetString(Rtf.ToArray())
                      End Using
                      Preview.Close()
                      Return True
                  End Function)
            App.Print()
        End Using
        ' The sections chosen are previewed with their page header; the topic left out is not.
        Assert.Contains("My Plan Title", Previewed)
        Assert.DoesNotContain("Executive Summary", Previewed)

        Assert.StartsWith("%!PS", PrintsToAFile(App))
    End Sub

    ' File > Print of a new plan prints its pages at the size and place the preview
    ' gives them (the layout's points on the printer's page): each printed page runs from its
    ' header an inch below the sheet's top down past the sheet's middle to its footer (as the
    ' PostScript's page bounding boxes show), not one heading enlarged off the page.
    <Fact>
    Public Sub PrintedPagesHoldTheirLayoutAtItsSize()
        Dim App As Renvetro.Core.Windows.Application = NewPlan()
        Dim Ps As String = PrintsToAFile(App)

        Dim Height As Integer = CInt(Regex.Match(Ps, "%%DocumentMedia: \S+ \d+ (\d+)").Groups(1).Value)
        Dim Pages = Regex.Matches(Ps, "%%PageBoundingBox: \d+ (\d+) \d+ (\d+)").Cast(Of Match)().ToArray()
        Assert.Equal(3, Pages.Length)
        For Each Page As Match In Pages
            Assert.InRange(CInt(Page.Groups(2).Value), Height - 108, Height - 36)
            Assert.InRange(CInt(Page.Groups(1).Value), 0, Height \ 2)
        Next
    End Sub

End Class
