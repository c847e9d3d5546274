' Checks whether the product is activated and, if it is not, shows a wizard offering Internet
' activation, telephone activation and, while grace runs remain, activating later. Go builds an
' ActivationHelper from the serial and phone numbers and copies caller-supplied error texts into
' it. It then gives each choice its own list of steps. Each choice's Advancing handler activates
' the product or uses up one remaining run, and sets AllowContinue. Go returns AllowContinue as it
' stands once ShowWizard returns. The public fields must be set before Go is called, because Go
' reads them straight away.
Imports Renvetro.Wizard
Imports Renvetro.Wizard.Chooser
Imports Renvetro.Views
Imports Renvetro.Views.Common
Imports Renvetro.Wizard.Chooser.WizardChooser
Imports System.ComponentModel
Imports Renvetro.Core.Activation

Public Class Activator
    Implements IActivator
    ''' <summary>
    ''' Phone1 and Phone2 go both to ActivationHelper and to the telephone step; the two
    ''' descriptions are only shown on the telephone step.
    ''' </summary>
    Public Phone1 As String
    Public Phone1Description As String
    Public Phone2 As String
    Public Phone2Description As String
    ''' <summary>
    ''' Passed into the registration plugin step, which is built on first use by the
    ''' RegistrationStep property.
    ''' </summary>
    Public RegistrationSteps As IWizardSteps
    Public ProductName As String
    Public SerialNumber As String
    ''' <summary>
    ''' Only shown to the user on the telephone step; every ActivationHelper call uses SerialNumber
    ''' instead.
    ''' </summary>
    Public FormattedSerialNumber As String
    Public ProductIcon As Icon
    ''' <summary>
    ''' Overrides for the helper's error texts; an entry whose key the helper does not already have
    ''' is ignored.
    ''' </summary>
    Public ErrorMessages As Dictionary(Of String, String)
    Private ActivationHelper As ActivationHelper
    Private WithEvents WizardWindow As WizardForm
    ''' <summary>
    ''' One instance shared by the Internet and telephone step lists.
    ''' </summary>
    Private CompleteStep As New Complete
    Private WithEvents TelephoneStep As Telephone
    Private WithEvents InternetStep As Internet
    Private WithEvents LaterStep As Later
    ''' <summary>
    ''' Result of Go: reset to False at the start of every call and set True only by a successful
    ''' Advancing handler.
    ''' </summary>
    Private AllowContinue As Boolean = False
    Private _RegistrationStep As IWizardStep

    Function Go(ByVal Parent As Object) As Boolean Implements IActivator.Go
        ' A fresh helper on every call, so changes to the serial or phone fields between calls
        ' take effect.
        ActivationHelper = New ActivationHelper(SerialNumber, Phone1, Phone2)
        AllowContinue = False
        If ErrorMessages IsNot Nothing Then
            For Each Item In ErrorMessages
                If ActivationHelper.ErrorMessages.ContainsKey(Item.Key) Then
                    ActivationHelper.ErrorMessages(Item.Key) = Item.Value
                End If
            Next
        End If
        ' Returns without showing any UI when the serial is already activated.
        If ActivationHelper.IsActivated(SerialNumber) Then Return True

        WizardWindow = New ActivationWindow
        WizardWindow.ShowProgress = False
        Dim Chooses As New List(Of Collections.ISimpleItem)()
        Chooses.Add(GetInternetChoice())
        Chooses.Add(GetTelephoneChoice())
        ' Later is offered only while runs remain; for example, Remaining 3 gives three choices
        ' and Remaining 0 gives only Internet and telephone.
        If ActivationHelper.Remaining > 0 Then Chooses.Add(GetLaterChoice())

        Dim Intro As New Intro()
        ' Fills the header placeholders, so a Remaining of 5 shows 5 where #GracePeriod# stood.
        Intro.LabelHeader.Text = Intro.LabelHeader.Text.Replace("#ProductName#", ProductName) _
                                                       .Replace("#GracePeriod#", ActivationHelper.Remaining.ToString)
        Intro.Choices = Chooses

        Dim ChooseStep As New ChooserStep
        ChooseStep.Title = "Activate Software"
        ChooseStep.View = Intro

        Dim ChooseChooser As New WizardChooser(ChooseStep)

        WizardWindow.Text = "Activation Wizard"
        WizardWindow.StartPosition = FormStartPosition.WindowsDefaultLocation
        WizardWindow.ShowIcon = True
        WizardWindow.Icon = ProductIcon
        WizardWindow.ShowInTaskbar = True
        WizardWindow.ShowWizard(ChooseChooser, Parent)
        ' Stays False if the user closes the wizard without a successful advance.
        Go = AllowContinue
    End Function

#Region "Internet Activation"

    ''' <summary>
    ''' Builds the Internet choice: the Internet step, then the shared Complete step, then the
    ''' registration step.
    ''' </summary>
    Private Function GetInternetChoice() As Wizard.Chooser.IWizardChoice

        Dim InternetChoice As New WizardChoice
        InternetChoice.Key = "Internet"
        InternetChoice.Name = "Activate by using the Internet"
        InternetChoice.Description = "If you are not already connected, the Activation Wizard will use your default Internet " & _
                                     "connection to process your information. Or, you can connect to the Internet manually and then " & _
                                     "continue with the wizard. If you do not have access to the Internet, you can activate over the " & _
                                     "telephone."

        Dim InternetSteps As New WizardSteps
        InternetStep = New Internet
        InternetSteps.Add(InternetStep)
        InternetSteps.Add(CompleteStep)
        If RegistrationStep IsNot Nothing Then InternetSteps.Add(RegistrationStep)

        InternetChoice.WizardSteps = InternetSteps
        Return InternetChoice
    End Function

    Private Sub InternetStep_Advancing(ByVal sender As Object, ByVal CancelEventArgs As System.ComponentModel.CancelEventArgs) _
        Handles InternetStep.Advancing

        ' Cancelling keeps the user on the Internet step when online activation fails;
        ' AllowContinue follows the latest attempt.
        CancelEventArgs.Cancel = Not ActivationHelper.ActivateOnline(SerialNumber)
        AllowContinue = Not CancelEventArgs.Cancel
    End Sub

#End Region

#Region "Telephone Activation"

    Private Function GetTelephoneChoice() As Wizard.Chooser.IWizardChoice

        Dim PhoneChoice As New WizardChoice
        PhoneChoice.Key = "Telephone"
        PhoneChoice.Name = "Call us to activate"
        PhoneChoice.Description = "If you choose to activate your software by talking to a customer service representative over " & _
                                  "the telephone, please note that it may take several minutes to complete the process. If you have " & _
                                  "Internet access, you may want to select the option to use the Internet instead."

        Dim PhoneSteps As New WizardSteps
        ' A new step is created on every Go, and assigning the WithEvents field moves the
        ' Advancing handler onto it.
        TelephoneStep = New Telephone
        TelephoneStep.Phone1 = Phone1
        TelephoneStep.Phone2 = Phone2
        TelephoneStep.Phone1Description = Phone1Description
        TelephoneStep.Phone2Description = Phone2Description
        ' The helper's activation key is shown to the user to read out over the phone; the code
        ' they are given back is checked in TelephoneStep_Advancing.
        TelephoneStep.ActivationKey = ActivationHelper.ActivationKey
        TelephoneStep.SerialNumber = FormattedSerialNumber
        PhoneSteps.Add(TelephoneStep)
        PhoneSteps.Add(CompleteStep)
        If RegistrationStep IsNot Nothing Then PhoneSteps.Add(RegistrationStep)

        PhoneChoice.WizardSteps = PhoneSteps
        Return PhoneChoice
    End Function

    Private Sub TelephoneStep_Advancing(ByVal sender As Object, ByVal CancelEventArgs As System.ComponentModel.CancelEventArgs) _
        Handles TelephoneStep.Advancing
        ' A wrong confirmation code shows a message and cancels the advance, leaving AllowContinue
        ' unchanged.
        If Not ActivationHelper.ActivateManually(SerialNumber, CType(sender, Telephone).ActivationCode) Then
            MessageBox.Show("The confirmation ID you entered is not correct. Please make sure you entered it correctly.", "Activation Failed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            CancelEventArgs.Cancel = True
        Else
            AllowContinue = True
        End If
    End Sub

#End Region

#Region "Later Activation"

    Private Function GetLaterChoice() As Wizard.Chooser.IWizardChoice

        Dim LaterChoice As New WizardChoice
        LaterChoice.Key = "Later"
        LaterChoice.Name = "Activate later"
        LaterChoice.Description = "You will continue to enjoy all the great features of the software if you choose to activate " & _
                                  "later. However, you will only be able to run the software a limited number of times before " & _
                                  "activation is required."

        ' Later has a single step, with no Complete or registration step after it.
        Dim LaterSteps As New SimpleWizardSteps
        LaterStep = New Later
        LaterStep.LabelHeader.Text = "You have not yet activated your copy of " & ProductName & _
                                    ". This product will run " & ActivationHelper.Remaining.ToString & _
                                    " more times before you will be required to activate it."
        LaterSteps.Add(LaterStep)
        LaterChoice.WizardSteps = LaterSteps
        Return LaterChoice
    End Function

    Private Sub LaterStep_Advancing(ByVal sender As Object, ByVal CancelEventArgs As System.ComponentModel.CancelEventArgs) _
        Handles LaterStep.Advancing

        ' Each advance from the Later step uses up one remaining run before the caller is allowed
        ' to continue.
        ActivationHelper.UseRemaining()
        AllowContinue = True
    End Sub

#End Region

#Region "Plugin Step"

    ''' <summary>
    ''' Built on first use and cached, so the Internet and telephone lists share one virtual step
    ''' whose children are a chooser over the registration plugin step.
    ''' </summary>
    Private ReadOnly Property RegistrationStep() As IWizardStep
        Get
            If _RegistrationStep Is Nothing Then
                Dim ChooserStep As New WizardStep
                ChooserStep.Virtual = True
                ChooserStep.Children = New WizardChooser(New RegistrationStep(RegistrationSteps))
                _RegistrationStep = ChooserStep
            End If
            Return _RegistrationStep
        End Get
    End Property

#End Region

End Class
