Imports System.Configuration
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Xunit

''' <summary>
''' Tests in the same xUnit collection never run in parallel, so this test's wizard windows can't be
''' mixed up with those of other classes in "Wizard windows".
''' </summary>
<Collection("Wizard windows")>
Public Class RegistrationTests

    <Fact>
    Public Sub RegistrationIsSentToTheServiceAndKept()
        ' One fresh temp folder serves as both of the server's data paths; the saved registration
        ' is read from its "registrations" subfolder and the whole folder is deleted at the end.
        Dim data As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Using server As New LocalServices.Server(0, data, data)
            server.Start()
            ' The settings class sits in the registration assembly, so its Default instance is
            ' reached by reflection; setting the service URL sends the registration to the local
            ' server.
            Dim settings = CType(GetType(Renvetro.Registration.Registration).Assembly.GetType("Renvetro.Registration.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
            settings("Renvetro_Registration_Server_Registration_Services") = server.Url & "Registration/Services.asmx"

            Dim Incomplete As String = Nothing
            ' The wizard is looked up by its caption on each call, so it is Nothing until it opens
            ' and after it closes.
            Dim Window As Func(Of Form) = Function() Application.OpenForms.OfType(Of Renvetro.Wizard.WizardForm).SingleOrDefault(Function(f) f.Text = "Registration Wizard")
            Dim Box As Func(Of Form) = AddressOf ActivatorTests.MessageBox
            Dim Fill = Function(Name As String, Value As String) As Boolean
                           Window().Controls.Find(Name, True)(0).Text = Value
                           Return True
                       End Function
            ' Each step returns False while its window or message box hasn't appeared yet, and
            ' True once it has acted.
            ActivatorTests.Script(
                Function() Window() IsNot Nothing AndAlso ActivatorTests.Click(Window(), "Finish"),
                Function()
                    ' Required fields are still empty, so nothing is sent.
                    If Box() Is Nothing Then Return False
                    Incomplete = Box().Text
                    Box().Close()
                    Return True
                End Function,
                Function()
                    Fill("TextBoxFirstName", "Ann") : Fill("TextBoxLastName", "Lee") : Fill("TextBoxAddress1", "1 Main St")
                    Fill("TextBoxCity", "Eugene") : Fill("TextBoxZip", "97401") : Fill("TextBoxPhone", "555-0100")
                    Fill("TextBoxEmail", "ann@example.com") : Fill("TextBoxCompany", "Lee Bakery")
                    CType(Window().Controls.Find("ComboBoxCountry", True)(0), ComboBox).SelectedItem = "USA"
                    ' Index 0 picks the first state in the list, which the assertion below expects
                    ' to be "AK".
                    CType(Window().Controls.Find("ComboBoxState", True)(0), ComboBox).SelectedIndex = 0
                    Return ActivatorTests.Click(Window(), "Finish")
                End Function)
            Call New Renvetro.Registration.Registration With {.SerialNumber = "12345123451234512345"}.Go(Nothing)

            Assert.Equal("Registration Incomplete", Incomplete)
            Dim ns As XNamespace = "https://registration.vendor.example/Registration"
            ' Single fails unless exactly one registration file was written.
            Dim Info As XElement = XElement.Load(Directory.GetFiles(Path.Combine(data, "registrations")).Single()).Element(ns + "RegistrationInfo")
            ' Values are compared in the order of the element names; the phone and email are not
            ' checked.
            Assert.Equal({"Ann", "Lee", "1 Main St", "Eugene", "AK", "97401", "USA", "Lee Bakery", "12345123451234512345"},
                         {"FirstName", "LastName", "Address1", "City", "State", "Zip", "Country", "Organization", "SerialNumber"}.Select(Function(n) Info.Element(ns + n).Value))
        End Using
        Directory.Delete(data, True)
    End Sub

End Class
