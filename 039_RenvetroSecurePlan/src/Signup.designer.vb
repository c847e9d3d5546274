<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Signup
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Signup))
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Password1 = New System.Windows.Forms.TextBox
        Me.Email = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Password2 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.ExitButton = New System.Windows.Forms.Button
        Me.CreateAccount = New System.Windows.Forms.Button
        Me.AgreeCheckbox = New System.Windows.Forms.CheckBox
        Me.TermsHtmlViewIE = New Renvetro.HtmlContent.HtmlViewIE
        Me.PrintButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 11)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(620, 27)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Sign Up for a SecurePlan.com Account"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(19, 96)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(256, 25)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Password:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 53)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(260, 25)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Email address:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Password1
        '
        Me.Password1.Location = New System.Drawing.Point(283, 96)
        Me.Password1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Password1.Name = "Password1"
        Me.Password1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Password1.Size = New System.Drawing.Size(285, 22)
        Me.Password1.TabIndex = 6
        '
        'Email
        '
        Me.Email.Location = New System.Drawing.Point(283, 53)
        Me.Email.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Email.Name = "Email"
        Me.Email.Size = New System.Drawing.Size(285, 22)
        Me.Email.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 139)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(259, 25)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Confirm Password:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Password2
        '
        Me.Password2.Location = New System.Drawing.Point(283, 139)
        Me.Password2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Password2.Name = "Password2"
        Me.Password2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Password2.Size = New System.Drawing.Size(285, 22)
        Me.Password2.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 178)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(473, 27)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Terms of Service"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 219)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(508, 27)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Please review the following terms and indicate your agreement below."
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExitButton
        '
        Me.ExitButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ExitButton.Location = New System.Drawing.Point(16, 409)
        Me.ExitButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(100, 28)
        Me.ExitButton.TabIndex = 17
        Me.ExitButton.Text = "Cancel"
        Me.ExitButton.UseVisualStyleBackColor = True
        '
        'CreateAccount
        '
        Me.CreateAccount.Enabled = False
        Me.CreateAccount.Location = New System.Drawing.Point(481, 409)
        Me.CreateAccount.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CreateAccount.Name = "CreateAccount"
        Me.CreateAccount.Size = New System.Drawing.Size(155, 28)
        Me.CreateAccount.TabIndex = 18
        Me.CreateAccount.Text = "Create Account"
        Me.CreateAccount.UseVisualStyleBackColor = True
        '
        'AgreeCheckbox
        '
        Me.AgreeCheckbox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AgreeCheckbox.AutoSize = True
        Me.AgreeCheckbox.Location = New System.Drawing.Point(411, 367)
        Me.AgreeCheckbox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.AgreeCheckbox.Name = "AgreeCheckbox"
        Me.AgreeCheckbox.Size = New System.Drawing.Size(225, 21)
        Me.AgreeCheckbox.TabIndex = 19
        Me.AgreeCheckbox.Text = "I agree to the Terms of Service"
        Me.AgreeCheckbox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.AgreeCheckbox.UseVisualStyleBackColor = True
        '
        'TermsHtmlViewIE
        '
        Me.TermsHtmlViewIE.AutoScroll = True
        Me.TermsHtmlViewIE.AutoSize = False
        Me.TermsHtmlViewIE.BackColor = System.Drawing.SystemColors.Window
        Me.TermsHtmlViewIE.Html = resources.GetString("TermsHtmlViewIE.Html")
        Me.TermsHtmlViewIE.Location = New System.Drawing.Point(16, 251)
        Me.TermsHtmlViewIE.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.TermsHtmlViewIE.Name = "TermsHtmlViewIE"
        Me.TermsHtmlViewIE.ResourceSchema = Renvetro.HtmlContent.HtmlViewIE.EnumResourceSchema.None
        Me.TermsHtmlViewIE.Size = New System.Drawing.Size(620, 110)
        Me.TermsHtmlViewIE.TabIndex = 20
        '
        'PrintButton
        '
        Me.PrintButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.PrintButton.Location = New System.Drawing.Point(175, 409)
        Me.PrintButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PrintButton.Name = "PrintButton"
        Me.PrintButton.Size = New System.Drawing.Size(244, 28)
        Me.PrintButton.TabIndex = 21
        Me.PrintButton.Text = "Print Terms of Service"
        Me.PrintButton.UseVisualStyleBackColor = True
        '
        'Signup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ExitButton
        Me.ClientSize = New System.Drawing.Size(652, 463)
        Me.Controls.Add(Me.PrintButton)
        Me.Controls.Add(Me.TermsHtmlViewIE)
        Me.Controls.Add(Me.AgreeCheckbox)
        Me.Controls.Add(Me.CreateAccount)
        Me.Controls.Add(Me.ExitButton)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Password2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Password1)
        Me.Controls.Add(Me.Email)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "Signup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Send to SecurePlan.com"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Password1 As System.Windows.Forms.TextBox
    Friend WithEvents Email As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Password2 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ExitButton As System.Windows.Forms.Button
    Friend WithEvents CreateAccount As System.Windows.Forms.Button
    Friend WithEvents AgreeCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents TermsHtmlViewIE As Renvetro.HtmlContent.HtmlViewIE
    Friend WithEvents PrintButton As System.Windows.Forms.Button
End Class
