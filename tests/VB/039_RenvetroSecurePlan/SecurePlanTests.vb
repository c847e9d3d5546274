Imports System.Configuration
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Renvetro.Document
Imports Renvetro.Document.Fenbetix
Imports Xunit

<Collection("Wizard windows")>
Public Class SecurePlanTests

    ' The seed plan and workbook as the main program ships them.
    Private Shared Function SeedFile(ByVal Id As String) As String
        ' The search climbs from the test's base directory with no stopping point, so a folder
        ' holding 007_Renvetro\src must exist somewhere above it.
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not Directory.Exists(Path.Combine(dir.FullName, "007_Renvetro", "src"))
            dir = dir.Parent
        End While
        ' Id is the name the plan asks for, used as a file name under that Resources folder.
        Return Path.Combine(dir.FullName, "007_Renvetro", "src", "Resources", Id)
    End Function

    ''' <summary>
    ''' SingleOrDefault gives Nothing when no form of type T is open, and throws if two are open at
    ''' once.
    ''' </summary>
    Private Shared Function Open(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).SingleOrDefault()
    End Function

    Private Shared Function Fill(ByVal Window As Form, ByVal Name As String, ByVal Value As String) As Boolean
        ' Find with True also searches nested containers, and (0) takes the first match, so a name
        ' that matches nothing throws here rather than returning False.
        Window.Controls.Find(Name, True)(0).Text = Value
        ' Fill always returns True, so a step can chain it with AndAlso.
        Return True
    End Function

    Private Shared Function Press(ByVal Window As Form, ByVal Name As String) As Boolean
        Dim Button As Button = CType(Window.Controls.Find(Name, True)(0), Button)
        ' BeginInvoke posts the click to the window's message queue, so Press returns before the
        ' click runs and before any dialog the click opens.
        Window.BeginInvoke(New MethodInvoker(AddressOf Button.PerformClick))
        Return True
    End Function

    Private Shared Function TakeBox(ByVal Texts As List(Of String)) As Boolean
        Dim Box As Form = ActivatorTests.MessageBox()
        ' When no message box is showing, nothing is added and the step reports False.
        If Box Is Nothing Then Return False
        ' Mono's message box draws its text itself and keeps it in a private field.
        Texts.Add(CStr(Box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Box)))
        ' The box is read before it is closed, so Texts gets entries in the order the boxes
        ' appear.
        Box.Close()
        Return True
    End Function

    ' File > Send To > SecurePlan: sign up, a wrong password refused with the service's reason,
    ' log in, and the current plan uploaded to the account.
    <Fact>
    Public Sub SignUpLogInAndUploadThePlan()
        ' The same new temp folder is given to the server for both path arguments; it is removed
        ' only after the server has been disposed.
        Dim data As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Using server As New LocalServices.Server(0, data, data)
            server.Start()
            ' The SecurePlan assembly's own settings are reached by reflection through
            ' My.MySettings.Default, and the service address is redirected to the local server.
            Dim settings = CType(GetType(Renvetro.SecurePlan.SecurePlan).Assembly.GetType("Renvetro.SecurePlan.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
            ' server.Url is joined directly to the relative path, so it has to end with a slash.
            settings("Renvetro_SecurePlan_Server_Secureplan_Services") = server.Url & "SecurePlan/Services.asmx"

            Dim plan As New PackagedPlanDocument With {.SpreadsheetExtension = "xls"}
            ' Every seed document the plan asks for is read from the shipped Resources folder, by
            ' its Id.
            AddHandler plan.GetSeedDocument, Sub(sender As Object, e As SeedDocumentEventArgs) e.Stream = File.OpenRead(SeedFile(e.Id))
            plan.StartNew(String.Empty)

            Dim Boxes As New List(Of String)
            ' Steps in order: open Signup from Login, create the account, log in with a wrong
            ' password, take the refusal box, log in with the right password, take the upload box.
            ActivatorTests.Script(
                Function() Open(Of Renvetro.SecurePlan.Login)() IsNot Nothing AndAlso Press(Open(Of Renvetro.SecurePlan.Login)(), "SingupButton"),
                Function()
                    Dim Form As Renvetro.SecurePlan.Signup = Open(Of Renvetro.SecurePlan.Signup)()
                    If Form Is Nothing Then Return False
                    Fill(Form, "Email", "ann@example.com") : Fill(Form, "Password1", "s3cret") : Fill(Form, "Password2", "s3cret")
                    CType(Form.Controls.Find("AgreeCheckbox", True)(0), CheckBox).Checked = True
                    Return Press(Form, "CreateAccount")
                End Function,
                Function()
                    ' Logging in waits until the Signup form has closed, which follows a
                    ' successful account creation.
                    If Open(Of Renvetro.SecurePlan.Signup)() IsNot Nothing Then Return False
                    Dim Form As Renvetro.SecurePlan.Login = Open(Of Renvetro.SecurePlan.Login)()
                    Fill(Form, "Email", "ann@example.com") : Fill(Form, "Password", "wrong")
                    Return Press(Form, "LoginButton")
                End Function,
                Function() TakeBox(Boxes),
                Function() Fill(Open(Of Renvetro.SecurePlan.Login)(), "Password", "s3cret") AndAlso Press(Open(Of Renvetro.SecurePlan.Login)(), "LoginButton"),
                Function() TakeBox(Boxes))
            ' Go runs the flow that the scripted steps answer. Filename is the name the plan is
            ' stored under on the server.
            Call New Renvetro.SecurePlan.SecurePlan With {.Document = plan, .Filename = "Acme.bpdx"}.Go(Nothing)
            plan.Close()

            Assert.Equal({"The e-mail address or password is not correct.", "Your plan has been uploaded. Do you want to view your plans now?"}, Boxes)
            ' Single fails unless exactly one Acme.bpdx was stored anywhere under the plans
            ' folder.
            Dim Uploaded As String = Directory.GetFiles(Path.Combine(data, "secureplan", "plans"), "Acme.bpdx", SearchOption.AllDirectories).Single()
            Dim opened As New PackagedPlanDocument With {.SpreadsheetExtension = "xls"}
            opened.Open(Uploaded)
            ' The uploaded copy opens as a plan and keeps the seed workbook's version setting.
            Assert.Equal("10.0.0", opened.ContentModel.Data.SettingGroups("PlanInfo").Item("WorkbookVersion").Value)
            opened.Close()
        End Using
        Directory.Delete(data, True)
    End Sub

End Class
