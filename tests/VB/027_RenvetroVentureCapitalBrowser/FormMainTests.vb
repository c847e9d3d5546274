Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports Renvetro.VentureCapitalBrowser
Imports Xunit

Public Class FormMainTests

    ''' <summary>
    ''' Three funders drive the filter trace below: Alpha (West, Software, Seed, 50,000 to 500,000),
    ''' Beta (East, Software, Expansion, 1,000,000 to 5,000,000) and Gamma (Flexible location and
    ''' stage, Pharmaceuticals, 60,000 to 90,000).
    ''' </summary>
    Private Const Database As String =
        "<Companies Currency=""$"" AllowState=""1"">" &
        "<Company><ID>1</ID><companyname>Alpha</companyname><mininvestment>50000</mininvestment><maxinvestment>500000</maxinvestment>" &
        "<location>West</location><industry naic=""5112"">Software</industry><stage>Seed</stage></Company>" &
        "<Company><ID>2</ID><companyname>Beta</companyname><mininvestment>1000000</mininvestment><maxinvestment>5000000</maxinvestment>" &
        "<location>East</location><industry naic=""5112"">Software</industry><stage>Expansion</stage></Company>" &
        "<Company><ID>3</ID><companyname>Gamma</companyname><mininvestment>60000</mininvestment><maxinvestment>90000</maxinvestment>" &
        "<location>Flexible</location><industry naic=""3254"">Pharmaceuticals</industry><stage>Flexible</stage></Company>" &
        "</Companies>"

    Private Shared Function Combo(Form As Form, Name As String) As ComboBox
        ' Find searches nested containers too; if no control has the name, the empty array makes
        ' the (0) index throw.
        Return CType(Form.Controls.Find(Name, True)(0), ComboBox)
    End Function

    Private Shared Function Shown(Form As Form) As String
        ' The item texts are joined with commas in list order, so an empty list yields "".
        Return String.Join(",", CType(Form.Controls.Find("ListView1", True)(0), ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
    End Function

    Private Shared Sub SelectText(Box As ComboBox, Text As String)
        ' If no item's text matches, FindIndex gives -1, which clears the selection instead of
        ' picking an item.
        Box.SelectedIndex = Box.Items.Cast(Of Object).ToList().FindIndex(Function(i) i.ToString() = Text)
    End Sub

    ' The funders database is loaded and narrowed by location, industry, stage and need;
    ' "Flexible" entries match any location or stage.
    <Fact>
    Public Sub LoadsFundersAndFiltersThem()
        Using form As New FormMain()
            ' The database comes from an in-memory UTF-8 stream, so this test touches no file.
            form.LoadDatabase(New MemoryStream(Encoding.UTF8.GetBytes(Database)))
            Assert.Equal("Alpha,Beta,Gamma", Shown(form))

            ' With East chosen, Alpha (West) drops out and Gamma stays because its location is
            ' Flexible.
            SelectText(Combo(form, "ComboBoxLocation"), "East")
            Assert.Equal("Beta,Gamma", Shown(form))
            ' Software then removes Gamma (Pharmaceuticals).
            SelectText(Combo(form, "ComboBoxBusinessIndustry"), "Software")
            Assert.Equal("Beta", Shown(form))
            ' A need of $0 to $50,000 is below Beta's 1,000,000 minimum, so nothing is left.
            Combo(form, "ComboBoxFundingNeeds").SelectedIndex = 1 ' $0 - $50,000
            Assert.Equal("", Shown(form))
            Assert.Equal("0 funders found", CType(form.Controls.Find("StatusStrip1", True)(0), StatusStrip).Items(0).Text)

            ' The later expectation, where Seed alone gives Alpha and Gamma, shows that index 0
            ' sets no restriction.
            Combo(form, "ComboBoxLocation").SelectedIndex = 0
            Combo(form, "ComboBoxBusinessIndustry").SelectedIndex = 0
            Combo(form, "ComboBoxFundingNeeds").SelectedIndex = 0
            ' Seed keeps Alpha and also Gamma, whose stage is Flexible; Beta (Expansion) drops
            ' out.
            SelectText(Combo(form, "ComboBoxFundingStage"), "Seed")
            Assert.Equal("Alpha,Gamma", Shown(form))
        End Using
    End Sub

    ' The example program (027 example) opens FormMain on the database named on its command line.
    <Fact>
    Public Sub ExampleProgramOpensTheDatabaseOnItsCommandLine()
        ' The database is written to a temp file so that its path can be passed as the program's
        ' only argument.
        Dim File As String = Path.GetTempFileName()
        IO.File.WriteAllText(File, Database)
        Dim Listed As String = Nothing
        Using ActivatorTests.Script(
            Function()
                ' The step returns False until a visible FormMain exists, then records the list
                ' and closes the form.
                Dim Form As FormMain = Application.OpenForms.OfType(Of FormMain).FirstOrDefault(Function(f) f.Visible)
                If Form Is Nothing Then Return False
                Listed = Shown(Form)
                Form.Close()
                Return True
            End Function)
            ' Main is found by reflection; its String() argument array is wrapped as the single
            ' element of the Invoke parameter array.
            Assembly.Load("Renvetro.VentureCapitalBrowser.Example").GetType("Renvetro.VentureCapitalBrowser.Example.Startup").GetMethod("Main").Invoke(Nothing, {New String() {File}})
        End Using
        Assert.Equal("Alpha,Beta,Gamma", Listed)
        IO.File.Delete(File)
    End Sub

    ' A saved funders database reads back with its currency and without the State column.
    <Fact>
    Public Sub SavedDatabaseKeepsItsCurrencyAndStateSetting()
        Dim Saved As New Companies With {.Currency = "£", .AllowState = False}
        Dim Written As New StringWriter
        ' The saved object is serialized with XmlSerializer and read back through Companies.Load,
        ' so both Currency and AllowState have to survive the round trip.
        Dim Serializer As New System.Xml.Serialization.XmlSerializer(GetType(Companies))
        Serializer.Serialize(Written, Saved)

        Dim Read As Companies = Companies.Load(System.Xml.XmlReader.Create(New StringReader(Written.ToString())))
        Assert.Equal("£", Read.Currency)
        Assert.False(Read.AllowState)
    End Sub

End Class
