<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegistrationForm
    Inherits Renvetro.Wizard.WizardStepView

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RegistrationForm))
        Me.Label1 = New System.Windows.Forms.Label
        Me.CheckBoxEmail = New System.Windows.Forms.CheckBox
        Me.ComboBoxCountry = New System.Windows.Forms.ComboBox
        Me.ComboBoxState = New System.Windows.Forms.ComboBox
        Me.TextBoxCompany = New System.Windows.Forms.TextBox
        Me.TextBoxFax = New System.Windows.Forms.TextBox
        Me.TextBoxAddress2 = New System.Windows.Forms.TextBox
        Me.TextBoxLastName = New System.Windows.Forms.TextBox
        Me.LabelCompany = New System.Windows.Forms.Label
        Me.LabelFax = New System.Windows.Forms.Label
        Me.LabelCountry = New System.Windows.Forms.Label
        Me.LabelState = New System.Windows.Forms.Label
        Me.LabelAddress2 = New System.Windows.Forms.Label
        Me.LabelLastName = New System.Windows.Forms.Label
        Me.TextBoxEmail = New System.Windows.Forms.TextBox
        Me.TextBoxPhone = New System.Windows.Forms.TextBox
        Me.TextBoxZip = New System.Windows.Forms.TextBox
        Me.TextBoxCity = New System.Windows.Forms.TextBox
        Me.TextBoxAddress1 = New System.Windows.Forms.TextBox
        Me.TextBoxFirstName = New System.Windows.Forms.TextBox
        Me.LabelEmail = New System.Windows.Forms.Label
        Me.LabelPhone = New System.Windows.Forms.Label
        Me.LabelZip = New System.Windows.Forms.Label
        Me.LabelCity = New System.Windows.Forms.Label
        Me.LabelAddress1 = New System.Windows.Forms.Label
        Me.LabelFirstName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'CheckBoxEmail
        '
        Me.CheckBoxEmail.AccessibleDescription = Nothing
        Me.CheckBoxEmail.AccessibleName = Nothing
        resources.ApplyResources(Me.CheckBoxEmail, "CheckBoxEmail")
        Me.CheckBoxEmail.BackgroundImage = Nothing
        Me.CheckBoxEmail.Font = Nothing
        Me.CheckBoxEmail.Name = "CheckBoxEmail"
        Me.CheckBoxEmail.UseVisualStyleBackColor = True
        '
        'ComboBoxCountry
        '
        Me.ComboBoxCountry.AccessibleDescription = Nothing
        Me.ComboBoxCountry.AccessibleName = Nothing
        resources.ApplyResources(Me.ComboBoxCountry, "ComboBoxCountry")
        Me.ComboBoxCountry.BackgroundImage = Nothing
        Me.ComboBoxCountry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxCountry.Font = Nothing
        Me.ComboBoxCountry.FormattingEnabled = True
        Me.ComboBoxCountry.Items.AddRange(New Object() {resources.GetString("ComboBoxCountry.Items"), resources.GetString("ComboBoxCountry.Items1"), resources.GetString("ComboBoxCountry.Items2"), resources.GetString("ComboBoxCountry.Items3"), resources.GetString("ComboBoxCountry.Items4"), resources.GetString("ComboBoxCountry.Items5"), resources.GetString("ComboBoxCountry.Items6"), resources.GetString("ComboBoxCountry.Items7"), resources.GetString("ComboBoxCountry.Items8"), resources.GetString("ComboBoxCountry.Items9"), resources.GetString("ComboBoxCountry.Items10"), resources.GetString("ComboBoxCountry.Items11"), resources.GetString("ComboBoxCountry.Items12"), resources.GetString("ComboBoxCountry.Items13"), resources.GetString("ComboBoxCountry.Items14"), resources.GetString("ComboBoxCountry.Items15"), resources.GetString("ComboBoxCountry.Items16"), resources.GetString("ComboBoxCountry.Items17"), resources.GetString("ComboBoxCountry.Items18"), resources.GetString("ComboBoxCountry.Items19"), resources.GetString("ComboBoxCountry.Items20"), resources.GetString("ComboBoxCountry.Items21"), resources.GetString("ComboBoxCountry.Items22"), resources.GetString("ComboBoxCountry.Items23"), resources.GetString("ComboBoxCountry.Items24"), resources.GetString("ComboBoxCountry.Items25"), resources.GetString("ComboBoxCountry.Items26"), resources.GetString("ComboBoxCountry.Items27"), resources.GetString("ComboBoxCountry.Items28"), resources.GetString("ComboBoxCountry.Items29"), resources.GetString("ComboBoxCountry.Items30"), resources.GetString("ComboBoxCountry.Items31"), resources.GetString("ComboBoxCountry.Items32"), resources.GetString("ComboBoxCountry.Items33"), resources.GetString("ComboBoxCountry.Items34"), resources.GetString("ComboBoxCountry.Items35"), resources.GetString("ComboBoxCountry.Items36"), resources.GetString("ComboBoxCountry.Items37"), resources.GetString("ComboBoxCountry.Items38"), resources.GetString("ComboBoxCountry.Items39"), resources.GetString("ComboBoxCountry.Items40"), resources.GetString("ComboBoxCountry.Items41"), resources.GetString("ComboBoxCountry.Items42"), resources.GetString("ComboBoxCountry.Items43"), resources.GetString("ComboBoxCountry.Items44"), resources.GetString("ComboBoxCountry.Items45"), resources.GetString("ComboBoxCountry.Items46"), resources.GetString("ComboBoxCountry.Items47"), resources.GetString("ComboBoxCountry.Items48"), resources.GetString("ComboBoxCountry.Items49"), resources.GetString("ComboBoxCountry.Items50"), resources.GetString("ComboBoxCountry.Items51"), resources.GetString("ComboBoxCountry.Items52"), resources.GetString("ComboBoxCountry.Items53"), resources.GetString("ComboBoxCountry.Items54"), resources.GetString("ComboBoxCountry.Items55"), resources.GetString("ComboBoxCountry.Items56"), resources.GetString("ComboBoxCountry.Items57"), resources.GetString("ComboBoxCountry.Items58"), resources.GetString("ComboBoxCountry.Items59"), resources.GetString("ComboBoxCountry.Items60"), resources.GetString("ComboBoxCountry.Items61"), resources.GetString("ComboBoxCountry.Items62"), resources.GetString("ComboBoxCountry.Items63"), resources.GetString("ComboBoxCountry.Items64"), resources.GetString("ComboBoxCountry.Items65"), resources.GetString("ComboBoxCountry.Items66"), resources.GetString("ComboBoxCountry.Items67"), resources.GetString("ComboBoxCountry.Items68"), resources.GetString("ComboBoxCountry.Items69"), resources.GetString("ComboBoxCountry.Items70"), resources.GetString("ComboBoxCountry.Items71"), resources.GetString("ComboBoxCountry.Items72"), resources.GetString("ComboBoxCountry.Items73"), resources.GetString("ComboBoxCountry.Items74"), resources.GetString("ComboBoxCountry.Items75"), resources.GetString("ComboBoxCountry.Items76"), resources.GetString("ComboBoxCountry.Items77"), resources.GetString("ComboBoxCountry.Items78"), resources.GetString("ComboBoxCountry.Items79"), resources.GetString("ComboBoxCountry.Items80"), resources.GetString("ComboBoxCountry.Items81"), resources.GetString("ComboBoxCountry.Items82"), resources.GetString("ComboBoxCountry.Items83"), resources.GetString("ComboBoxCountry.Items84"), resources.GetString("ComboBoxCountry.Items85"), resources.GetString("ComboBoxCountry.Items86"), resources.GetString("ComboBoxCountry.Items87"), resources.GetString("ComboBoxCountry.Items88"), resources.GetString("ComboBoxCountry.Items89"), resources.GetString("ComboBoxCountry.Items90"), resources.GetString("ComboBoxCountry.Items91"), resources.GetString("ComboBoxCountry.Items92"), resources.GetString("ComboBoxCountry.Items93"), resources.GetString("ComboBoxCountry.Items94"), resources.GetString("ComboBoxCountry.Items95"), resources.GetString("ComboBoxCountry.Items96"), resources.GetString("ComboBoxCountry.Items97"), resources.GetString("ComboBoxCountry.Items98"), resources.GetString("ComboBoxCountry.Items99"), resources.GetString("ComboBoxCountry.Items100"), resources.GetString("ComboBoxCountry.Items101"), resources.GetString("ComboBoxCountry.Items102"), resources.GetString("ComboBoxCountry.Items103"), resources.GetString("ComboBoxCountry.Items104"), resources.GetString("ComboBoxCountry.Items105"), resources.GetString("ComboBoxCountry.Items106"), resources.GetString("ComboBoxCountry.Items107"), resources.GetString("ComboBoxCountry.Items108"), resources.GetString("ComboBoxCountry.Items109"), resources.GetString("ComboBoxCountry.Items110"), resources.GetString("ComboBoxCountry.Items111"), resources.GetString("ComboBoxCountry.Items112"), resources.GetString("ComboBoxCountry.Items113"), resources.GetString("ComboBoxCountry.Items114"), resources.GetString("ComboBoxCountry.Items115"), resources.GetString("ComboBoxCountry.Items116"), resources.GetString("ComboBoxCountry.Items117"), resources.GetString("ComboBoxCountry.Items118"), resources.GetString("ComboBoxCountry.Items119"), resources.GetString("ComboBoxCountry.Items120"), resources.GetString("ComboBoxCountry.Items121"), resources.GetString("ComboBoxCountry.Items122"), resources.GetString("ComboBoxCountry.Items123"), resources.GetString("ComboBoxCountry.Items124"), resources.GetString("ComboBoxCountry.Items125"), resources.GetString("ComboBoxCountry.Items126"), resources.GetString("ComboBoxCountry.Items127"), resources.GetString("ComboBoxCountry.Items128"), resources.GetString("ComboBoxCountry.Items129"), resources.GetString("ComboBoxCountry.Items130"), resources.GetString("ComboBoxCountry.Items131"), resources.GetString("ComboBoxCountry.Items132"), resources.GetString("ComboBoxCountry.Items133"), resources.GetString("ComboBoxCountry.Items134"), resources.GetString("ComboBoxCountry.Items135"), resources.GetString("ComboBoxCountry.Items136"), resources.GetString("ComboBoxCountry.Items137"), resources.GetString("ComboBoxCountry.Items138"), resources.GetString("ComboBoxCountry.Items139"), resources.GetString("ComboBoxCountry.Items140"), resources.GetString("ComboBoxCountry.Items141"), resources.GetString("ComboBoxCountry.Items142"), resources.GetString("ComboBoxCountry.Items143"), resources.GetString("ComboBoxCountry.Items144"), resources.GetString("ComboBoxCountry.Items145"), resources.GetString("ComboBoxCountry.Items146"), resources.GetString("ComboBoxCountry.Items147"), resources.GetString("ComboBoxCountry.Items148"), resources.GetString("ComboBoxCountry.Items149"), resources.GetString("ComboBoxCountry.Items150"), resources.GetString("ComboBoxCountry.Items151"), resources.GetString("ComboBoxCountry.Items152"), resources.GetString("ComboBoxCountry.Items153"), resources.GetString("ComboBoxCountry.Items154"), resources.GetString("ComboBoxCountry.Items155"), resources.GetString("ComboBoxCountry.Items156"), resources.GetString("ComboBoxCountry.Items157"), resources.GetString("ComboBoxCountry.Items158"), resources.GetString("ComboBoxCountry.Items159"), resources.GetString("ComboBoxCountry.Items160"), resources.GetString("ComboBoxCountry.Items161"), resources.GetString("ComboBoxCountry.Items162"), resources.GetString("ComboBoxCountry.Items163"), resources.GetString("ComboBoxCountry.Items164"), resources.GetString("ComboBoxCountry.Items165"), resources.GetString("ComboBoxCountry.Items166"), resources.GetString("ComboBoxCountry.Items167"), resources.GetString("ComboBoxCountry.Items168"), resources.GetString("ComboBoxCountry.Items169"), resources.GetString("ComboBoxCountry.Items170"), resources.GetString("ComboBoxCountry.Items171"), resources.GetString("ComboBoxCountry.Items172"), resources.GetString("ComboBoxCountry.Items173"), resources.GetString("ComboBoxCountry.Items174"), resources.GetString("ComboBoxCountry.Items175"), resources.GetString("ComboBoxCountry.Items176"), resources.GetString("ComboBoxCountry.Items177"), resources.GetString("ComboBoxCountry.Items178"), resources.GetString("ComboBoxCountry.Items179"), resources.GetString("ComboBoxCountry.Items180"), resources.GetString("ComboBoxCountry.Items181"), resources.GetString("ComboBoxCountry.Items182"), resources.GetString("ComboBoxCountry.Items183"), resources.GetString("ComboBoxCountry.Items184"), resources.GetString("ComboBoxCountry.Items185"), resources.GetString("ComboBoxCountry.Items186"), resources.GetString("ComboBoxCountry.Items187"), resources.GetString("ComboBoxCountry.Items188"), resources.GetString("ComboBoxCountry.Items189"), resources.GetString("ComboBoxCountry.Items190"), resources.GetString("ComboBoxCountry.Items191"), resources.GetString("ComboBoxCountry.Items192"), resources.GetString("ComboBoxCountry.Items193"), resources.GetString("ComboBoxCountry.Items194"), resources.GetString("ComboBoxCountry.Items195"), resources.GetString("ComboBoxCountry.Items196"), resources.GetString("ComboBoxCountry.Items197"), resources.GetString("ComboBoxCountry.Items198"), resources.GetString("ComboBoxCountry.Items199"), resources.GetString("ComboBoxCountry.Items200"), resources.GetString("ComboBoxCountry.Items201")})
        Me.ComboBoxCountry.Name = "ComboBoxCountry"
        '
        'ComboBoxState
        '
        Me.ComboBoxState.AccessibleDescription = Nothing
        Me.ComboBoxState.AccessibleName = Nothing
        resources.ApplyResources(Me.ComboBoxState, "ComboBoxState")
        Me.ComboBoxState.BackgroundImage = Nothing
        Me.ComboBoxState.DisplayMember = "Value"
        Me.ComboBoxState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxState.Font = Nothing
        Me.ComboBoxState.FormattingEnabled = True
        Me.ComboBoxState.Name = "ComboBoxState"
        Me.ComboBoxState.ValueMember = "Key"
        '
        'TextBoxCompany
        '
        Me.TextBoxCompany.AccessibleDescription = Nothing
        Me.TextBoxCompany.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBoxCompany, "TextBoxCompany")
        Me.TextBoxCompany.BackgroundImage = Nothing
        Me.TextBoxCompany.Font = Nothing
        Me.TextBoxCompany.Name = "TextBoxCompany"
        '
        'TextBoxFax
        '
        Me.TextBoxFax.AccessibleDescription = Nothing
        Me.TextBoxFax.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBoxFax, "TextBoxFax")
        Me.TextBoxFax.BackgroundImage = Nothing
        Me.TextBoxFax.Font = Nothing
        Me.TextBoxFax.Name = "TextBoxFax"
        '
        'TextBoxAddress2
        '
        Me.TextBoxAddress2.AccessibleDescription = Nothing
        Me.TextBoxAddress2.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBoxAddress2, "TextBoxAddress2")
        Me.TextBoxAddress2.BackgroundImage = Nothing
        Me.TextBoxAddress2.Font = Nothing
        Me.TextBoxAddress2.Name = "TextBoxAddress2"
        '
        'TextBoxLastName
        '
        Me.TextBoxLastName.AccessibleDescription = Nothing
        Me.TextBoxLastName.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBoxLastName, "TextBoxLastName")
        Me.TextBoxLastName.BackgroundImage = Nothing
        Me.TextBoxLastName.Font = Nothing
        Me.TextBoxLastName.Name = "TextBoxLastName"
        '
        'LabelCompany
        '
        Me.LabelCompany.AccessibleDescription = Nothing
        Me.LabelCompany.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelCompany, "LabelCompany")
        Me.LabelCompany.Font = Nothing
        Me.LabelCompany.Name = "LabelCompany"
        '
        'LabelFax
        '
        Me.LabelFax.AccessibleDescription = Nothing
        Me.LabelFax.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelFax, "LabelFax")
        Me.LabelFax.Font = Nothing
        Me.LabelFax.Name = "LabelFax"
        '
        'LabelCountry
        '
        Me.LabelCountry.AccessibleDescription = Nothing
        Me.LabelCountry.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelCountry, "LabelCountry")
        Me.LabelCountry.Font = Nothing
        Me.LabelCountry.Name = "LabelCountry"
        '
        'LabelState
        '
        Me.LabelState.AccessibleDescription = Nothing
        Me.LabelState.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelState, "LabelState")
        Me.LabelState.Font = Nothing
        Me.LabelState.Name = "LabelState"
        '
        'LabelAddress2
        '
        Me.LabelAddress2.AccessibleDescription = Nothing
        Me.LabelAddress2.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelAddress2, "LabelAddress2")
        Me.LabelAddress2.Font = Nothing
        Me.LabelAddress2.Name = "LabelAddress2"
        '
        'LabelLastName
        '
        Me.LabelLastName.AccessibleDescription = Nothing
        Me.LabelLastName.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelLastName, "LabelLastName")
        Me.LabelLastName.Font = Nothing
        Me.LabelLastName.Name = "LabelLastName"
        '
        'TextBoxEmail
        '
        Me.TextBoxEmail.AccessibleDescription = Nothing
        Me.TextBoxEmail.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBoxEmail, "TextBoxEmail")
        Me.TextBoxEmail.BackgroundImage = Nothing
        Me.TextBoxEmail.Font = Nothing
        Me.TextBoxEmail.Name = "TextBoxEmail"
        '
        'TextBoxPhone
        '
        Me.TextBoxPhone.AccessibleDescription = Nothing
        Me.TextBoxPhone.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBoxPhone, "TextBoxPhone")
        Me.TextBoxPhone.BackgroundImage = Nothing
        Me.TextBoxPhone.Font = Nothing
        Me.TextBoxPhone.Name = "TextBoxPhone"
        '
        'TextBoxZip
        '
        Me.TextBoxZip.AccessibleDescription = Nothing
        Me.TextBoxZip.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBoxZip, "TextBoxZip")
        Me.TextBoxZip.BackgroundImage = Nothing
        Me.TextBoxZip.Font = Nothing
        Me.TextBoxZip.Name = "TextBoxZip"
        '
        'TextBoxCity
        '
        Me.TextBoxCity.AccessibleDescription = Nothing
        Me.TextBoxCity.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBoxCity, "TextBoxCity")
        Me.TextBoxCity.BackgroundImage = Nothing
        Me.TextBoxCity.Font = Nothing
        Me.TextBoxCity.Name = "TextBoxCity"
        '
        'TextBoxAddress1
        '
        Me.TextBoxAddress1.AccessibleDescription = Nothing
        Me.TextBoxAddress1.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBoxAddress1, "TextBoxAddress1")
        Me.TextBoxAddress1.BackgroundImage = Nothing
        Me.TextBoxAddress1.Font = Nothing
        Me.TextBoxAddress1.Name = "TextBoxAddress1"
        '
        'TextBoxFirstName
        '
        Me.TextBoxFirstName.AccessibleDescription = Nothing
        Me.TextBoxFirstName.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBoxFirstName, "TextBoxFirstName")
        Me.TextBoxFirstName.BackgroundImage = Nothing
        Me.TextBoxFirstName.Font = Nothing
        Me.TextBoxFirstName.Name = "TextBoxFirstName"
        '
        'LabelEmail
        '
        Me.LabelEmail.AccessibleDescription = Nothing
        Me.LabelEmail.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelEmail, "LabelEmail")
        Me.LabelEmail.Font = Nothing
        Me.LabelEmail.Name = "LabelEmail"
        '
        'LabelPhone
        '
        Me.LabelPhone.AccessibleDescription = Nothing
        Me.LabelPhone.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelPhone, "LabelPhone")
        Me.LabelPhone.Font = Nothing
        Me.LabelPhone.Name = "LabelPhone"
        '
        'LabelZip
        '
        Me.LabelZip.AccessibleDescription = Nothing
        Me.LabelZip.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelZip, "LabelZip")
        Me.LabelZip.Font = Nothing
        Me.LabelZip.Name = "LabelZip"
        '
        'LabelCity
        '
        Me.LabelCity.AccessibleDescription = Nothing
        Me.LabelCity.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelCity, "LabelCity")
        Me.LabelCity.Font = Nothing
        Me.LabelCity.Name = "LabelCity"
        '
        'LabelAddress1
        '
        Me.LabelAddress1.AccessibleDescription = Nothing
        Me.LabelAddress1.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelAddress1, "LabelAddress1")
        Me.LabelAddress1.Font = Nothing
        Me.LabelAddress1.Name = "LabelAddress1"
        '
        'LabelFirstName
        '
        Me.LabelFirstName.AccessibleDescription = Nothing
        Me.LabelFirstName.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelFirstName, "LabelFirstName")
        Me.LabelFirstName.Font = Nothing
        Me.LabelFirstName.Name = "LabelFirstName"
        '
        'RegistrationForm
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.TextBoxEmail)
        Me.Controls.Add(Me.TextBoxPhone)
        Me.Controls.Add(Me.TextBoxZip)
        Me.Controls.Add(Me.TextBoxCity)
        Me.Controls.Add(Me.TextBoxAddress1)
        Me.Controls.Add(Me.TextBoxFirstName)
        Me.Controls.Add(Me.LabelEmail)
        Me.Controls.Add(Me.LabelPhone)
        Me.Controls.Add(Me.LabelZip)
        Me.Controls.Add(Me.LabelCity)
        Me.Controls.Add(Me.LabelAddress1)
        Me.Controls.Add(Me.LabelFirstName)
        Me.Controls.Add(Me.ComboBoxCountry)
        Me.Controls.Add(Me.ComboBoxState)
        Me.Controls.Add(Me.TextBoxCompany)
        Me.Controls.Add(Me.TextBoxFax)
        Me.Controls.Add(Me.TextBoxAddress2)
        Me.Controls.Add(Me.TextBoxLastName)
        Me.Controls.Add(Me.LabelCompany)
        Me.Controls.Add(Me.LabelFax)
        Me.Controls.Add(Me.LabelCountry)
        Me.Controls.Add(Me.LabelState)
        Me.Controls.Add(Me.LabelAddress2)
        Me.Controls.Add(Me.LabelLastName)
        Me.Controls.Add(Me.CheckBoxEmail)
        Me.Controls.Add(Me.Label1)
        Me.Font = Nothing
        Me.Name = "RegistrationForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxEmail As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxCountry As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxState As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxCompany As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxFax As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxAddress2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLastName As System.Windows.Forms.TextBox
    Friend WithEvents LabelCompany As System.Windows.Forms.Label
    Friend WithEvents LabelFax As System.Windows.Forms.Label
    Friend WithEvents LabelCountry As System.Windows.Forms.Label
    Friend WithEvents LabelState As System.Windows.Forms.Label
    Friend WithEvents LabelAddress2 As System.Windows.Forms.Label
    Friend WithEvents LabelLastName As System.Windows.Forms.Label
    Friend WithEvents TextBoxEmail As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPhone As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxZip As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxCity As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxAddress1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxFirstName As System.Windows.Forms.TextBox
    Friend WithEvents LabelEmail As System.Windows.Forms.Label
    Friend WithEvents LabelPhone As System.Windows.Forms.Label
    Friend WithEvents LabelZip As System.Windows.Forms.Label
    Friend WithEvents LabelCity As System.Windows.Forms.Label
    Friend WithEvents LabelAddress1 As System.Windows.Forms.Label
    Friend WithEvents LabelFirstName As System.Windows.Forms.Label

End Class
