' Collects a user's contact details, checks the required ones and sends them to the registration
' web service when the base form raises Advancing. The constructor fills a country-to-states
' lookup. Picking a country fills the State combo from that lookup and bolds the State label only
' when the country has a list. Advancing reads that bold font as the sign that a state is
' required. A font change re-bolds the other required labels, and a resize lays the controls out
' in two columns; SerialNumber must be assigned before the user advances.
Imports System.Threading

Public Class RegistrationForm

    ''' <summary>
    ''' Copied unchanged into the submitted registration; nothing in this form assigns it.
    ''' </summary>
    Public SerialNumber As String

    ''' <summary>
    ''' Key is the country name exactly as the ComboBoxCountry item string; value maps a state code
    ''' to its display text. Countries without an entry leave State optional and disabled.
    ''' </summary>
    Private StatesByCountry As New Dictionary(Of String, Dictionary(Of String, String))

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        StatesByCountry.Add("USA", GetStates_USA())
        ' Dictionary.Add throws on a duplicate key, so each country can appear only once here.
        StatesByCountry.Add("Canada", GetProvinces_Canada())
        StatesByCountry.Add("Australia", GetStates_Australia())

        Title = "Online Registration"

    End Sub

    ''' <summary>
    ''' Setting Cancel to True keeps the user on this page, both for missing fields and for a failed
    ''' submission. State is required only while LabelState is bold, which happens only for
    ''' countries in StatesByCountry. If GetFont could not make a bold font, the label stays regular
    ''' and State is not checked.
    ''' </summary>
    Private Sub RegistrationForm_Advancing(ByVal sender As Object, ByVal CancelEventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Advancing

        ' Only null or empty text fails; a field holding just spaces passes.
        If String.IsNullOrEmpty(TextBoxFirstName.Text) OrElse String.IsNullOrEmpty(TextBoxAddress1.Text) OrElse String.IsNullOrEmpty(TextBoxCity.Text) OrElse String.IsNullOrEmpty(TextBoxZip.Text) OrElse String.IsNullOrEmpty(TextBoxPhone.Text) OrElse String.IsNullOrEmpty(TextBoxEmail.Text) OrElse String.IsNullOrEmpty(TextBoxLastName.Text) OrElse (LabelState.Font.Bold AndAlso ComboBoxState.SelectedIndex < 0) Then
            MessageBox.Show("Please complete all required fields.", "Registration Incomplete", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            CancelEventArgs.Cancel = True

        Else

            ' Capture user's registration info
            Dim RegInfo As New Renvetro.Registration.Server_Registration.RegistrationInfo
            RegInfo.FirstName = TextBoxFirstName.Text
            RegInfo.LastName = TextBoxLastName.Text
            RegInfo.Address1 = TextBoxAddress1.Text
            RegInfo.Address2 = TextBoxAddress2.Text
            RegInfo.City = TextBoxCity.Text
            If ComboBoxState.SelectedIndex >= 0 Then
                ' Items are KeyValuePair entries, so Key sends the code (for example "ON") rather
                ' than the "ON - Ontario" display text. With no selection, State keeps its
                ' default.
                RegInfo.State = DirectCast(ComboBoxState.SelectedItem, KeyValuePair(Of String, String)).Key
            End If
            RegInfo.Zip = TextBoxZip.Text
            ' Returns Nothing if no country is selected.
            RegInfo.Country = SelectedCountry()
            RegInfo.Phone = TextBoxPhone.Text
            RegInfo.Fax = TextBoxFax.Text
            RegInfo.Email = TextBoxEmail.Text
            RegInfo.Organization = TextBoxCompany.Text
            RegInfo.SendEmail = CheckBoxEmail.Checked
            RegInfo.SerialNumber = SerialNumber

            ' Submit registration
            Try
                Dim Service As New Renvetro.Registration.Server_Registration.Services
                ' Any exception from creating or calling the service is reported, and the page
                ' stays open so the user can retry.
                Service.Register(RegInfo)
            Catch Ex As Exception
                Registration.ShowWebException(Ex)
                CancelEventArgs.Cancel = True
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Left-column text boxes keep their Left and only change width; right-column boxes are aligned
    ''' to the right edge less Padding. Example: width 600 and TextBoxFirstName.Left 100 gives
    ''' Column1Right 294, TextBoxWidth 194, Column2Left 306 and Column2TextBoxLeft 403. CInt rounds
    ''' halves to even, so width 601 also gives a half of 300.
    ''' </summary>
    Private Sub RegistrationForm_ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ClientSizeChanged

        Const Padding As Integer = 3
        Const ColumnSpacing As Integer = Padding * 2

        Dim Column1Right As Integer = CInt(ClientSize.Width / 2) - ColumnSpacing
        Dim TextBoxWidth As Integer = Column1Right - TextBoxFirstName.Left
        Dim Column2Left As Integer = CInt(ClientSize.Width / 2) + ColumnSpacing
        Dim Column2TextBoxLeft As Integer = ClientSize.Width - TextBoxWidth - Padding

        ' Batches all the moves below into one layout pass instead of one per assignment.
        SuspendLayout()

        TextBoxEmail.Width = TextBoxWidth
        TextBoxPhone.Width = TextBoxWidth
        TextBoxZip.Width = TextBoxWidth
        TextBoxCity.Width = TextBoxWidth
        TextBoxAddress1.Width = TextBoxWidth
        TextBoxFirstName.Width = TextBoxWidth

        ComboBoxCountry.Left = Column2TextBoxLeft
        ComboBoxState.Left = Column2TextBoxLeft
        TextBoxCompany.Left = Column2TextBoxLeft
        TextBoxFax.Left = Column2TextBoxLeft
        TextBoxAddress2.Left = Column2TextBoxLeft
        TextBoxLastName.Left = Column2TextBoxLeft

        ComboBoxCountry.Width = TextBoxWidth
        ComboBoxState.Width = TextBoxWidth
        TextBoxCompany.Width = TextBoxWidth
        TextBoxFax.Width = TextBoxWidth
        TextBoxAddress2.Width = TextBoxWidth
        TextBoxLastName.Width = TextBoxWidth

        LabelCompany.Left = Column2Left
        LabelFax.Left = Column2Left
        LabelCountry.Left = Column2Left
        LabelState.Left = Column2Left
        LabelAddress2.Left = Column2Left
        LabelLastName.Left = Column2Left

        ResumeLayout()

    End Sub

    ''' <summary>
    ''' Rebuilds the bold fonts from the form's new Font so the required labels follow its size and
    ''' family. LabelState is not set here; it only changes when the country changes.
    ''' </summary>
    Private Sub RegistrationForm_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged

        LabelFirstName.Font = GetFont(Font, FontStyle.Bold)
        LabelAddress1.Font = GetFont(Font, FontStyle.Bold)
        LabelCity.Font = GetFont(Font, FontStyle.Bold)
        LabelZip.Font = GetFont(Font, FontStyle.Bold)
        LabelPhone.Font = GetFont(Font, FontStyle.Bold)
        LabelEmail.Font = GetFont(Font, FontStyle.Bold)
        LabelLastName.Font = GetFont(Font, FontStyle.Bold)
        LabelCountry.Font = GetFont(Font, FontStyle.Bold)

    End Sub

    ''' <summary>
    ''' New Font(Font, Style) throws ArgumentException when the family lacks that style; the
    ''' unchanged font is returned instead.
    ''' </summary>
    Private Shared Function GetFont(ByVal Font As Font, ByVal Style As FontStyle) As Font
        Try
            Return New Font(Font, Style)
        Catch ex As ArgumentException
            Return Font
        End Try
    End Function

    Private Function SelectedCountry() As String

        ' Country items are plain strings, so the cast yields the displayed name.
        Return DirectCast(ComboBoxCountry.SelectedItem, String)

    End Function

    ''' <summary>
    ''' Clearing first stops lists from different countries piling up. It also drops any chosen
    ''' state, so a new country needs a new choice.
    ''' </summary>
    Private Sub ComboBoxCountry_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxCountry.SelectedValueChanged

        ComboBoxState.Items.Clear()

        If StatesByCountry.ContainsKey(SelectedCountry) Then

            ' Populate states list and enable State, bold its label
            For Each State As KeyValuePair(Of String, String) In StatesByCountry(SelectedCountry)
                ComboBoxState.Items.Add(State)
            Next
            ' This bold font is the flag Advancing checks to require a state.
            LabelState.Font = GetFont(Font, FontStyle.Bold)
            ComboBoxState.Enabled = True

        Else

            ' Un-bold the State label, disable State control
            LabelState.Font = GetFont(Font, FontStyle.Regular)
            ComboBoxState.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Appends without clearing, so ComboBoxState.Items must be emptied first for a fresh list.
    ''' </summary>
    Private Sub FillStateCombo(ByVal States As Dictionary(Of String, String))

        For Each State As KeyValuePair(Of String, String) In States
            ComboBoxState.Items.Add(State)
        Next

    End Sub

    ''' <summary>
    ''' Setting SelectedItem raises SelectedValueChanged, which fills the State combo for the
    ''' preselected country. Example: "en-GB" lowercases to "en-gb" and picks United Kingdom, which
    ''' has no list, so State is disabled. "fr-CA" falls through to USA.
    ''' </summary>
    Private Sub RegistrationForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Select Case Thread.CurrentThread.CurrentUICulture.Name.ToLower
            Case "en-gb"
                ComboBoxCountry.SelectedItem = "United Kingdom"
            Case "en-ca"
                ComboBoxCountry.SelectedItem = "Canada"
            Case Else
                ComboBoxCountry.SelectedItem = "USA"
        End Select

    End Sub

    ''' <summary>
    ''' Keys are the two-letter codes submitted as RegInfo.State; values are the text shown in the
    ''' combo. The list also holds DC, GU, PR and VI.
    ''' </summary>
    Private Shared Function GetStates_USA() As Dictionary(Of String, String)

        Dim UnitedStates As New Dictionary(Of String, String)

        UnitedStates.Add("AK", "AK - Alaska")
        UnitedStates.Add("AL", "AL - Alabama")
        UnitedStates.Add("AR", "AR - Arkansas")
        UnitedStates.Add("AZ", "AZ - Arizona")
        UnitedStates.Add("CA", "CA - California")
        UnitedStates.Add("CO", "CO - Colorado")
        UnitedStates.Add("CT", "CT - Connecticut")
        UnitedStates.Add("DC", "DC - Washington, DC")
        UnitedStates.Add("DE", "DE - Delaware")
        UnitedStates.Add("FL", "FL - Florida")
        UnitedStates.Add("GA", "GA - Georgia")
        UnitedStates.Add("GU", "GU - Guam")
        UnitedStates.Add("HI", "HI - Hawaii")
        UnitedStates.Add("IA", "IA - Iowa")
        UnitedStates.Add("ID", "ID - Idaho")
        UnitedStates.Add("IL", "IL - Illinois")
        UnitedStates.Add("IN", "IN - Indiana")
        UnitedStates.Add("KS", "KS - Kansas")
        UnitedStates.Add("KY", "KY - Kentucky")
        UnitedStates.Add("LA", "LA - Louisiana")
        UnitedStates.Add("MA", "MA - Massachusetts")
        UnitedStates.Add("MD", "MD - Maryland")
        UnitedStates.Add("ME", "ME - Maine")
        UnitedStates.Add("MI", "MI - Michigan")
        UnitedStates.Add("MN", "MN - Minnesota")
        UnitedStates.Add("MO", "MO - Missouri")
        UnitedStates.Add("MS", "MS - Mississippi")
        UnitedStates.Add("MT", "MT - Montana")
        UnitedStates.Add("NC", "NC - North Carolina")
        UnitedStates.Add("ND", "ND - North Dakota")
        UnitedStates.Add("NE", "NE - Nebraska")
        UnitedStates.Add("NH", "NH - New Hampshire")
        UnitedStates.Add("NJ", "NJ - New Jersey")
        UnitedStates.Add("NM", "NM - New Mexico")
        UnitedStates.Add("NV", "NV - Nevada")
        UnitedStates.Add("NY", "NY - New York")
        UnitedStates.Add("OH", "OH - Ohio")
        UnitedStates.Add("OK", "OK - Oklahoma")
        UnitedStates.Add("OR", "OR - Oregon")
        UnitedStates.Add("PA", "PA - Pennsylvania")
        UnitedStates.Add("PR", "PR - Puerto Rico")
        UnitedStates.Add("RI", "RI - Rhode Island")
        UnitedStates.Add("SC", "SC - South Carolina")
        UnitedStates.Add("SD", "SD - South Dakota")
        UnitedStates.Add("TN", "TN - Tennessee")
        UnitedStates.Add("TX", "TX - Texas")
        UnitedStates.Add("UT", "UT - Utah")
        UnitedStates.Add("VA", "VA - Virginia")
        UnitedStates.Add("VI", "VI - US Virgin Isl.")
        UnitedStates.Add("VT", "VT - Vermont")
        UnitedStates.Add("WA", "WA - Washington")
        UnitedStates.Add("WI", "WI - Wisconsin")
        UnitedStates.Add("WV", "WV - West Virginia")
        UnitedStates.Add("WY", "WY - Wyoming")

        Return UnitedStates

    End Function

    ''' <summary>
    ''' Same shape as the US table: the code is the key and the "code - name" text is the value.
    ''' </summary>
    Private Shared Function GetProvinces_Canada() As Dictionary(Of String, String)

        Dim Canada As New Dictionary(Of String, String)

        Canada.Add("AB", "AB - Alberta")
        Canada.Add("BC", "BC - British Columbia")
        Canada.Add("MB", "MB - Manitoba")
        Canada.Add("NB", "NB - New Brunswick")
        Canada.Add("NL", "NL - Newfoundland")
        Canada.Add("NS", "NS - Nova Scotia")
        Canada.Add("NT", "NT - Northwest Territories & Labrador")
        Canada.Add("NU", "NU - Nunavut")
        Canada.Add("ON", "ON - Ontario")
        Canada.Add("PE", "PE - Prince Edward Isl")
        Canada.Add("QC", "QC - Quebec")
        Canada.Add("SK", "SK - Saskatchewan")
        Canada.Add("YT", "YT - Yukon")

        Return Canada

    End Function

    ''' <summary>
    ''' Codes here are two or three letters. "NT" and "WA" also appear in other tables, which is
    ''' allowed because each country has its own dictionary.
    ''' </summary>
    Private Shared Function GetStates_Australia() As Dictionary(Of String, String)

        Dim Australia As New Dictionary(Of String, String)

        Australia.Add("ACT", "ACT - Australian Capital Territory")
        Australia.Add("NSW", "NSW - New South Wales")
        Australia.Add("NT", "NT - Northern Territory")
        Australia.Add("QLD", "QLD - Queensland")
        Australia.Add("SA", "SA - South Australia")
        Australia.Add("TAS", "TAS - Tasmania")
        Australia.Add("VIC", "VIC - Victoria")
        Australia.Add("WA", "WA - Western Australia")

        Return Australia

    End Function

End Class
