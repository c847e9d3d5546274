' Wizard step for telephone activation. It shows two phone numbers with descriptions, plus the
' serial number and activation key, and collects the activation code the user types in. Each
' property reads or writes the Text of one control, so the owning wizard fills the labels in and
' reads the code back. Typed characters are forced to upper case as they are entered.
Imports Renvetro.Core
Imports Renvetro.Activation.Server_Activation
Imports Renvetro.Views.Common.MessageBoxUtils


Public Class Telephone
    Inherits Renvetro.Wizard.WizardStepView

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Title = "Telephone Activation"
    End Sub

    Public Property Phone1() As String
        Get
            Return LabelPhone1.Text
        End Get
        Set(ByVal value As String)
            LabelPhone1.Text = value
        End Set
    End Property

    Public Property Phone1Description() As String
        Get
            Return LabelPhoneDescription1.Text
        End Get
        Set(ByVal value As String)
            LabelPhoneDescription1.Text = value
        End Set
    End Property


    Public Property Phone2() As String
        Get
            Return LabelPhone2.Text
        End Get
        Set(ByVal value As String)
            LabelPhone2.Text = value
        End Set
    End Property

    Public Property Phone2Description() As String
        Get
            Return LabelPhoneDescription2.Text
        End Get
        Set(ByVal value As String)
            LabelPhoneDescription2.Text = value
        End Set
    End Property

    Public Property ActivationKey() As String
        Get
            Return LabelActivationKey.Text
        End Get
        Set(ByVal value As String)
            LabelActivationKey.Text = value
        End Set
    End Property


    Public Property SerialNumber() As String
        Get
            Return LabelSerialNumber.Text
        End Get
        Set(ByVal value As String)
            LabelSerialNumber.Text = value
        End Set
    End Property

    Public ReadOnly Property ActivationCode() As String
        Get
            ' Returns the text exactly as entered, with no trimming or validation.
            Return TextBoxActivationCode.Text
        End Get
    End Property

    Private Sub TextBoxActivationCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxActivationCode.KeyPress
        ' Only keystrokes pass through KeyPress, so text placed in the box by other means is not
        ' converted.
        e.KeyChar = Char.ToUpper(e.KeyChar)
    End Sub
End Class
